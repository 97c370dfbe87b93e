Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

#Region "CPU Moves"

#Region "Human Coach"
    ''' <summary>
    ''' Places both teams for the current step of a play called by a human coach. The order is:
    ''' clear the spots, place the five attackers by OffenseSet, recompute BallPosition from the
    ''' ball carrier, place defenders by DefenseSet, then animate. OffenseSet 0 is free motion, 1 to
    ''' 13 are built-in sets, and values above 13 are the team's own plays. OffenseLocation and
    ''' DefenseLocation map a court spot 1 to 16 to a player slot 1 to 5, where 0 means empty.
    ''' </summary>
    Private Sub SetHCPlaces()
        ' iSide does three jobs here: a spot index in the clearing loop, the backup clearing and
        ' the ball scan, and a player slot in the default layouts of sets 8 to 10. iPlayer counts
        ' player slots in sets 11 to 13 and in custom plays. iLoc is a player slot in free motion
        ' and a spot index in the man-to-man loop. iOffenseLoc is only ever a spot index into the
        ' backup. iSecondaryLoc is a step counter in some searches and a drawn spot in others.
        Dim iSide As Integer, iPlayer As Integer, iLoc As Integer, iSecondaryLoc As Integer, iOffenseLoc As Integer
        ' bDone is the exit flag of every retry loop in this method, so it has to be set back to
        ' False before each player's search. iChance holds only the roll that may drop a custom
        ' play.
        Dim bDone As Boolean, iChance As Integer = 0
        ' iRand holds the current 1 to 100 roll. Free motion draws a new one for each player. Sets
        ' 8 to 10 draw one per call and every branch of the set shares it. Set 11 draws one per
        ' placed player and compares it with summed ratings.
        Dim iRand As Integer
        ' Index 0 is never used. Entries 1 to 16 mirror the court spots, the same layout as
        ' OffenseLocation.
        Dim iOffenseBackupLocation(16) As Integer
        ' iDefenseLocation holds the defense from the previous step, indexed by spot like
        ' DefenseLocation. It is filled in the first loop and read back only by zone set 3, when
        ' the ball sits on a spot that set has no row for.
        Dim iDefenseLocation(16) As Integer

        ' OffenseSet values above 13 stand for the team's own plays, so 14 reads PlayIDs(1), 15
        ' reads PlayIDs(2), and so on. Once PlayStage has reached that play's TotalStages, the
        ' possession falls back to free motion (set 0). OffenseSet is written back to mPossession,
        ' so later calls in this possession also run free motion.
        If mPossession.OffenseSet > 13 AndAlso mPossession.PlayStage >= PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).TotalStages Then
            ' Example: with TotalStages 4, a PlayStage of 4 ends the play, and this call and every
            ' later one in the possession run free motion. The play is found through the team's
            ' PlayIDs list, so the index into PlayIDs, not the play's own number, decides which
            ' PlayList entry is checked.
            mPossession.OffenseSet = 0
        ElseIf mPossession.OffenseSet > 13 Then
            'decide whether to keep this play as a starter play going forward
            iChance = RandomRange(2, 16)
            ' A custom play that is still running can also be dropped to free motion at random.
            ' The roll is compared against PlaybookUse, so a higher PlaybookUse makes dropping
            ' more likely. With PlaybookUse 10, a roll of 7 drops the play and a roll of 12 keeps
            ' it.
            If iChance < mTeam(mWorking.Possession).PlaybookUse(mPossession.OffenseSet - 13) Then
                ' The drop happens before the clearing loop, so this same call already runs free
                ' motion at the current PlayStage. At stage 2 or later, that means players are
                ' placed from the backup of the previous step's spots and not rebuilt from
                ' scratch.
                mPossession.OffenseSet = 0
            End If
        End If

        ' Each of the 16 spots is visited once. Every spot's old defender is copied, and then the
        ' offense and defense spots are either kept, backed up and cleared, or just cleared,
        ' depending on the set and stage.
        For iSide = 1 To 16
            ' The previous defense is copied before the loop below clears it. Zone set 3 falls
            ' back to this copy when the ball sits on a spot that set has no layout for.
            iDefenseLocation(iSide) = mWorking.DefenseLocation(iSide)
            ' Sets 11 to 13 write nothing at stage 2, because their branches below test PlayStage
            ' <> 2. This path leaves the offense and defense spots from the last step in place, so
            ' players hold position into stage 3. If these spots were cleared like the other
            ' paths, the court would be empty at stage 2.
            If mPossession.OffenseSet > 10 And mPossession.OffenseSet <= 13 And mPossession.PlayStage = 2 Then
                'skip I step 2, continuity to step 3
                mWorking.OffenseLocation(iSide) = mWorking.OffenseLocation(iSide)
                mWorking.DefenseLocation(iSide) = mWorking.DefenseLocation(iSide)
                ' In this method DefenseLocation2 is written only inside this loop. All the
                ' placement code below fills DefenseLocation alone.
                mWorking.DefenseLocation2(iSide) = mWorking.DefenseLocation2(iSide)
            ElseIf mPossession.OffenseSet = 0 And mPossession.PlayStage >= 2 Then
                'store people current locations so we can check against locations on next step and see if people need to move
                iOffenseBackupLocation(iSide) = mWorking.OffenseLocation(iSide)

                ' Spots must start at 0, because the placement code below treats 0 as an empty
                ' spot. Its retry loops search until they find one.
                mWorking.OffenseLocation(iSide) = 0
                ' Only the offense gets a backup here. The defense is rebuilt from nothing by
                ' DefenseSet below, so its old layout matters only to zone set 3, which reads the
                ' separate copy taken at the top of this loop.
                mWorking.DefenseLocation(iSide) = 0
                mWorking.DefenseLocation2(iSide) = 0
            Else

                ' This path covers free motion at stage 1, all fixed sets 1 to 10 at every stage,
                ' sets 11 to 13 at any stage except 2, and custom plays. iOffenseBackupLocation
                ' stays all zero on this path, and only free motion past stage 1 reads it.
                mWorking.OffenseLocation(iSide) = 0
                mWorking.DefenseLocation(iSide) = 0
                mWorking.DefenseLocation2(iSide) = 0
            End If
        Next

        ' Inside this block a leading dot means mPossession, which holds the set, version and
        ' stage. Court state is kept in mWorking, whose spots, BallPosition and PlayerWithBall are
        ' both read and written below.
        With mPossession
            ' Free motion places players by their own shot preference ratings and not from a
            ' table. Stage 1 builds a new layout from scratch. Later stages start from the backup
            ' and move only the players whose roll asks for a different kind of spot than the one
            ' they hold.
            If .OffenseSet = 0 Then
                ' Stage 1 reads nothing from the previous step, so the backup array, which is all
                ' zero on this path anyway, is not consulted.
                If .PlayStage = 1 Then
                    ' At stage 1 the ball handler always starts on spot 1. That leaves spots 2 to
                    ' 5 for the perimeter draws below.
                    mWorking.OffenseLocation(1) = mWorking.PlayerWithBall
                    ' Here iLoc is a player slot, not a spot. Slots are handled in order 1 to 5,
                    ' so a lower slot picks first and can take a spot that a later slot's draw
                    ' would have found. Example: if slots 2 and 3 both land in the post band, slot
                    ' 2 gets 12 and slot 3 gets 13.
                    For iLoc = 1 To 5
                        If iLoc <> mWorking.PlayerWithBall Then
                            ' With ShootThrees set to 1 and one minute or less left, the roll is
                            ' pinned at 95 instead of drawn. A player whose PrefPost plus
                            ' PrefJumper is below 95 then always goes to a spot from 1 to 5. For
                            ' example, PrefPost 30 and PrefJumper 40 add up to 70, so 95 falls in
                            ' the last band.
                            If mTeam(mWorking.Possession).ShootThrees = 1 And mWorking.Minutes <= 1 Then
                                iRand = 95
                            Else
                                ' A new roll is drawn for each player, so two teammates with equal
                                ' ratings can still land in different bands.
                                iRand = RandomRange(1, 100)
                            End If
                            ' bDone is still True from the previous player's search. Without this
                            ' reset, the Do Until loops would exit at once and this player would
                            ' get no spot.
                            bDone = False

                            ' The roll is split into three bands by rating. With PrefPost 30 and
                            ' PrefJumper 40, a roll of 25 sends the player to a post spot, 50 to a
                            ' jumper spot, and 85 to a spot from 1 to 5.
                            If iRand <= mInGame(mWorking.Possession, iLoc).Rating_PrefPost Then
                                ' Starting the counter at 0 makes the first pass try spot 12. The
                                ' post search is therefore deterministic: the first free spot in
                                ' the fixed order wins and no roll is involved.
                                iSecondaryLoc = 0
                                ' Post spots are filled in the fixed order 12, 13, 15, 8, 9. Only
                                ' the four players other than the ball handler are placed, and the
                                ' handler holds spot 1. So at least one of these five post spots
                                ' is always still empty when a player arrives. The counter only
                                ' runs from 1 to 5; if all five were taken, no branch would set
                                ' bDone and the loop would not end.
                                Do Until bDone
                                    iSecondaryLoc = iSecondaryLoc + 1
                                    If iSecondaryLoc = 1 Then
                                        ' Example: if a teammate already holds 12 and 13 is free,
                                        ' step 1 finds 12 taken and step 2 puts this player on 13.
                                        If mWorking.OffenseLocation(12) = 0 Then
                                            mWorking.OffenseLocation(12) = iLoc
                                            bDone = True
                                        End If
                                    ElseIf iSecondaryLoc = 2 Then
                                        If mWorking.OffenseLocation(13) = 0 Then
                                            mWorking.OffenseLocation(13) = iLoc
                                            bDone = True
                                        End If
                                    ElseIf iSecondaryLoc = 3 Then
                                        If mWorking.OffenseLocation(15) = 0 Then
                                            mWorking.OffenseLocation(15) = iLoc
                                            bDone = True
                                        End If
                                    ElseIf iSecondaryLoc = 4 Then
                                        If mWorking.OffenseLocation(8) = 0 Then
                                            mWorking.OffenseLocation(8) = iLoc
                                            bDone = True
                                        End If
                                    ElseIf iSecondaryLoc = 5 Then
                                        If mWorking.OffenseLocation(9) = 0 Then
                                            mWorking.OffenseLocation(9) = iLoc
                                            bDone = True
                                        End If
                                    End If
                                Loop

                            Else
                                ' The middle band runs from PrefPost plus 1 up to PrefPost plus
                                ' PrefJumper. If the two ratings add up to 100 or more, no roll
                                ' from 1 to 100 can reach the last band, so the player is never
                                ' sent to spots 1 to 5.
                                If iRand <= mInGame(mWorking.Possession, iLoc).Rating_PrefPost + mInGame(mWorking.Possession, iLoc).Rating_PrefJumper Then
                                    Do Until bDone
                                        ' A draw of 12 is turned into 14, because 12 is a post
                                        ' spot. The jumper spots are therefore 6 to 11 and 14. At
                                        ' most three teammates have been placed before this one,
                                        ' so at least one of these seven spots is empty and the
                                        ' retry ends.
                                        iSecondaryLoc = RandomRange(6, 12)
                                        ' Only a draw of 12 maps to 14, so each of the seven
                                        ' jumper spots has the same chance on each try.
                                        If iSecondaryLoc = 12 Then iSecondaryLoc = 14
                                        ' The draw repeats blindly until it hits an empty spot.
                                        ' The number of retries is random, but there is always at
                                        ' least one empty jumper spot, so the loop ends.
                                        If mWorking.OffenseLocation(iSecondaryLoc) = 0 Then
                                            mWorking.OffenseLocation(iSecondaryLoc) = iLoc
                                            bDone = True
                                        End If
                                    Loop
                                Else
                                    ' The last band takes every roll above PrefPost plus
                                    ' PrefJumper. Example: with PrefPost 30 and PrefJumper 40,
                                    ' rolls 71 to 100 land here.
                                    Do Until bDone
                                        ' A draw of 1 always retries, since the ball handler holds
                                        ' spot 1. Spots 2 to 5 can take the four remaining
                                        ' players, so an empty one always exists.
                                        iSecondaryLoc = RandomRange(1, 5)
                                        If mWorking.OffenseLocation(iSecondaryLoc) = 0 Then
                                            mWorking.OffenseLocation(iSecondaryLoc) = iLoc
                                            bDone = True
                                        End If
                                    Loop
                                End If
                            End If
                        End If
                    Next
                Else
                    ' Past stage 1, the ball handler stays on the ball's current spot, and
                    ' everyone else is placed around him.
                    mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                    'chuck whether ourselves and remove us from original position to free up the other post
                    For iSecondaryLoc = 1 To 16
                        ' Example: the carrier stood on 13 in the previous step and BallPosition
                        ' is now 2. Clearing his backup entry at 13 lets a post player take 13,
                        ' because the post search below needs a spot to be empty in both arrays.
                        If iOffenseBackupLocation(iSecondaryLoc) = mWorking.PlayerWithBall Then
                            iOffenseBackupLocation(iSecondaryLoc) = 0
                        End If
                    Next iSecondaryLoc
                    ' Slots are again handled in order 1 to 5. A player who moves clears his
                    ' backup entry, so later slots see his old spot as free. Players not handled
                    ' yet still block the spots they held.
                    For iLoc = 1 To 5
                        If iLoc <> mWorking.PlayerWithBall Then
                            ' This roll is never pinned at 95, so the ShootThrees rule near the
                            ' end of the game applies only at stage 1 of free motion.
                            iRand = RandomRange(1, 100)
                            bDone = False
                            ' These are the same three rating bands as stage 1. A player whose
                            ' spot from the last step already fits his band stays put, so only
                            ' players whose roll asks for a different kind of spot move.
                            If iRand <= mInGame(mWorking.Possession, iLoc).Rating_PrefPost Then
                                'a post player wants to go inside
                                For iOffenseLoc = 1 To 16
                                    ' The scan looks up this player's spot from the previous step.
                                    ' If he has no backup entry, nothing below runs and he gets no
                                    ' spot this step. When he stays put, his old spot is written
                                    ' without checking it and his backup entry is left in place,
                                    ' so the spot stays blocked for teammates handled later.
                                    If iOffenseBackupLocation(iOffenseLoc) = iLoc Then
                                        ' Spots 8, 9, 12, 13 and 15 are the post spots, the same
                                        ' set stage 1 fills.
                                        If iOffenseLoc = 8 Or iOffenseLoc = 9 Or iOffenseLoc = 12 Or iOffenseLoc = 13 Or iOffenseLoc = 15 Then
                                            'stay where he is
                                            mWorking.OffenseLocation(iOffenseLoc) = iLoc
                                        Else
                                            ' Counter reset for the post search. It walks 12, 13,
                                            ' 15, 8, 9 in the same order as stage 1, but also
                                            ' checks the backup.
                                            iSecondaryLoc = 0
                                            ' Between the two arrays, the ball handler and the
                                            ' three other teammates can hold at most four of the
                                            ' five post spots. One spot is always free, so the
                                            ' counter never passes 5.
                                            Do Until bDone
                                                iSecondaryLoc = iSecondaryLoc + 1
                                                If iSecondaryLoc = 1 Then
                                                    ' A post spot must be empty in both the new layout
                                                    ' and the backup. This way a teammate who still
                                                    ' stands there and has not been processed yet keeps
                                                    ' it. For example, if player 4 was on 12 and player
                                                    ' 2 is handled first, player 2 skips 12 and tries
                                                    ' 13.
                                                    If mWorking.OffenseLocation(12) = 0 And iOffenseBackupLocation(12) = 0 Then
                                                        ' Example of the clearing that follows: player 2
                                                        ' moves from 3 to 12, so backup(3) becomes 0, and a
                                                        ' later slot in the last band may now draw spot 3.
                                                        mWorking.OffenseLocation(12) = iLoc
                                                        ' Once the player has moved, his old entry is
                                                        ' cleared. A teammate handled later may then take
                                                        ' the spot he left.
                                                        For iSide = 1 To 16
                                                            If iOffenseBackupLocation(iSide) = iLoc Then
                                                                iOffenseBackupLocation(iSide) = 0
                                                            End If
                                                        Next iSide
                                                        bDone = True
                                                    End If
                                                ElseIf iSecondaryLoc = 2 Then
                                                    ' The same rule as spot 12 applies: the spot is
                                                    ' skipped while it is already taken in the new
                                                    ' layout or a teammate still stands on it in the
                                                    ' backup.
                                                    If mWorking.OffenseLocation(13) = 0 And iOffenseBackupLocation(13) = 0 Then
                                                        mWorking.OffenseLocation(13) = iLoc
                                                        For iSide = 1 To 16
                                                            If iOffenseBackupLocation(iSide) = iLoc Then
                                                                iOffenseBackupLocation(iSide) = 0
                                                            End If
                                                        Next iSide
                                                        bDone = True
                                                    End If
                                                ElseIf iSecondaryLoc = 3 Then
                                                    If mWorking.OffenseLocation(15) = 0 And iOffenseBackupLocation(15) = 0 Then
                                                        mWorking.OffenseLocation(15) = iLoc
                                                        For iSide = 1 To 16
                                                            If iOffenseBackupLocation(iSide) = iLoc Then
                                                                iOffenseBackupLocation(iSide) = 0
                                                            End If
                                                        Next iSide
                                                        bDone = True
                                                    End If
                                                ElseIf iSecondaryLoc = 4 Then
                                                    ' Spots 8 and 9 are tried last, so they are used
                                                    ' only when 12, 13 and 15 are all held or reserved.
                                                    If mWorking.OffenseLocation(8) = 0 And iOffenseBackupLocation(8) = 0 Then
                                                        mWorking.OffenseLocation(8) = iLoc
                                                        For iSide = 1 To 16
                                                            If iOffenseBackupLocation(iSide) = iLoc Then
                                                                iOffenseBackupLocation(iSide) = 0
                                                            End If
                                                        Next iSide
                                                        bDone = True
                                                    End If
                                                ElseIf iSecondaryLoc = 5 Then
                                                    If mWorking.OffenseLocation(9) = 0 And iOffenseBackupLocation(9) = 0 Then
                                                        mWorking.OffenseLocation(9) = iLoc
                                                        For iSide = 1 To 16
                                                            If iOffenseBackupLocation(iSide) = iLoc Then
                                                                iOffenseBackupLocation(iSide) = 0
                                                            End If
                                                        Next iSide
                                                        bDone = True
                                                    End If
                                                End If
                                            Loop
                                        End If
                                        ' Setting the loop variable to 16 makes the Next step end
                                        ' the scan. The player is handled only once, at the first
                                        ' spot found for him.
                                        iOffenseLoc = 16
                                    End If
                                Next iOffenseLoc
                            ElseIf iRand <= mInGame(mWorking.Possession, iLoc).Rating_PrefPost + mInGame(mWorking.Possession, iLoc).Rating_PrefJumper Then
                                'we have a jumper or dunker player
                                For iOffenseLoc = 1 To 16
                                    If iOffenseBackupLocation(iOffenseLoc) = iLoc Then
                                        ' Spots 6 to 11 and 14 are the jumper spots, the same set
                                        ' stage 1 draws from.
                                        If (iOffenseLoc >= 6 And iOffenseLoc <= 11) Or iOffenseLoc = 14 Then
                                            'stay where he is
                                            mWorking.OffenseLocation(iOffenseLoc) = iLoc
                                        Else
                                            ' The outer loop runs once. The inner loop repeats the
                                            ' draw until the spot is empty in both the new layout
                                            ' and the backup.
                                            Do Until bDone
                                                ' The spot has to be empty in the new layout and in
                                                ' the backup. So a spot held in the previous step by
                                                ' a teammate not handled yet is skipped, even while
                                                ' the new layout still shows it empty.
                                                Do
                                                    ' A draw of 12 becomes 14, as at stage 1, so a post
                                                    ' spot is never picked here.
                                                    iSecondaryLoc = RandomRange(6, 12)
                                                    If iSecondaryLoc = 12 Then
                                                        iSecondaryLoc = 14
                                                    End If
                                                Loop Until mWorking.OffenseLocation(iSecondaryLoc) = 0 And iOffenseBackupLocation(iSecondaryLoc) = 0
                                                ' The inner loop has just proved this spot empty in
                                                ' both arrays, so this write never replaces a
                                                ' teammate.
                                                mWorking.OffenseLocation(iSecondaryLoc) = iLoc
                                                ' Every backup entry for this player is cleared, not
                                                ' only the first one found, so his old spot is free
                                                ' for slots handled after him.
                                                For iSide = 1 To 16
                                                    If iOffenseBackupLocation(iSide) = iLoc Then
                                                        iOffenseBackupLocation(iSide) = 0
                                                    End If
                                                Next iSide
                                                bDone = True
                                            Loop
                                        End If
                                        ' Ends the scan after this player is handled, as in the
                                        ' post branch.
                                        iOffenseLoc = 16
                                    End If
                                Next iOffenseLoc
                            Else
                                'we have a dribbler or shooter
                                For iOffenseLoc = 1 To 16
                                    ' A player in the last band keeps any spot from 1 to 5,
                                    ' including spot 1, which stage 1 keeps for the ball handler.
                                    If iOffenseBackupLocation(iOffenseLoc) = iLoc Then
                                        ' A player already on a spot from 1 to 5 keeps it.
                                        If iOffenseLoc >= 1 And iOffenseLoc <= 5 Then
                                            'stay where he is
                                            mWorking.OffenseLocation(iOffenseLoc) = iLoc
                                        Else
                                            ' Example: teammates have already been placed on 2 and
                                            ' 4 and the backup still shows an unhandled teammate
                                            ' on 5. Then only 1 and 3 can be chosen, and 1 only if
                                            ' the ball handler is not on it.
                                            Do Until bDone
                                                Do
                                                    ' Spot 1 is not reserved here, unlike stage 1. The
                                                    ' OffenseLocation check keeps the ball handler's
                                                    ' spot out when it lies in 1 to 5.
                                                    iSecondaryLoc = RandomRange(1, 5)
                                                Loop Until mWorking.OffenseLocation(iSecondaryLoc) = 0 And iOffenseBackupLocation(iSecondaryLoc) = 0
                                                mWorking.OffenseLocation(iSecondaryLoc) = iLoc
                                                For iSide = 1 To 16
                                                    If iOffenseBackupLocation(iSide) = iLoc Then
                                                        iOffenseBackupLocation(iSide) = 0
                                                    End If
                                                Next iSide
                                                bDone = True
                                            Loop
                                        End If
                                        ' Ends the scan after this player is handled, as in the
                                        ' other branches.
                                        iOffenseLoc = 16
                                    End If
                                Next iOffenseLoc
                            End If
                        End If
                    Next iLoc
                End If
            ' Sets 1 to 7 are fixed layouts. Each row puts one player slot on one spot, chosen by
            ' PlayVersion and PlayStage. The ball handler is not placed on his own; BallPosition
            ' is recomputed after this block from whichever spot he lands on. A version or stage
            ' with no row leaves every spot empty.
            ElseIf .OffenseSet = 1 Then
                ' Only PlayVersion 1 to 4 have rows. Any other version leaves every offense spot
                ' empty, and the ball scan below then finds no carrier, so BallPosition keeps its
                ' old value.
                If .PlayVersion = 1 Then
                    ' All four versions of set 1 open with the same layout: player 1 on 1, players
                    ' 2 and 3 on 8 and 9, and players 4 and 5 on 12 and 13.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Player 2 moves from 8 to 3 and player 3 from 9 to 15. Players 1, 4 and 5
                    ' hold their spots.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(15) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' This layout also covers every stage after 3.
                    ElseIf .PlayStage >= 3 Then
                        ' Only player 3 moves, from 15 to 2. If player 3 has the ball,
                        ' BallPosition becomes 2 after the scan.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    End If
                ElseIf .PlayVersion = 2 Then
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Version 2 swaps the roles of version 1 at this stage: player 2 goes to 15
                    ' and player 3 goes to 2.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(15) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Stage 3 and all later stages use this layout.
                    ElseIf .PlayStage >= 3 Then
                        ' Player 2 comes out from 15 to 3 while player 3 stays on 2. From here
                        ' version 2 has the same layout as version 1.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    End If
                ElseIf .PlayVersion = 3 Then
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Player 2 moves from 8 to 2 and player 3 from 9 to 7.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(7) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Version 3 ends differently from versions 1 and 2: player 2 goes to 6, player
                    ' 4 out to 14 and player 5 across from 13 to 12, while player 3 holds 7. Stage
                    ' 3 and every later stage use this layout.
                    ElseIf .PlayStage >= 3 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(7) = 3
                        mWorking.OffenseLocation(14) = 4
                        mWorking.OffenseLocation(12) = 5
                    End If
                ElseIf .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Player 2 moves from 8 to 2 and player 3 from 9 to 15.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(15) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Stage 3 and later use this layout, which moves player 1 off spot 1 onto 11.
                    ElseIf .PlayStage >= 3 Then
                        mWorking.OffenseLocation(11) = 1
                        ' Player 2 moves from 2 to 10 and player 3 from 15 to 4. Players 4 and 5
                        ' keep 12 and 13.
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    End If
                End If
            ' Each version of set 2 has layouts for stages 1 to 5.
            ElseIf .OffenseSet = 2 Then
                ' Set 2 has no open-ended last stage. A PlayStage of 6 or more finds no row and
                ' leaves the offense empty.
                If .PlayVersion = 1 Then
                    ' Version 1 opens with player 1 on 1, players 2 and 3 on 4 and 5, player 4 on
                    ' 12 and player 5 on 11.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 1 moves to 4, player 2 to 13 and player 4 to 10. Players 3 and 5 hold
                    ' 5 and 11. If player 1 has the ball, BallPosition becomes 4.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 2 moves from 13 to 11, player 3 from 5 to 12 and player 5 from 11 to
                    ' 5. Players 1 and 4 hold 4 and 10.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(11) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(5) = 5
                    ' Player 1 moves from 4 to 13, player 3 from 12 to 10 and player 4 from 10 to
                    ' 4. Players 2 and 5 hold 11 and 5.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(11) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(5) = 5
                    ' Player 1 returns to 1, player 2 moves from 11 to 5 and player 5 from 5 to
                    ' 12. Players 3 and 4 stay on 10 and 4.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(12) = 5
                    End If
                ElseIf .PlayVersion = 2 Then
                    ' Version 2 opens with player 1 on 1, player 2 on 5, player 3 on 4, player 4
                    ' on 11 and player 5 on 12.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves to 4, player 3 to 13 and player 5 to 10. Players 2 and 4 hold
                    ' 5 and 11.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 2 moves from 5 to 12, player 3 from 13 to 11 and player 4 from 11 to
                    ' 5. Players 1 and 5 hold 4 and 10.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 1 moves from 4 to 13, player 2 from 12 to 10 and player 5 from 10 to
                    ' 4. Players 3 and 4 hold 11 and 5.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(4) = 5
                    ' Player 1 returns to 1, player 3 moves from 11 to 5 and player 4 from 5 to
                    ' 12. Players 2 and 5 hold 10 and 4.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(4) = 5
                    End If
                ElseIf .PlayVersion = 3 Then
                    ' Version 3 opens with players 1 and 2 on their own spots, player 3 on 5,
                    ' player 4 on 13 and player 5 on 12.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 1 to 12, player 4 from 13 to 1 and player 5 from 12 to
                    ' 10. If player 1 has the ball, BallPosition becomes 12.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Only player 2 moves, from 2 to 13.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 1 moves from 12 to 2 and player 5 from 10 to 4. Player 2 holds 13,
                    ' player 3 holds 5 and player 4 holds 1.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(4) = 5
                    ' The closing layout puts player 1 on 1, player 2 on 3, player 3 on 12, player
                    ' 4 on 13 and player 5 on 4. It is also the opening layout of version 4.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(4) = 5
                    End If
                ElseIf .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(4) = 5
                    ' Player 1 moves from 1 to 13, player 3 from 12 to 1 and player 4 from 13 to
                    ' 11. Players 2 and 5 hold 3 and 4.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(4) = 5
                    ' Only player 2 moves, from 3 to 12.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(4) = 5
                    ' Player 1 moves from 13 to 3 and player 4 from 11 to 5. The others hold their
                    ' spots.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(4) = 5
                    ' Player 1 moves from 3 to 1, player 2 from 12 to 2, player 3 from 1 to 12 and
                    ' player 5 from 4 to 13. Player 4 holds 5.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(13) = 5
                    End If
                End If
            ' Versions 1 and 2 of set 3 have layouts for stages 1 to 5. Versions 3 and 4 repeat
            ' their stage 4 layout for every later stage.
            ElseIf .OffenseSet = 3 Then
                If .PlayVersion = 1 Then
                    ' The opening layout of version 1 equals the stage 5 layout of version 2, and
                    ' version 1's stage 5 equals version 2's opening, so each version ends where
                    ' the other begins.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(7) = 4
                        mWorking.OffenseLocation(14) = 5
                    ' Player 1 moves from 3 to 2, player 3 from 2 to 12, player 4 from 7 to 3 and
                    ' player 5 from 14 to 11. Player 2 holds 1.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 2 moves from 1 to 13 and player 5 from 11 to 1.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Player 2 moves from 13 to 3, player 3 from 12 to 15 and player 4 from 3 to
                    ' 13.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(15) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Player 3 moves from 15 to 1, player 4 from 13 to 6 and player 5 from 1 to
                    ' 14. Players 1 and 2 hold 2 and 3.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(6) = 4
                        mWorking.OffenseLocation(14) = 5
                    End If
                ElseIf .PlayVersion = 2 Then
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(6) = 4
                        mWorking.OffenseLocation(14) = 5
                    ' Player 1 moves from 2 to 3, player 2 from 3 to 13, player 4 from 6 to 2 and
                    ' player 5 from 14 to 10. Player 3 holds 1.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 3 moves from 1 to 12 and player 5 from 10 to 1.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Player 2 moves from 13 to 2, player 3 from 12 to 15 and player 4 from 2 to
                    ' 12.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(15) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Player 2 moves from 2 to 1, player 3 from 15 to 2, player 4 from 12 to 7 and
                    ' player 5 from 1 to 14.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(7) = 4
                        mWorking.OffenseLocation(14) = 5
                    End If
                ElseIf .PlayVersion = 3 Then
                    ' Version 3 opens with player 1 on 1, player 2 on 3, player 3 on 2, player 4
                    ' on 7 and player 5 on 14.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(7) = 4
                        mWorking.OffenseLocation(14) = 5
                    ' Player 1 moves from 1 to 2, player 3 from 2 to 5, player 4 from 7 to 1 and
                    ' player 5 from 14 to 11.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 4 moves from 1 to 13 and player 5 from 11 to 7.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(7) = 5
                    ' Stage 4 and all later stages use this layout.
                    ElseIf .PlayStage >= 4 Then
                        ' Only player 2 moves, from 3 to 15.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(15) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(7) = 5
                    End If
                ElseIf .PlayVersion = 4 Then
                    ' Version 4 opens like version 3 except that player 4 starts on 6 instead of
                    ' 7.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(6) = 4
                        mWorking.OffenseLocation(14) = 5
                    ' Player 1 moves from 1 to 3, player 2 from 3 to 4, player 4 from 6 to 1 and
                    ' player 5 from 14 to 10.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 4 moves from 1 to 12 and player 5 from 10 to 6.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(6) = 5
                    ' Stage 4 and all later stages use this layout.
                    ElseIf .PlayStage >= 4 Then
                        ' Only player 3 moves, from 2 to 15.
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(15) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(6) = 5
                    End If
                End If
            ' Set 4 versions 1 and 3 run five stages, and versions 2 and 4 run six.
            ElseIf .OffenseSet = 4 Then
                If .PlayVersion = 1 Then
                    ' Version 1 opens with player 1 on 3, player 2 on 1, player 3 on 9, player 4
                    ' on 12 and player 5 on 11.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Only player 4 moves, from 12 to 2.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 1 moves from 3 to 12, player 2 from 1 to 13, player 3 from 9 to 10
                    ' and player 5 from 11 to 1. Player 4 holds 2.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Player 1 moves from 12 to 8 and player 2 from 13 to 3.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(8) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Player 1 moves from 8 to 11, player 3 from 10 to 1, player 4 from 2 to 13
                    ' and player 5 from 1 to 12. Player 2 holds 3. Stage 6 and later find no row.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(11) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    End If
                ElseIf .PlayVersion = 2 Then
                    ' Version 2 opens with player 1 on 11, player 2 on 3, player 3 on 1, player 4
                    ' on 9 and player 5 on 2.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(11) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(9) = 4
                        mWorking.OffenseLocation(2) = 5
                    ' Player 1 moves to 1, player 2 to 12, player 3 to 13 and player 4 to 10.
                    ' Player 5 holds 2.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(2) = 5
                    ' Player 2 moves from 12 to 8 and player 3 from 13 to 3.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(2) = 5
                    ' Player 1 moves from 1 to 12, player 2 from 8 to 11, player 4 from 10 to 1
                    ' and player 5 from 2 to 13. Player 3 holds 3.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(11) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Player 1 moves from 12 to 2 and player 5 from 13 to 9.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(11) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(9) = 5
                    ' Player 2 moves from 11 to 1, player 3 from 3 to 12, player 4 from 1 to 13
                    ' and player 5 from 9 to 10. Player 1 holds 2. Stage 7 and later find no row.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5
                    End If
                ElseIf .PlayVersion = 3 Then
                    ' Version 3 opens with player 1 on 2, player 2 on 1, player 3 on 8, player 4
                    ' on 13 and player 5 on 10.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(8) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Only player 4 moves, from 13 to 3.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(8) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 1 moves from 2 to 13, player 2 from 1 to 12, player 3 from 8 to 11
                    ' and player 5 from 10 to 1. Player 4 holds 3.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Player 1 moves from 13 to 9 and player 2 from 12 to 2.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(9) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Player 1 moves from 9 to 10, player 3 from 11 to 1, player 4 from 3 to 12
                    ' and player 5 from 1 to 13. Player 2 holds 2.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(10) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    End If
                ElseIf .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        ' Version 4 opens with player 1 on 10, player 2 on 2, player 3 on 1,
                        ' player 4 on 8 and player 5 on 3.
                        mWorking.OffenseLocation(10) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(8) = 4
                        mWorking.OffenseLocation(3) = 5
                    ElseIf .PlayStage = 2 Then
                        ' Player 1 moves to 1, player 2 to 13, player 3 to 12 and player 4 to 11.
                        ' Player 5 holds 3.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(3) = 5
                    ' Player 2 moves from 13 to 9 and player 3 from 12 to 2.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(9) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(3) = 5
                    ' Player 1 moves from 1 to 13, player 2 from 9 to 10, player 4 from 11 to 1
                    ' and player 5 from 3 to 12. Player 3 holds 2.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 13 to 3 and player 5 from 12 to 8.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(8) = 5
                    ' Player 2 moves from 10 to 1, player 3 from 2 to 13, player 4 from 1 to 12
                    ' and player 5 from 8 to 11. Player 1 holds 3.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(11) = 5
                    End If
                End If
            ' Set 5 versions 1 and 2 run six stages, and versions 3 and 4 run seven.
            ElseIf .OffenseSet = 5 Then
                If .PlayVersion = 1 Then
                    ' Version 1 opens with players 1 to 4 on their own-numbered spots and player 5
                    ' on 13.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Player 1 moves from 1 to 4, player 2 from 2 to 1 and player 4 from 4 to 2.
                    ' Players 3 and 5 hold 3 and 13.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Player 1 returns to 1, player 2 moves from 1 to 12 and player 3 from 3 to 5.
                    ' Player 4 holds 2 and player 5 holds 13.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Player 2 moves from 12 to 2, player 3 from 5 to 3 and player 4 from 2 to 12.
                    ' This matches version 2's stage 4 except that players 4 and 5 are on opposite
                    ' posts.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Stages 5 and 6 of version 1 are the layouts of stages 2 and 3 of version 2.
                    ' Here player 1 goes to 5, player 3 to 1, player 4 to 3 and player 5 to 12.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 returns to 1, player 2 moves from 2 to 4 and player 3 from 1 to 13.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(12) = 5
                    End If
                ElseIf .PlayVersion = 2 Then
                    ' Version 2 opens with players 1 to 3 on their own-numbered spots, player 4 on
                    ' 5 and player 5 on 12.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 1 to 5, player 3 from 3 to 1 and player 4 from 5 to 3,
                    ' which is the same layout as version 1's stage 5.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' This is the same layout as version 1's stage 6.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Players 1, 2 and 3 return to their own-numbered spots and player 4 moves to
                    ' 13. Player 5 holds 12.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Stages 5 and 6 of version 2 repeat the layouts of stages 2 and 3 of version
                    ' 1.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(13) = 5
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(13) = 5
                    End If
                ElseIf .PlayVersion = 3 Then
                    ' Version 3 opens with player 1 on 1, player 2 on 7, player 3 on 2, player 4
                    ' on 3 and player 5 on 12.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(7) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 1 to 5 and player 5 from 12 to 10.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(7) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 2 moves from 7 to 1, player 3 from 2 to 12 and player 4 from 3 to 13.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 3 moves from 12 to 4 and player 4 from 13 to 2.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 1 moves from 5 to 3, player 3 from 4 to 12 and player 5 from 10 to
                    ' 11.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 3 moves from 12 to 4 and player 4 from 2 to 12.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 1 moves from 3 to 13 and player 4 from 12 to 6. Only versions 3 and 4
                    ' of this set have a seventh row, and stage 8 and later find none.
                    ElseIf .PlayStage = 7 Then
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(6) = 4
                        mWorking.OffenseLocation(11) = 5
                    End If
                ElseIf .PlayVersion = 4 Then
                    ' Version 4 opens with player 1 on 1, player 2 on 6, player 3 on 2, player 4
                    ' on 3 and player 5 on 13.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(13) = 5
                    ' Player 1 moves from 1 to 4 and player 5 from 13 to 11.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 2 moves from 6 to 1, player 3 from 2 to 12 and player 4 from 3 to 13.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 3 moves from 12 to 3 and player 4 from 13 to 5.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 1 moves from 4 to 2, player 4 from 5 to 13 and player 5 from 11 to
                    ' 10.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 3 moves from 3 to 13 and player 4 from 13 to 5.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 1 moves from 2 to 12 and player 3 from 13 to 7.
                    ElseIf .PlayStage = 7 Then
                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(7) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(10) = 5
                    End If
                End If
            ' Every version of set 6 runs six stages. In most of its layouts players 4 and 5 start
            ' on 13 and 12.
            ElseIf .OffenseSet = 6 Then
                If .PlayVersion = 1 Then
                    ' All four versions of set 6 open with this layout, and versions 1 and 2 of
                    ' set 7 open with it too.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 1 to 4 and player 2 from 3 to 1. Player 3 holds 2.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 4 to 2 and player 3 from 2 to 4.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Stage 4 repeats stage 3 exactly, so the offense shows no movement on this
                    ' step.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 4 moves from 13 to 11 and player 5 from 12 to 15.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(15) = 5
                    ' Player 1 moves from 2 to 1, player 2 from 1 to 3, player 3 from 4 to 2 and
                    ' player 5 from 15 to 12. Player 4 holds 11.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(12) = 5
                    End If
                ElseIf .PlayVersion = 2 Then
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 1 to 5 and player 3 from 2 to 1. Player 2 holds 3.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 5 to 3 and player 2 from 3 to 5.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Stage 4 again repeats stage 3, so the offense holds still for this step.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 4 moves from 13 to 15 and player 5 from 12 to 10.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(15) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' Player 1 moves from 3 to 1, player 2 from 5 to 3, player 3 from 1 to 2 and
                    ' player 4 from 15 to 13. Player 5 holds 10.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5
                    End If
                ElseIf .PlayVersion = 3 Then
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' This is the same layout as version 1's stage 2.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 4 to 3, player 3 from 2 to 6 and player 4 from 13 to 11.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(6) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' All five players move: player 1 from 3 to 2, player 2 from 1 to 5, player 3
                    ' from 6 to 1, player 4 from 11 to 13 and player 5 from 12 to 14.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(5) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5
                    ' Player 1 moves from 2 to 1, player 2 from 5 to 3 and player 3 from 1 to 2.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5
                    ' Stage 6 returns to the opening layout, so player 5 goes back from 14 to 12.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    End If
                ElseIf .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' This is the same layout as version 2's stage 2.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 5 to 2, player 2 from 3 to 7 and player 5 from 12 to 10.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(7) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(10) = 5
                    ' All five players move: player 1 from 2 to 3, player 2 from 7 to 1, player 3
                    ' from 1 to 4, player 4 from 13 to 14 and player 5 from 10 to 12.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(4) = 3
                        mWorking.OffenseLocation(14) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 3 to 1, player 2 from 1 to 3 and player 3 from 4 to 2.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(14) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Back to the opening layout: player 4 returns from 14 to 13.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    End If
                End If
            ' Every version of set 7 runs six stages.
            ElseIf .OffenseSet = 7 Then
                If .PlayVersion = 1 Then
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 1 to 3, player 2 from 3 to 12, player 4 from 13 to 1 and
                    ' player 5 from 12 to 4. Player 3 holds 2.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(4) = 5
                    ' Only player 2 moves, from 12 to 6.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(1) = 4
                        mWorking.OffenseLocation(4) = 5
                    ' Player 2 moves from 6 to 1, player 3 from 2 to 13, player 4 from 1 to 6 and
                    ' player 5 from 4 to 2.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(6) = 4
                        mWorking.OffenseLocation(2) = 5
                    ' Only player 4 moves, from 6 to 4.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(3) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(2) = 5
                    ' Player 1 moves from 3 to 1, player 2 from 1 to 3 and player 3 from 13 to 12.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(2) = 5
                    End If
                ElseIf .PlayVersion = 2 Then
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ' Player 1 moves from 1 to 2, player 3 from 2 to 13, player 4 from 13 to 5 and
                    ' player 5 from 12 to 1. Player 2 holds 3.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Only player 3 moves, from 13 to 7.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(7) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Player 2 moves from 3 to 12, player 3 from 7 to 1, player 4 from 5 to 3 and
                    ' player 5 from 1 to 7.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(7) = 5
                    ' Player 4 moves from 3 to 4 and player 5 from 7 to 5.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(12) = 2
                        mWorking.OffenseLocation(1) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(5) = 5
                    ' Player 1 moves from 2 to 1, player 2 from 12 to 13, player 3 from 1 to 2 and
                    ' player 4 from 4 to 3. Player 5 holds 5.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(13) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(5) = 5
                    End If
                ElseIf .PlayVersion = 3 Then
                    ' Versions 3 and 4 share this opening: player 1 on 1, player 2 on 10, player 3
                    ' on 3, player 4 on 2 and player 5 on 11.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 1 moves from 1 to 13, player 2 from 10 to 2, player 4 from 2 to 10
                    ' and player 5 from 11 to 1. Player 3 holds 3.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Only player 3 moves, from 3 to 9.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(10) = 4
                        mWorking.OffenseLocation(1) = 5
                    ' Player 1 moves from 13 to 1, player 3 from 9 to 12, player 4 from 10 to 13
                    ' and player 5 from 1 to 9.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(9) = 5
                    ' Player 3 moves from 12 to 10, player 4 from 13 to 3 and player 5 from 9 to
                    ' 11.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 1 moves from 1 to 13, player 2 from 2 to 1 and player 3 from 10 to 2.
                    ' Players 4 and 5 hold 3 and 11.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(13) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(11) = 5
                    End If
                ElseIf .PlayVersion = 4 Then
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(11) = 5
                    ' Player 1 moves from 1 to 12, player 2 from 10 to 1, player 3 from 3 to 11
                    ' and player 5 from 11 to 3. Player 4 holds 2.
                    ElseIf .PlayStage = 2 Then
                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(2) = 4
                        mWorking.OffenseLocation(3) = 5
                    ' Only player 4 moves, from 2 to 8.
                    ElseIf .PlayStage = 3 Then
                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(11) = 3
                        mWorking.OffenseLocation(8) = 4
                        mWorking.OffenseLocation(3) = 5
                    ' Player 1 moves from 12 to 1, player 2 from 1 to 8, player 3 from 11 to 12
                    ' and player 4 from 8 to 13. Player 5 holds 3.
                    ElseIf .PlayStage = 4 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(8) = 2
                        mWorking.OffenseLocation(12) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(3) = 5
                    ' Player 2 moves from 8 to 10, player 3 from 12 to 2 and player 4 from 13 to
                    ' 11.
                    ElseIf .PlayStage = 5 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(10) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(3) = 5
                    ' Player 1 moves from 1 to 12, player 2 from 10 to 1, player 4 from 11 to 3
                    ' and player 5 from 3 to 10. Player 3 holds 2.
                    ElseIf .PlayStage = 6 Then
                        mWorking.OffenseLocation(12) = 1
                        mWorking.OffenseLocation(1) = 2
                        mWorking.OffenseLocation(2) = 3
                        mWorking.OffenseLocation(3) = 4
                        mWorking.OffenseLocation(10) = 5
                    End If
                End If
            ' One roll is drawn for the whole call, and every PrefPerim check below reuses it.
            ' Past stage 1, the layout depends on BallPosition, the ball's spot from the last
            ' step, not on the stage number.
            ElseIf .OffenseSet = 8 Then
                ' Since the roll is shared, every branch below compares this one number against
                ' whichever player's PrefPerim it reads. A player with PrefPerim 0 never gets the
                ' first choice, because the roll is at least 1.
                iRand = RandomRange(1, 100)
                ' Versions 1 and 2 share every layout.
                If .PlayVersion = 1 Or .PlayVersion = 2 Then
                    ' Stage 1 ignores BallPosition. At every later stage the ball spot written by
                    ' the previous step picks the layout, so a change of carrier or of his spot
                    ' changes the next layout.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(4) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ElseIf mWorking.BallPosition = 2 Then
                        ' With the ball on 2, player 1 is the one placed on 2, so the ball stays
                        ' there only if player 1 holds it. Any other holder lands where this row
                        ' puts him, and the scan after this block moves BallPosition to his new
                        ' spot.
                        mWorking.OffenseLocation(2) = 1
                        ' Player 2 goes to spot 4 when the roll is within his PrefPerim and to
                        ' spot 8 otherwise. With PrefPerim 60, a roll of 45 gives spot 4 and a
                        ' roll of 75 gives spot 8.
                        If iRand <= mInGame(mWorking.Possession, 2).Rating_PrefPerim Then
                            mWorking.OffenseLocation(4) = 2
                        Else
                            mWorking.OffenseLocation(8) = 2
                        End If
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(10) = 5
                    ElseIf mWorking.BallPosition = 3 Then
                        mWorking.OffenseLocation(2) = 1
                        ' Same choice on the other side: spot 5 when the roll is within player 2's
                        ' PrefPerim, spot 9 otherwise.
                        If iRand <= mInGame(mWorking.Possession, 2).Rating_PrefPerim Then
                            mWorking.OffenseLocation(5) = 2
                        Else
                            mWorking.OffenseLocation(9) = 2
                        End If
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(11) = 4
                        mWorking.OffenseLocation(13) = 5
                    ElseIf mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Or mWorking.BallPosition = 10 Then
                        ' Example: if player 3 holds the ball on 4, this row sends him to 13, and
                        ' the scan after this block moves BallPosition to 13. Player 2 goes to 4
                        ' for ball spots 4 and 10, and to 8 for ball spot 8.
                        mWorking.OffenseLocation(2) = 1
                        If mWorking.BallPosition = 4 Or mWorking.BallPosition = 10 Then
                            mWorking.OffenseLocation(4) = 2
                        ElseIf mWorking.BallPosition = 8 Then
                            mWorking.OffenseLocation(8) = 2
                        End If
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(10) = 5
                    ElseIf mWorking.BallPosition = 5 Or mWorking.BallPosition = 9 Or mWorking.BallPosition = 11 Then
                        ' This is the other-side case for ball spots 5, 9 and 11. Player 1 moves
                        ' to 12 instead of 2, and player 2 takes 5 for ball spots 5 and 11, or 9
                        ' for ball spot 9.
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
                        ' With the ball on 12, the layout depends on who holds it. In each matched
                        ' branch the holder ends up on 12, so BallPosition stays 12. Holder 3
                        ' matches no branch, so every spot stays empty.
                        If mWorking.PlayerWithBall = 1 Then
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.PlayerWithBall = 2 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(12) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.PlayerWithBall = 4 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(13) = 3
                            ' Holder 5 takes 12 and player 4 moves to 10, the reverse of the row
                            ' for holder 4.
                            mWorking.OffenseLocation(12) = 5
                            mWorking.OffenseLocation(10) = 4
                        End If
                    ElseIf mWorking.BallPosition = 13 Then
                        ' Holders 3 and 5 each stay on 13, so BallPosition stays 13. Holders 1, 2
                        ' and 4 match no branch and leave every spot empty.
                        If mWorking.PlayerWithBall = 3 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(5) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(13) = 5
                        End If
                    Else
                        ' Any other ball spot gets the default layout. The carrier stays on the
                        ' ball's spot, and the others go to home spots: player 1 to 2, 2 to 4, 3
                        ' to 3, 4 to 12, 5 to 13. In this loop iSide counts player slots, not
                        ' spots.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        ' With the ball past stage 1, only spots 1, 6, 7, 14, 15 and 16 reach this
                        ' default. None of them is a home spot 2, 3, 4, 12 or 13, so the carrier's
                        ' write is never overwritten. Example: ball on 6 with player 4 puts 4 on
                        ' 6, 1 on 2, 2 on 4, 3 on 3 and 5 on 13, and leaves 12 empty.
                        For iSide = 1 To 5
                            If mWorking.PlayerWithBall <> iSide Then
                                If iSide = 1 Then
                                    mWorking.OffenseLocation(2) = iSide
                                ElseIf iSide = 2 Then
                                    mWorking.OffenseLocation(4) = iSide
                                ElseIf iSide = 3 Then
                                    mWorking.OffenseLocation(3) = iSide
                                ElseIf iSide = 4 Then
                                    mWorking.OffenseLocation(12) = iSide
                                ElseIf iSide = 5 Then
                                    mWorking.OffenseLocation(13) = iSide
                                End If
                            End If
                        Next iSide
                    End If
                ' Versions 3 and 4 share layouts and use the same roll as versions 1 and 2.
                ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then
                    ' Versions 3 and 4 open with player 1 on 1, player 2 on 3, player 3 on 13,
                    ' player 4 on 12 and player 5 on 14.
                    If .PlayStage = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(14) = 5
                    ElseIf mWorking.BallPosition = 2 Then
                        ' With the ball on 2, player 1 moves to 2. Unlike versions 1 and 2, the
                        ' PrefPerim read below is player 4's and not player 2's.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3
                        ' Player 4's PrefPerim decides between spot 4 and spot 8 for him.
                        If iRand <= mInGame(mWorking.Possession, 4).Rating_PrefPerim Then
                            mWorking.OffenseLocation(4) = 4
                        Else
                            mWorking.OffenseLocation(8) = 4
                        End If
                        mWorking.OffenseLocation(14) = 5
                    ElseIf mWorking.BallPosition = 3 Then
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        ' Here it is player 3's PrefPerim that decides between spot 5 and spot 9.
                        If iRand <= mInGame(mWorking.Possession, 3).Rating_PrefPerim Then
                            mWorking.OffenseLocation(5) = 3
                        Else
                            mWorking.OffenseLocation(9) = 3
                        End If
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(14) = 5
                    ElseIf mWorking.BallPosition = 4 Then
                        ' With the ball on 4, player 4 is placed on 4 and player 5 on 12. The ball
                        ' stays on 4 only if player 4 holds it. Otherwise BallPosition follows the
                        ' holder to his new spot.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(12) = 5
                    ElseIf mWorking.BallPosition = 5 Then
                        ' With the ball on 5, player 3 takes 5 and players 4 and 5 take the posts
                        ' 12 and 13.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(5) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ElseIf mWorking.BallPosition = 8 Then
                        ' With the ball on 8, this is the ball-on-4 row with player 4 on 8 instead
                        ' of 4.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(8) = 4
                        mWorking.OffenseLocation(12) = 5
                    ElseIf mWorking.BallPosition = 9 Then
                        ' With the ball on 9, this is the ball-on-5 row with player 3 on 9 instead
                        ' of 5.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(9) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ElseIf mWorking.BallPosition = 12 Then
                        ' With the ball on spot 12, players 4 and 5 each have a layout. In both,
                        ' players 1 and 2 stay on 2 and 3.
                        If mWorking.PlayerWithBall = 4 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(12) = 5
                        End If
                    ElseIf mWorking.BallPosition = 13 Then
                        ' Holders 3 and 5 each stay on 13. Any other holder on 13 matches no
                        ' branch and leaves the offense empty.
                        If mWorking.PlayerWithBall = 3 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        End If
                    ElseIf mWorking.BallPosition = 14 Then
                        ' With the ball on 14, player 5 stays on 14. This matches the opening
                        ' layout except that player 1 is on 2 instead of 1.
                        mWorking.OffenseLocation(2) = 1
                        mWorking.OffenseLocation(3) = 2
                        mWorking.OffenseLocation(13) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(14) = 5
                    Else
                        ' Default as in versions 1 and 2: the carrier stays on the ball's spot and
                        ' the others go to the same home spots.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        ' Past stage 1, only ball spots 1, 6, 7, 10, 11, 15 and 16 reach this
                        ' default. None of them is a home spot, so the carrier keeps the ball's
                        ' spot.
                        For iSide = 1 To 5
                            If mWorking.PlayerWithBall <> iSide Then
                                If iSide = 1 Then
                                    mWorking.OffenseLocation(2) = iSide
                                ElseIf iSide = 2 Then
                                    mWorking.OffenseLocation(4) = iSide
                                ElseIf iSide = 3 Then
                                    mWorking.OffenseLocation(3) = iSide
                                ElseIf iSide = 4 Then
                                    mWorking.OffenseLocation(12) = iSide
                                ElseIf iSide = 5 Then
                                    mWorking.OffenseLocation(13) = iSide
                                End If
                            End If
                        Next iSide
                    End If
                End If
            ' Set 9 never reads PlayStage. Every stage is laid out from BallPosition alone, using
            ' one roll per call.
            ElseIf .OffenseSet = 9 Then
                ' The roll is drawn even when the chosen branch never reads it, so every call uses
                ' one random draw here.
                iRand = RandomRange(1, 100)
                ' Versions 1 and 2 share every row.
                If .PlayVersion = 1 Or .PlayVersion = 2 Then
                    ' Ball on spot 1 gives the base layout: players 1 to 3 on their own-numbered
                    ' spots, 4 on 13, 5 on 14.
                    If mWorking.BallPosition = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5
                    ElseIf mWorking.BallPosition = 2 Then
                        ' With the ball on 2, player 2 is the one placed on 2. Player 3 goes to 7
                        ' and player 5 to 10, so if either of them holds the ball, BallPosition
                        ' moves with him.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(7) = 3
                        ' Player 4's PrefPerim decides between spot 4 and spot 8. With PrefPerim
                        ' 70, a roll of 70 gives 4 and a roll of 71 gives 8.
                        If iRand <= mInGame(mWorking.Possession, 4).Rating_PrefPerim Then
                            mWorking.OffenseLocation(4) = 4
                        Else
                            mWorking.OffenseLocation(8) = 4
                        End If
                        mWorking.OffenseLocation(10) = 5
                    ElseIf mWorking.BallPosition = 3 Then
                        ' With the ball on 3, player 3 is the one placed on 3. Player 2 drops to 6
                        ' and player 5 to 11.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(3) = 3
                        ' Player 4 again, this time choosing between spot 5 and spot 9.
                        If iRand <= mInGame(mWorking.Possession, 4).Rating_PrefPerim Then
                            mWorking.OffenseLocation(5) = 4
                        Else
                            mWorking.OffenseLocation(9) = 4
                        End If
                        mWorking.OffenseLocation(11) = 5
                    ElseIf mWorking.BallPosition = 4 Or mWorking.BallPosition = 12 Then
                        ' Ball spots 4 and 12 share one row, with player 4 on 4 and player 5 on
                        ' 12. The ball stays on its spot only when the holder is the player placed
                        ' there.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(10) = 3
                        mWorking.OffenseLocation(4) = 4
                        mWorking.OffenseLocation(12) = 5
                    ElseIf mWorking.BallPosition = 5 Then
                        ' With the ball on 5, player 4 is on 5, player 5 on 13 and player 2 on 11.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(11) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(5) = 4
                        mWorking.OffenseLocation(13) = 5
                    ElseIf mWorking.BallPosition = 6 Or mWorking.BallPosition = 9 Then
                        ' Ball spots 6 and 9 share one row: player 2 on 6 and player 4 on 9.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(6) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(9) = 4
                        mWorking.OffenseLocation(11) = 5
                    ElseIf mWorking.BallPosition = 7 Or mWorking.BallPosition = 8 Then
                        ' Ball spots 7 and 8 share one row: player 3 on 7 and player 4 on 8.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(7) = 3
                        mWorking.OffenseLocation(8) = 4
                        mWorking.OffenseLocation(10) = 5
                    ElseIf mWorking.BallPosition = 10 Then
                        ' With the ball on spot 10, holders 3 and 5 each get a layout. In each,
                        ' the holder ends up on spot 10.
                        If mWorking.PlayerWithBall = 3 Then
                            ' Holder 3 on 10 gets the same row as ball spots 4 and 12.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(10) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            ' Holder 5 on 10 gets the same row as ball spots 7 and 8.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(7) = 3
                            mWorking.OffenseLocation(8) = 4
                            mWorking.OffenseLocation(10) = 5
                        End If
                    ElseIf mWorking.BallPosition = 11 Then
                        ' With the ball on spot 11, holders 2 and 5 each get a layout. In each,
                        ' the holder ends up on spot 11.
                        If mWorking.PlayerWithBall = 2 Then
                            ' Holder 2 on 11 gets the same row as ball spot 5.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(11) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            ' Holder 5 on 11 gets the same row as ball spots 6 and 9.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(6) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(9) = 4
                            mWorking.OffenseLocation(11) = 5
                        End If
                    ElseIf mWorking.BallPosition = 13 Then
                        ' Holder 4 on 13 gets the ball-on-1 layout, and holder 5 gets the
                        ' ball-on-5 layout. Other holders on 13 match no branch and leave the
                        ' offense empty.
                        If mWorking.PlayerWithBall = 4 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(14) = 5
                        ElseIf mWorking.PlayerWithBall = 5 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(11) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(13) = 5
                        End If
                    ElseIf mWorking.BallPosition = 14 Then
                        ' With the ball on 14, the ball-on-1 layout is used, which keeps player 5
                        ' on 14.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5
                    Else
                        ' Default: the carrier stays on the ball's spot. Players 1 to 3 go to
                        ' their own-numbered spots, 4 to 13 and 5 to 14.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        ' Among spots 1 to 16, only ball spots 15 and 16 reach this default.
                        ' Neither is a home spot 1, 2, 3, 13 or 14, so the carrier's write
                        ' survives.
                        For iSide = 1 To 5
                            If mWorking.PlayerWithBall <> iSide Then
                                If iSide = 1 Then
                                    mWorking.OffenseLocation(1) = iSide
                                ElseIf iSide = 2 Then
                                    mWorking.OffenseLocation(2) = iSide
                                ElseIf iSide = 3 Then
                                    mWorking.OffenseLocation(3) = iSide
                                ElseIf iSide = 4 Then
                                    mWorking.OffenseLocation(13) = iSide
                                ElseIf iSide = 5 Then
                                    mWorking.OffenseLocation(14) = iSide
                                End If
                            End If
                        Next iSide
                    End If
                ' Versions 3 and 4 read no rating, so the roll drawn above is unused for them.
                ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then
                    ' Ball spots 1, 12 and 13 all reset to the base layout.
                    If mWorking.BallPosition = 1 Or mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5
                    ElseIf mWorking.BallPosition = 2 Then
                        ' With the ball on 2, player 3 moves to 14 and player 5 to 12. Players 1,
                        ' 2 and 4 keep 1, 2 and 13.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(14) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ElseIf mWorking.BallPosition = 3 Then
                        ' With the ball on 3, player 2 moves to 14 and player 5 to 12. Players 1,
                        ' 3 and 4 keep 1, 3 and 13.
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(14) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ElseIf mWorking.BallPosition = 14 Then
                        ' With the ball on spot 14, player 1 stays on 1 and player 4 on 13 in
                        ' every case. Players 2, 3 and 5 are arranged so that whoever holds the
                        ' ball is the one on 14.
                        mWorking.OffenseLocation(1) = 1
                        ' Holders 1 and 4 match none of these branches. Then only players 1 and 4
                        ' are placed, on 1 and 13.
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
                        ' This is written after the branch, so player 4 takes 13 whichever holder
                        ' was matched.
                        mWorking.OffenseLocation(13) = 4
                    Else
                        ' Default, with the same home spots as versions 1 and 2 of this set.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        ' Ball spots 4 to 11, 15 and 16 reach this default. None of them is a home
                        ' spot 1, 2, 3, 13 or 14.
                        For iSide = 1 To 5
                            If mWorking.PlayerWithBall <> iSide Then
                                If iSide = 1 Then
                                    mWorking.OffenseLocation(1) = iSide
                                ElseIf iSide = 2 Then
                                    mWorking.OffenseLocation(2) = iSide
                                ElseIf iSide = 3 Then
                                    mWorking.OffenseLocation(3) = iSide
                                ElseIf iSide = 4 Then
                                    mWorking.OffenseLocation(13) = iSide
                                ElseIf iSide = 5 Then
                                    mWorking.OffenseLocation(14) = iSide
                                End If
                            End If
                        Next iSide
                    End If
                End If
            ' Set 10 also ignores PlayStage, lays out from BallPosition and draws one roll per
            ' call.
            ElseIf .OffenseSet = 10 Then
                ' Only versions 1 and 2 read this roll.
                iRand = RandomRange(1, 100)
                If .PlayVersion = 1 Or .PlayVersion = 2 Then
                    ' With the ball on 1, players 1 to 3 are on their own-numbered spots, player 4
                    ' on 12 and player 5 on 13, the same spots the default row uses.
                    If mWorking.BallPosition = 1 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ElseIf mWorking.BallPosition = 2 Or mWorking.BallPosition = 12 Then
                        ' Ball spots 2 and 12 share this row, with player 1 moved to 2. Player 2
                        ' takes 4 when the roll is within his PrefPerim and 8 otherwise. Example:
                        ' with PrefPerim 55, a roll of 30 gives 4 and a roll of 90 gives 8.
                        mWorking.OffenseLocation(2) = 1
                        If iRand <= mInGame(mWorking.Possession, 2).Rating_PrefPerim Then
                            mWorking.OffenseLocation(4) = 2
                        Else
                            mWorking.OffenseLocation(8) = 2
                        End If
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ElseIf mWorking.BallPosition = 3 Or mWorking.BallPosition = 13 Then
                        ' Ball spots 3 and 13 share this row, again with player 1 on 2. The same
                        ' roll sends player 2 to 5 or 9.
                        mWorking.OffenseLocation(2) = 1
                        If iRand <= mInGame(mWorking.Possession, 2).Rating_PrefPerim Then
                            mWorking.OffenseLocation(5) = 2
                        Else
                            mWorking.OffenseLocation(9) = 2
                        End If
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(12) = 4
                        mWorking.OffenseLocation(13) = 5
                    ElseIf mWorking.BallPosition = 4 Then
                        ' Ball spots 4, 5, 8 and 9 each put player 2 on the ball's spot and keep
                        ' the other four players on 1, 3, 12 and 13.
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
                        ' Default: the carrier stays on the ball's spot. Players 1 to 3 go to
                        ' their own-numbered spots, 4 to 12 and 5 to 13.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        ' Ball spots 6, 7, 10, 11, 14, 15 and 16 reach this default. None is a
                        ' home spot 1, 2, 3, 12 or 13, so the carrier is never overwritten.
                        For iSide = 1 To 5
                            If mWorking.PlayerWithBall <> iSide Then
                                If iSide = 1 Then
                                    mWorking.OffenseLocation(1) = iSide
                                ElseIf iSide = 2 Then
                                    mWorking.OffenseLocation(2) = iSide
                                ElseIf iSide = 3 Then
                                    mWorking.OffenseLocation(3) = iSide
                                ElseIf iSide = 4 Then
                                    mWorking.OffenseLocation(12) = iSide
                                ElseIf iSide = 5 Then
                                    mWorking.OffenseLocation(13) = iSide
                                End If
                            End If
                        Next iSide
                    End If
                ' In versions 3 and 4, player 1 follows the ball to spot 4 or 5 when it is on that
                ' side.
                ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then
                    ' Ball spots 1 and 14 share the base layout.
                    If mWorking.BallPosition = 1 Or mWorking.BallPosition = 14 Then
                        mWorking.OffenseLocation(1) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5
                    ElseIf mWorking.BallPosition = 2 Then
                        ' With the ball on 2, player 1 moves to 4 and the others keep the
                        ' ball-on-1 spots.
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5
                    ElseIf mWorking.BallPosition = 3 Then
                        ' With the ball on 3, player 1 moves to 5 and the others keep the
                        ' ball-on-1 spots.
                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(14) = 5
                    ElseIf mWorking.BallPosition = 4 Then
                        ' With the ball on 4, player 1 goes to 4 and player 5 moves from 14 to 12.
                        mWorking.OffenseLocation(4) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ElseIf mWorking.BallPosition = 5 Then
                        ' With the ball on 5, player 1 goes to 5 and player 5 to 12.
                        mWorking.OffenseLocation(5) = 1
                        mWorking.OffenseLocation(2) = 2
                        mWorking.OffenseLocation(3) = 3
                        mWorking.OffenseLocation(13) = 4
                        mWorking.OffenseLocation(12) = 5
                    ElseIf mWorking.BallPosition = 12 Then
                        ' Ball on 12 repeats the ball-on-4 row, and ball on 13 below repeats the
                        ' ball-on-5 row.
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
                        ' Ball spots 6 to 11, 15 and 16 reach this default. Its home spots put
                        ' player 4 on 12 and player 5 on 13, unlike the ball-on-1 row of these
                        ' versions, which uses 13 and 14.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        For iSide = 1 To 5
                            If mWorking.PlayerWithBall <> iSide Then
                                If iSide = 1 Then
                                    mWorking.OffenseLocation(1) = iSide
                                ElseIf iSide = 2 Then
                                    mWorking.OffenseLocation(2) = iSide
                                ElseIf iSide = 3 Then
                                    mWorking.OffenseLocation(3) = iSide
                                ElseIf iSide = 4 Then
                                    mWorking.OffenseLocation(12) = iSide
                                ElseIf iSide = 5 Then
                                    mWorking.OffenseLocation(13) = iSide
                                End If
                            End If
                        Next iSide
                    End If
                End If
            ' Sets 11 to 13 match the team's two called players by PlayerID before placing anyone
            ' else.
            ElseIf .OffenseSet = 11 Then
                ' At stage 2 nothing below runs, and the offense from the previous step stays
                ' where the clearing loop left it.
                If .PlayStage <> 2 Then
                    ' If two slots carried the ID in PlayerCalled(1), the later slot would win
                    ' spot 1.
                    For iPlayer = 1 To 5
                        ' The first called player takes spot 1. If neither of the five players on
                        ' court has that PlayerID, spot 1 stays empty.
                        If mInGame(mWorking.Possession, iPlayer).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            mWorking.OffenseLocation(1) = iPlayer
                        End If
                    Next

                    For iPlayer = 1 To 5
                        ' The second called player is placed ahead of the other three, so no
                        ' teammate can block his choice of spot.
                        If mInGame(mWorking.Possession, iPlayer).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            'sixth man on offense gets post first
                            iRand = RandomRange(1, 100)
                            ' bDone is reset here only for the second called player. The loop for
                            ' the other three resets it again for each of them.
                            bDone = False
                            ' Here the bands add PrefDunk to the post band and PrefDrive to the
                            ' middle band. With PrefPost 20, PrefDunk 10, PrefJumper 25 and
                            ' PrefDrive 15, a roll of 25 goes to 8, 9, 12, 13 or 15, a roll of 60
                            ' goes to 6, 7, 10, 11 or 14, and a roll of 80 goes to spots 2 to 5.
                            If iRand <= mInGame(mWorking.Possession, iPlayer).Rating_PrefPost + mInGame(mWorking.Possession, iPlayer).Rating_PrefDunk Then
                                Do Until bDone
                                    ' The draw picks one of five inside spots. Only spot 1 can be
                                    ' taken at this point, so the first draw always succeeds.
                                    iSecondaryLoc = RandomRange(1, 5)
                                    If iSecondaryLoc = 1 Then
                                        iSecondaryLoc = 8
                                    ElseIf iSecondaryLoc = 2 Then
                                        iSecondaryLoc = 9
                                    ElseIf iSecondaryLoc = 3 Then
                                        iSecondaryLoc = 12
                                    ElseIf iSecondaryLoc = 4 Then
                                        iSecondaryLoc = 13
                                    ElseIf iSecondaryLoc = 5 Then
                                        iSecondaryLoc = 15
                                    End If
                                    If mWorking.OffenseLocation(iSecondaryLoc) = 0 Then
                                        mWorking.OffenseLocation(iSecondaryLoc) = iPlayer
                                        bDone = True
                                    End If
                                Loop
                            Else
                                ' The middle band takes rolls above PrefPost plus PrefDunk, up to
                                ' the sum of all four ratings. This draw maps 1 to 5 onto 6, 7,
                                ' 10, 11 and 14. All of them are still empty at this point, so the
                                ' first draw succeeds.
                                If iRand <= mInGame(mWorking.Possession, iPlayer).Rating_PrefPost + mInGame(mWorking.Possession, iPlayer).Rating_PrefDunk + mInGame(mWorking.Possession, iPlayer).Rating_PrefJumper + mInGame(mWorking.Possession, iPlayer).Rating_PrefDrive Then
                                    Do Until bDone
                                        iSecondaryLoc = RandomRange(1, 5)
                                        If iSecondaryLoc = 1 Then
                                            iSecondaryLoc = 6
                                        ElseIf iSecondaryLoc = 2 Then
                                            iSecondaryLoc = 7
                                        ElseIf iSecondaryLoc = 3 Then
                                            iSecondaryLoc = 10
                                        ElseIf iSecondaryLoc = 4 Then
                                            iSecondaryLoc = 11
                                        ElseIf iSecondaryLoc = 5 Then
                                            iSecondaryLoc = 14
                                        End If
                                        If mWorking.OffenseLocation(iSecondaryLoc) = 0 Then
                                            mWorking.OffenseLocation(iSecondaryLoc) = iPlayer
                                            bDone = True
                                        End If
                                    Loop
                                Else
                                    Do Until bDone
                                        ' Spot 1 is left out because it belongs to the first
                                        ' called player.
                                        iSecondaryLoc = RandomRange(2, 5)
                                        If mWorking.OffenseLocation(iSecondaryLoc) = 0 Then
                                            mWorking.OffenseLocation(iSecondaryLoc) = iPlayer
                                            bDone = True
                                        End If
                                    Loop
                                End If
                            End If
                        End If
                    Next

                    For iPlayer = 1 To 5
                        ' These are the three players who were not called. They are placed in slot
                        ' order, each with his own roll.
                        If mInGame(mWorking.Possession, iPlayer).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, iPlayer).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                            iRand = RandomRange(1, 100)
                            bDone = False
                            ' These are the same bands as for the called player, but the spot
                            ' ranges differ and overlap: the post band draws 8 to 14 and the
                            ' middle band 2 to 9, so spots 8 and 9 can be reached from both.
                            If iRand <= mInGame(mWorking.Possession, iPlayer).Rating_PrefPost + mInGame(mWorking.Possession, iPlayer).Rating_PrefDunk Then
                                Do Until bDone
                                    ' Unlike the called player, these players draw from every spot
                                    ' 8 to 14, which includes 10, 11 and 14. The draw repeats
                                    ' until the spot is empty.
                                    iSecondaryLoc = RandomRange(8, 14)
                                    ' Example: if the called player took 12, a draw of 12 retries,
                                    ' and a later draw of 10 places this player on 10.
                                    If mWorking.OffenseLocation(iSecondaryLoc) = 0 Then
                                        mWorking.OffenseLocation(iSecondaryLoc) = iPlayer
                                        bDone = True
                                    End If
                                Loop
                            Else
                                If iRand <= mInGame(mWorking.Possession, iPlayer).Rating_PrefPost + mInGame(mWorking.Possession, iPlayer).Rating_PrefDunk + mInGame(mWorking.Possession, iPlayer).Rating_PrefJumper + mInGame(mWorking.Possession, iPlayer).Rating_PrefDrive Then
                                    Do Until bDone
                                        ' This draw covers spots 2 to 9 and repeats until the spot
                                        ' is empty.
                                        iSecondaryLoc = RandomRange(2, 9)
                                        If mWorking.OffenseLocation(iSecondaryLoc) = 0 Then
                                            mWorking.OffenseLocation(iSecondaryLoc) = iPlayer
                                            bDone = True
                                        End If
                                    Loop
                                Else
                                    Do Until bDone
                                        ' Four spots, 2 to 5, are available. At most three
                                        ' teammates can be on them already, so one is free.
                                        iSecondaryLoc = RandomRange(2, 5)
                                        If mWorking.OffenseLocation(iSecondaryLoc) = 0 Then
                                            mWorking.OffenseLocation(iSecondaryLoc) = iPlayer
                                            bDone = True
                                        End If
                                    Loop
                                End If
                            End If
                        End If
                    Next
                End If
            ElseIf .OffenseSet = 12 Then
                ' As in set 11, stage 2 leaves the previous offense in place.
                If .PlayStage <> 2 Then
                    ' Both called players are found in a single pass over the five slots. A slot
                    ' whose ID matched both entries would be written to 6 and to 10.
                    For iPlayer = 1 To 5
                        If mInGame(mWorking.Possession, iPlayer).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            ' The first called player starts on spot 6. BallPosition is set to 6
                            ' here, but the scan below changes it whenever the ball carrier is
                            ' found on some spot.
                            mWorking.OffenseLocation(6) = iPlayer
                            mWorking.BallPosition = 6
                        End If
                        If mInGame(mWorking.Possession, iPlayer).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            ' The second called player starts on spot 10.
                            mWorking.OffenseLocation(10) = iPlayer
                        End If
                    Next

                    ' Slots that match neither called ID go to their fixed spots. If a called ID
                    ' matches no one on court, spot 6 or 10 stays empty, and every slot that
                    ' matches neither ID still lands on its own fixed spot.
                    For iPlayer = 1 To 5
                        If mInGame(mWorking.Possession, iPlayer).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, iPlayer).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                            ' The others go to fixed spots by slot: 1 to 3, 2 to 5, 3 to 7, 4 to
                            ' 11, 5 to 13. None of these is 6 or 10, so they never collide with
                            ' the called players.
                            If iPlayer = 1 Then
                                mWorking.OffenseLocation(3) = 1
                            ElseIf iPlayer = 2 Then
                                mWorking.OffenseLocation(5) = 2
                            ElseIf iPlayer = 3 Then
                                mWorking.OffenseLocation(7) = 3
                            ElseIf iPlayer = 4 Then
                                mWorking.OffenseLocation(11) = 4
                            ElseIf iPlayer = 5 Then
                                mWorking.OffenseLocation(13) = 5
                            End If
                        End If
                    Next
                End If
            ElseIf .OffenseSet = 13 Then
                ' As in sets 11 and 12, stage 2 leaves the offense as it was.
                If .PlayStage <> 2 Then
                    For iPlayer = 1 To 5
                        If mInGame(mWorking.Possession, iPlayer).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                            ' The first called player takes spot 1.
                            mWorking.OffenseLocation(1) = iPlayer
                        End If
                        If mInGame(mWorking.Possession, iPlayer).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                            ' The second called player takes spot 2 or spot 3, by draw.
                            iSecondaryLoc = RandomRange(2, 3)
                            ' The drawn spot is still empty here, because the uncalled players are
                            ' placed after this loop and never use 1, 2 or 3.
                            mWorking.OffenseLocation(iSecondaryLoc) = iPlayer
                        End If
                    Next

                    For iPlayer = 1 To 5
                        If mInGame(mWorking.Possession, iPlayer).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, iPlayer).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                            ' The others go to fixed spots by slot: 1 to 4, 2 to 5, 3 to 7, 4 to
                            ' 14, 5 to 13. None of these is 1, 2 or 3, so they never collide with
                            ' the called players.
                            If iPlayer = 1 Then
                                mWorking.OffenseLocation(4) = 1
                            ElseIf iPlayer = 2 Then
                                mWorking.OffenseLocation(5) = 2
                            ElseIf iPlayer = 3 Then
                                mWorking.OffenseLocation(7) = 3
                            ElseIf iPlayer = 4 Then
                                mWorking.OffenseLocation(14) = 4
                            ElseIf iPlayer = 5 Then
                                mWorking.OffenseLocation(13) = 5
                            End If
                        End If
                    Next
                End If
            ' Any OffenseSet above 13 that survived the checks at the top reaches this branch. Its
            ' layout for the stage comes from PlayList, not from a table in this method.
            ElseIf .OffenseSet > 13 Then
                For iPlayer = 1 To 5
                    ' A custom play gives each player slot a spot for the current stage through
                    ' GetLocation. It uses the same OffenseSet minus 13 index as the check at the
                    ' top. All five slots are written, and a returned spot outside 0 to 16 would
                    ' throw on the array index.
                    mWorking.OffenseLocation(PlayList(mTeam(mWorking.Possession).PlayIDs(.OffenseSet - 13)).GetLocation(iPlayer, .PlayStage)) = iPlayer
                Next
            End If

            ' BallPosition follows the ball carrier to his new spot, and the zone layouts below
            ' depend on it. If the carrier is on no spot, BallPosition keeps its value from the
            ' last step.
            For iSide = 1 To 16
                ' The scan does not stop at the first match, so the last spot holding the
                ' carrier's slot wins. On the stage-2 continuity path of sets 11 to 13, it reads
                ' the previous step's layout.
                If mWorking.PlayerWithBall = mWorking.OffenseLocation(iSide) Then
                    mWorking.BallPosition = iSide
                End If
            Next

            ' Man-to-man: each defender stands on the same spot number as the attacker he is
            ' DefendedBy for. Spots with no attacker get no defender.
            If .DefenseSet = 1 Then
                ' Here iLoc is a spot index. Example: if attacker slot 3 stands on 12 and his
                ' DefendedBy is 4, defender slot 4 is put on 12.
                For iLoc = 1 To 16
                    If mWorking.OffenseLocation(iLoc) > 0 Then
                        mWorking.DefenseLocation(iLoc) = mInGame(mWorking.Possession, mWorking.OffenseLocation(iLoc)).DefendedBy
                    End If
                Next

                ' Runs only for this set, after the man-to-man spots have been assigned.
                CheckForDoubleTeam()

            ' Zone sets 2, 4 and 5 place the five defender slots by BallPosition. They have their
            ' own layouts for spots 1 to 5 and share two layouts for the rest.
            ElseIf .DefenseSet = 2 Then
                ' Each zone row names five spots for defender slots 1 to 5. Only BallPosition is
                ' read, never the offense spots. On the stage-2 continuity path of sets 11 to 13
                ' the defense was not cleared, so these rows write over the previous step's
                ' defense, and any old spot a row does not name keeps its defender.
                If mWorking.BallPosition = 1 Then
                    mWorking.DefenseLocation(11) = 1
                    mWorking.DefenseLocation(10) = 2
                    mWorking.DefenseLocation(13) = 3
                    mWorking.DefenseLocation(12) = 4
                    mWorking.DefenseLocation(15) = 5
                ElseIf mWorking.BallPosition = 2 Then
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
                ElseIf mWorking.BallPosition Mod 2 <> 1 Then
                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(12) = 5
                Else  'mWorking.BallPosition Mod 2 = 1
                    mWorking.DefenseLocation(7) = 1
                    mWorking.DefenseLocation(14) = 2
                    mWorking.DefenseLocation(9) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(13) = 5
                End If

            ' Set 3 has a layout for ball spots 1 to 11 and 14.
            ElseIf .DefenseSet = 3 Then
                ' Set 3 picks its row by the exact ball spot, not by parity.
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
                    ' With the ball on 12, 13, 15 or 16, defenders return to where they stood
                    ' before this call. The copy was made at the top, before the spots were
                    ' cleared.
                    For iSide = 1 To 16
                        mWorking.DefenseLocation(iSide) = iDefenseLocation(iSide)
                    Next
                End If

            ' Set 4 shares set 2's structure. Its ball-on-4 row and its even-spot row are
            ' identical to set 2's.
            ElseIf .DefenseSet = 4 Then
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
                Else  'mWorking.BallPosition Mod 2 = 1
                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(15) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(13) = 4
                    mWorking.DefenseLocation(9) = 5
                End If

            ' Set 5 differs from set 4 only in where defender slot 1 stands, except for ball spots
            ' 4 and 5, where the two sets match row for row. A DefenseSet outside 1 to 5 places no
            ' defenders at all.
            ElseIf .DefenseSet = 5 Then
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
                    ' Example: the ball on 6 puts defender 1 on 10 here, where set 4 puts him on
                    ' 14.
                    mWorking.DefenseLocation(10) = 1
                    mWorking.DefenseLocation(6) = 2
                    mWorking.DefenseLocation(15) = 3
                    mWorking.DefenseLocation(8) = 4
                    mWorking.DefenseLocation(12) = 5
                Else  'mWorking.BallPosition Mod 2 = 1
                    mWorking.DefenseLocation(11) = 1
                    mWorking.DefenseLocation(15) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(13) = 4
                    mWorking.DefenseLocation(9) = 5
                End If
            End If

            ' In fast forward the spots are still updated for the next call; only the MoveLoop
            ' call is skipped. MoveLoop then runs with sMoveType set to "HC".
            If FastForward = False Then
                ' sMoveType is set on every animated call just before MoveLoop runs, so it never
                ' carries over a value from another code path.
                sMoveType = "HC"
                MoveLoop()
            End If
        End With
    End Sub
#End Region

#End Region

End Class
