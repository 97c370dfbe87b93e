Option Strict Off
Option Explicit On

Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Lays out one half-court possession. It puts in-game slots 1-5 of the team with the ball onto
    ''' court spots for the current set, version, stage and ball spot, and places the defenders by
    ''' man or zone coverage. It then animates unless fast-forwarding. The location arrays are
    ''' indexed by spot 1-16 and hold a slot number 1-5, with 0 meaning the spot is empty; every
    ''' placement below depends on that 0 test.
    ''' </summary>
    Private Sub SetHCPlaces()

        Dim I As Integer
        ' J scans spots 1-16 inside a slot loop. It is used both to erase a player from
        ' OrigOffense and to test whether a slot already has a spot, and the sweeps set it to 16
        ' to stop that scan early.
        Dim J As Integer
        ' N is the spot scan in the run-the-play step of the standard offense. It finds the spot a
        ' player held in OrigOffense and is forced to 16 once he has been handled.
        Dim N As Integer
        ' S holds either a candidate spot inside a draw loop or, in Cases 8-10, a 1-100 roll
        ' compared with PrefPerim ratings. Within any one Case it serves only one of these
        ' purposes.
        Dim S As Integer
        ' T is the 1-100 roll that picks a player's spot group in Cases 0 and 11. It is compared
        ' against running sums of his preference ratings.
        Dim T As Integer
        ' Already marks that the current slot has been placed. Every Do Until loop below relies on
        ' it being reset to False before the loop and set to True only on a successful placement.
        Dim Already As Boolean
        ' A bound of 16 gives indices 0 to 16. Only 1-16 are read, matching the court spots in the
        ' working arrays.
        Dim OrigOffense(16) As Integer
        ' OrigDefense is filled on every call with the defense as it stood on entry, before any
        ' clearing. The 2-1-2 zone's fallback is the only code that reads it.
        Dim OrigDefense(16) As Integer
        Dim TmpD1(5) As Integer
        Dim TmpD2(5) As Integer
        Dim TmpD3(5) As Integer
        Dim TmpD4(5) As Integer

        ' Stores LocationBall_T plus 30 in iOrigTopCoord before any spot changes. This method does
        ' not read the value again.
        iOrigTopCoord = LocationBall_T + 30

        ' Custom playbook plays are numbered above 13, and OffenseSet - 13 indexes the team's
        ' PlayIDs: set 14 reads PlayIDs(1). A play whose stage has reached or passed its
        ' TotalStages drops back to the standard offense. GetLocation below is therefore never
        ' asked for a stage past the end of the play.
        If mPossession.OffenseSet > 13 Then
            ' mWorking.Possession selects the team with the ball, both here and as the first index
            ' of mInGame everywhere below. Every rating, PlayerID, DefendedBy and playbook lookup
            ' in this method is therefore taken from the offense.
            If mPossession.PlayStage >= PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).TotalStages Then
                ' The drop to 0 happens before the clearing loop. So a play dropped at stage 2 or
                ' later takes the standard-offense branch there, gets OrigOffense filled, and runs
                ' the run-the-play path of Case 0 from the layout the custom play left behind.
                mPossession.OffenseSet = 0
            Else
                I = RandomRange(2, 16)
                ' A roll below PlaybookUse abandons the play. Example: PlaybookUse 10 drops it on
                ' rolls 2-9 and keeps it on 10-16. PlaybookUse 2 or less never drops it, and 17 or
                ' more always does.
                If I < mTeam(mWorking.Possession).PlaybookUse(mPossession.OffenseSet - 13) Then mPossession.OffenseSet = 0
            End If
        End If

        ' Clears the previous layout before this stage is placed, apart from the two exceptions
        ' below. The defense as it stood is copied to OrigDefense every time, because the 2-1-2
        ' zone falls back on it.
        For I = 1 To 16
            OrigDefense(I) = mWorking.DefenseLocation(I)
            ' Sets 11 to 13 at stage 2 keep the previous layout: these self-assignments leave all
            ' three arrays as they were. Cases 11 to 13 then place nobody at stage 2, so their
            ' spots carry over unchanged.
            If mPossession.OffenseSet > 10 And mPossession.OffenseSet <= 13 And mPossession.PlayStage = 2 Then
                mWorking.OffenseLocation(I) = mWorking.OffenseLocation(I)
                ' Because DefenseLocation is kept here, a zone below writes its layout on top of
                ' the old defenders rather than onto empty spots. Man-to-man rewrites only the
                ' spots that hold an attacker.
                mWorking.DefenseLocation(I) = mWorking.DefenseLocation(I)
                mWorking.DefenseLocation2(I) = mWorking.DefenseLocation2(I)
            ElseIf mPossession.OffenseSet = 0 And mPossession.PlayStage >= 2 Then
                ' OrigOffense is filled only on this branch. For every other set or stage it stays
                ' all zero, and only the run-the-play path of Case 0 reads it.
                OrigOffense(I) = mWorking.OffenseLocation(I)
                ' The live arrays are emptied even though OrigOffense keeps the old offense. Case
                ' 0 rebuilds the offense from nothing and uses OrigOffense only to decide who
                ' keeps his spot and which spots are still spoken for.
                mWorking.OffenseLocation(I) = 0
                mWorking.DefenseLocation(I) = 0
                mWorking.DefenseLocation2(I) = 0
            Else
                ' Every other case lands here: set 0 below stage 2, sets 1-10 and custom plays at
                ' any stage, and sets 11-13 at any stage but 2. Every spot starts at 0, so each
                ' placement's 0 test sees only players placed for this stage.
                mWorking.OffenseLocation(I) = 0
                mWorking.DefenseLocation(I) = 0
                ' DefenseLocation2 is cleared along with the others and is not written again in
                ' the offense step. The defender sweep at the end treats a defender listed in it
                ' as already placed.
                mWorking.DefenseLocation2(I) = 0
            End If
        Next I

        ' Inside this With block, .OffenseSet, .PlayStage, .PlayVersion and .DefenseSet all read
        ' mPossession.
        With mPossession
            ' Each Case writes OffenseLocation(spot) = slot, with spot 1-16 and slot 1-5. A
            ' version or stage that has no branch in its Case places nobody, and the sweep after
            ' the Select then scatters all five to random free spots in 6-15.
            Select Case .OffenseSet
                ' The standard offense has no script. Spots come from each player's
                ' shot-preference ratings.
                Case 0 '<--- Standard Offense
                    ' Stage 1: the ball handler always starts on spot 1, and every other player
                    ' draws a group of spots from his ratings.
                    If .PlayStage = 1 Then '<-- Bring Ball Up
                        mWorking.OffenseLocation(1) = mWorking.PlayerWithBall
                        ' Slots are handled in the order 1 to 5. A lower slot therefore gets first
                        ' pick of each group's spots, and a higher slot may find the spots he
                        ' would take already filled.
                        For I = 1 To 5
                            If I <> mWorking.PlayerWithBall Then
                                ' With ShootThrees at 1 and Minutes at 1 or less, the roll is
                                ' fixed at 95. That sends a player to spots 1-5 unless his
                                ' PrefPost plus PrefJumper reaches 95. Example: PrefPost 20 and
                                ' PrefJumper 30 sum to 50, so he goes to spots 1-5.
                                If mTeam(mWorking.Possession).ShootThrees = 1 And mWorking.Minutes <= 1 Then
                                    T = 95
                                Else
                                    ' Otherwise T from 1-100 is split by the running sums of the
                                    ' ratings. Example: PrefPost 30 and PrefJumper 40 send T 1-30
                                    ' to the post spots, 31-70 to the jumper spots and 71-100 to
                                    ' spots 1-5.
                                    T = RandomRange(1, 100)
                                End If
                                ' Already is reset for each player, so whichever of the three draw
                                ' loops below runs keeps going until this player, and only he, has
                                ' been placed.
                                Already = False
                                ' Post spots are tried in the fixed order 12, 13, 15, 8, 9, and
                                ' the first empty one is taken. Only four players are placed
                                ' besides the ball handler, so when one arrives at most three of
                                ' these five spots are filled and S never passes 5.
                                If T <= mInGame(mWorking.Possession, I).Rating_PrefPost Then
                                    ' S counts passes, not spots. Each pass tests the one spot
                                    ' tied to its value, and a filled spot only moves the search
                                    ' to the next value.
                                    S = 0
                                    Do Until Already = True
                                        S = S + 1
                                        If S = 1 Then
                                            ' Example: with teammates already on 12 and 13, this
                                            ' player goes round twice without being placed and
                                            ' takes 15 on the third pass.
                                            If mWorking.OffenseLocation(12) = 0 Then
                                                mWorking.OffenseLocation(12) = I
                                                Already = True
                                            End If
                                        ElseIf S = 2 Then
                                            If mWorking.OffenseLocation(13) = 0 Then
                                                mWorking.OffenseLocation(13) = I
                                                Already = True
                                            End If
                                        ElseIf S = 3 Then
                                            If mWorking.OffenseLocation(15) = 0 Then
                                                mWorking.OffenseLocation(15) = I
                                                Already = True
                                            End If
                                        ElseIf S = 4 Then
                                            If mWorking.OffenseLocation(8) = 0 Then
                                                mWorking.OffenseLocation(8) = I
                                                Already = True
                                            End If
                                        ElseIf S = 5 Then
                                            If mWorking.OffenseLocation(9) = 0 Then
                                                mWorking.OffenseLocation(9) = I
                                                Already = True
                                            End If
                                        End If
                                    Loop
                                ElseIf T <= (mInGame(mWorking.Possession, I).Rating_PrefPost + mInGame(mWorking.Possession, I).Rating_PrefJumper) Then
                                    ' Draws from 6-11, with a draw of 12 turned into 14, giving
                                    ' spots 6, 7, 8, 9, 10, 11 and 14; spot 12 stays with the post
                                    ' group. It redraws until an empty spot comes up, and with at
                                    ' most three of these seven taken one always exists.
                                    Do Until Already = True
                                        S = RandomRange(6, 12)
                                        If S = 12 Then S = 14
                                        ' A draw that lands on a taken spot is thrown away and
                                        ' drawn again, so a teammate is never overwritten. The
                                        ' player ends on whichever empty spot of the seven comes
                                        ' up first.
                                        If mWorking.OffenseLocation(S) = 0 Then
                                            mWorking.OffenseLocation(S) = I
                                            Already = True
                                        End If
                                    Loop
                                Else
                                    ' The ball handler holds spot 1, so spots 2-5 are the ones
                                    ' left. At most four players draw here, so each finds one
                                    ' empty.
                                    Do Until Already = True
                                        ' T can be at most 100. A player whose PrefPost and
                                        ' PrefJumper sum to 100 or more therefore never reaches
                                        ' this group, and one whose sum is 0 always does.
                                        S = RandomRange(1, 5)
                                        If mWorking.OffenseLocation(S) = 0 Then
                                            mWorking.OffenseLocation(S) = I
                                            Already = True
                                        End If
                                    Loop
                                End If
                            End If
                        Next I
                    Else '<-- Run The Play
                        ' Running the play: the ball holder stays on the spot the ball is at. He
                        ' is erased from OrigOffense so his old spot counts as open to the others.
                        mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                        For J = 1 To 16
                            If OrigOffense(J) = mWorking.PlayerWithBall Then OrigOffense(J) = 0
                        Next J
                        ' Each other player rolls a zone again. If his spot in OrigOffense already
                        ' lies in that zone, he keeps it. Otherwise he takes a spot that is empty
                        ' both now and in OrigOffense, and is then erased from OrigOffense so a
                        ' later player may take his old spot. The OrigOffense test stops him
                        ' grabbing a spot still held by a higher slot that has not been handled
                        ' yet and may keep it. A player with no spot in OrigOffense is placed by
                        ' nobody here and is left to the sweep after the Select.
                        For I = 1 To 5
                            ' Each slot other than the holder repeats the stage 1 choice: a fresh
                            ' T against the same running rating sums picks his group. At a
                            ' PlayStage below 1, OrigOffense is still all zero, so only the holder
                            ' is placed here and the sweep scatters everyone else.
                            If I <> mWorking.PlayerWithBall Then
                                ' Unlike stage 1, this roll is always a fresh 1-100 draw. The
                                ' ShootThrees and Minutes override does not apply while the play
                                ' is running.
                                T = RandomRange(1, 100)
                                Already = False
                                If T <= mInGame(mWorking.Possession, I).Rating_PrefPost Then
                                    ' The scan starts at spot 1, so the lowest spot still holding
                                    ' this player in OrigOffense decides whether he stays or
                                    ' moves.
                                    For N = 1 To 16
                                        If OrigOffense(N) = I Then
                                            ' Spots 8, 9, 12, 13 and 15 are the post group from
                                            ' stage 1, and a player already on one of them stays
                                            ' there.
                                            If N = 8 Or N = 9 Or N = 12 Or N = 13 Or N = 15 Then
                                                ' Keeping his spot leaves his OrigOffense entry in
                                                ' place. Later players then see that spot as taken
                                                ' in both arrays and cannot draw it.
                                                mWorking.OffenseLocation(N) = I
                                            Else
                                                ' Same fixed order as stage 1, now also requiring
                                                ' the spot to be empty in OrigOffense.
                                                S = 0
                                                ' Example: a player whose old spot is 3 rolls post,
                                                ' and 12 is empty both now and in OrigOffense, so he
                                                ' moves to 12 and spot 3 is freed for the slots
                                                ' after him. If 12 is empty now but still held in
                                                ' OrigOffense by a slot not yet handled, it is
                                                ' skipped and 13 is tried.
                                                Do Until Already = True
                                                    S = S + 1
                                                    If S = 1 Then
                                                        If mWorking.OffenseLocation(12) = 0 And OrigOffense(12) = 0 Then
                                                            mWorking.OffenseLocation(12) = I
                                                            For J = 1 To 16
                                                                If OrigOffense(J) = I Then OrigOffense(J) = 0
                                                            Next J
                                                            Already = True
                                                        End If
                                                    ElseIf S = 2 Then
                                                        If mWorking.OffenseLocation(13) = 0 And OrigOffense(13) = 0 Then
                                                            mWorking.OffenseLocation(13) = I
                                                            For J = 1 To 16
                                                                If OrigOffense(J) = I Then OrigOffense(J) = 0
                                                            Next J
                                                            Already = True
                                                        End If
                                                    ElseIf S = 3 Then
                                                        If mWorking.OffenseLocation(15) = 0 And OrigOffense(15) = 0 Then
                                                            mWorking.OffenseLocation(15) = I
                                                            For J = 1 To 16
                                                                If OrigOffense(J) = I Then OrigOffense(J) = 0
                                                            Next J
                                                            Already = True
                                                        End If
                                                    ElseIf S = 4 Then
                                                        If mWorking.OffenseLocation(8) = 0 And OrigOffense(8) = 0 Then
                                                            mWorking.OffenseLocation(8) = I
                                                            For J = 1 To 16
                                                                If OrigOffense(J) = I Then OrigOffense(J) = 0
                                                            Next J
                                                            Already = True
                                                        End If
                                                    ElseIf S = 5 Then
                                                        If mWorking.OffenseLocation(9) = 0 And OrigOffense(9) = 0 Then
                                                            mWorking.OffenseLocation(9) = I
                                                            For J = 1 To 16
                                                                If OrigOffense(J) = I Then OrigOffense(J) = 0
                                                            Next J
                                                            Already = True
                                                        End If
                                                    End If
                                                Loop
                                            End If
                                            ' Setting the loop variable to its upper bound ends
                                            ' the For after Next, so only the first spot holding
                                            ' this player is looked at.
                                            N = 16
                                        End If
                                    Next N
                                ElseIf T <= (mInGame(mWorking.Possession, I).Rating_PrefPost + mInGame(mWorking.Possession, I).Rating_PrefJumper) Then
                                    ' The jumper group follows the same pattern: the old spot is
                                    ' checked against spots 6-11 and 14, and only a player
                                    ' standing outside them draws a new spot.
                                    For N = 1 To 16
                                        If OrigOffense(N) = I Then
                                            ' Spots 6-11 and 14 are the jumper spots, the same set
                                            ' stage 1 draws from.
                                            If (N >= 6 And N <= 11) Or N = 14 Then
                                                ' Because his OrigOffense entry stays, a later
                                                ' teammate's jumper draw can never land on this spot
                                                ' and overwrite him.
                                                mWorking.OffenseLocation(N) = I
                                            Else
                                                ' Example: a player on old spot 2 who rolls jumper
                                                ' keeps drawing from 6-11 and 14 until a spot empty
                                                ' in both arrays comes up. His entry on 2 is then
                                                ' erased, so a later perimeter player may take spot
                                                ' 2.
                                                Do Until Already = True
                                                    ' Same draw as stage 1: 6-11, with 12 turned into
                                                    ' 14.
                                                    S = RandomRange(6, 12)
                                                    If S = 12 Then S = 14
                                                    If mWorking.OffenseLocation(S) = 0 And OrigOffense(S) = 0 Then
                                                        mWorking.OffenseLocation(S) = I
                                                        For J = 1 To 16
                                                            If OrigOffense(J) = I Then OrigOffense(J) = 0
                                                        Next J
                                                        Already = True
                                                    End If
                                                Loop
                                            End If
                                            N = 16
                                        End If
                                    Next N
                                Else
                                    ' The rest of the roll, above PrefPost plus PrefJumper,
                                    ' selects the perimeter group. As at stage 1, a player whose
                                    ' two ratings sum to 100 or more never lands here.
                                    For N = 1 To 16
                                        If OrigOffense(N) = I Then
                                            ' Spots 1-5 form this group, and a player already on
                                            ' one of them stays.
                                            If N >= 1 And N <= 5 Then
                                                mWorking.OffenseLocation(N) = I
                                            Else
                                                Do Until Already = True
                                                    S = RandomRange(1, 5)
                                                    ' The spots 1-5 include the ball spot whenever the
                                                    ' ball is on one of them. The holder was placed
                                                    ' there first, so the 0 test on OffenseLocation
                                                    ' keeps a drawing player off it.
                                                    If mWorking.OffenseLocation(S) = 0 And OrigOffense(S) = 0 Then
                                                        mWorking.OffenseLocation(S) = I
                                                        For J = 1 To 16
                                                            If OrigOffense(J) = I Then OrigOffense(J) = 0
                                                        Next J
                                                        Already = True
                                                    End If
                                                Loop
                                            End If
                                            N = 16
                                        End If
                                    Next N
                                End If
                            End If
                        Next I
                    End If
                ' Cases 1 to 7 are fixed scripts. Each version lists, for each stage, which slot
                ' stands on which spot, and ignores the ball spot and ratings.
                Case 1 '<--- PnR
                    ' The scripts in Cases 1-7 never read PlayerWithBall. The ball ends wherever
                    ' the script puts the holder, because the scan after the sweep rebuilds
                    ' BallPosition from the spot he ends on.
                    If .PlayVersion = 1 Then
                        If .PlayStage = 1 Then
                            ' Stage 1 is the same in all four versions: slot 1 on 1, slot 2 on 8,
                            ' slot 3 on 9, slot 4 on 12, slot 5 on 13.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(8) = 2
                            mWorking.OffenseLocation(9) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(1) = 1
                            ' Compared with stage 1, only slots 2 and 3 move: slot 2 goes from 8
                            ' to 3 and slot 3 from 9 to 15. Slots 1, 4 and 5 hold their spots.
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(15) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ' Every version of this Case treats stage 3 and later alike, because the
                        ' test is >= 3.
                        ElseIf .PlayStage >= 3 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(3) = 2
                            ' Stage 3 differs from stage 2 only in slot 3 moving from 15 to 2.
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        End If
                    ' Version 2 ends on the same stage 3 layout as version 1. The two versions
                    ' differ only at stage 2, where version 2 puts slot 2 on 15 and slot 3 on 2.
                    ElseIf .PlayVersion = 2 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(8) = 2
                            mWorking.OffenseLocation(9) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(15) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf .PlayStage >= 3 Then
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
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            ' Version 3 is the only PnR version whose later layout leaves spot 13
                            ' empty: at stage 3 it moves slot 4 to 14 and slot 5 onto 12.
                            mWorking.OffenseLocation(7) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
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
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(15) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf .PlayStage >= 3 Then
                            ' Version 4 is the only PnR version that moves slot 1 off spot 1,
                            ' sending him to 11 from stage 3 on.
                            mWorking.OffenseLocation(11) = 1
                            mWorking.OffenseLocation(10) = 2
                            mWorking.OffenseLocation(4) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        End If
                    End If
                ' Every HHG version lists stages 1-5 only. A later stage places nobody and is left
                ' to the sweep.
                Case 2 '<--- HHG
                    If .PlayVersion = 1 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf .PlayStage = 2 Then
                            ' From stage 1, slot 1 moves from 1 to 4, slot 2 from 4 to 13 and slot
                            ' 4 from 12 to 10. Slots 3 and 5 stay on 5 and 11.
                            mWorking.OffenseLocation(4) = 1
                            mWorking.OffenseLocation(13) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(10) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(4) = 1
                            mWorking.OffenseLocation(11) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(10) = 4
                            mWorking.OffenseLocation(5) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(13) = 1
                            mWorking.OffenseLocation(11) = 2
                            mWorking.OffenseLocation(10) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(5) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(5) = 2
                            mWorking.OffenseLocation(10) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(12) = 5
                        End If
                    ' Version 2 is version 1 with slots 2 and 3 trading roles, and slots 4 and 5
                    ' trading roles, at every stage. Example: at stage 1, version 1 has slot 2 on
                    ' 4 and slot 3 on 5, and version 2 has slot 3 on 4 and slot 2 on 5. Editing
                    ' one version's spots breaks this pairing unless the other is edited to match.
                    ElseIf .PlayVersion = 2 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(5) = 2
                            mWorking.OffenseLocation(4) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(4) = 1
                            mWorking.OffenseLocation(5) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(4) = 1
                            mWorking.OffenseLocation(12) = 2
                            mWorking.OffenseLocation(11) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(13) = 1
                            mWorking.OffenseLocation(10) = 2
                            mWorking.OffenseLocation(11) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(4) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(10) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(4) = 5
                        End If
                    ElseIf .PlayVersion = 3 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(1) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 3 Then
                            ' From stage 2 only slot 2 moves, from 2 to 13. Version 4 makes the
                            ' matching step at the same stage, moving its slot 2 from 3 to 12.
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(13) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(1) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(13) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(1) = 4
                            mWorking.OffenseLocation(4) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(4) = 5
                        End If
                    ' Version 4 opens on exactly the layout version 3 ends on at stage 5.
                    ElseIf .PlayVersion = 4 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(4) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(13) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(4) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(13) = 1
                            mWorking.OffenseLocation(12) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(4) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(12) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(4) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(13) = 5
                        End If
                    End If
                ' Versions 1 and 2 end at stage 5. Versions 3 and 4 reuse the stage 4 layout for
                ' every stage from 4 up.
                Case 3 '<--- Elevators
                    If .PlayVersion = 1 Then
                        If .PlayStage = 1 Then
                            ' Version 1 opens on the layout version 2 ends on at stage 5, and
                            ' version 2 opens on the layout version 1 ends on. Either version can
                            ' therefore follow the other without anyone moving.
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(7) = 4
                            mWorking.OffenseLocation(14) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(13) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(1) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(15) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(1) = 5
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
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(13) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(2) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(13) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(2) = 4
                            mWorking.OffenseLocation(1) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(15) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(1) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(7) = 4
                            mWorking.OffenseLocation(14) = 5
                        End If
                    ElseIf .PlayVersion = 3 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(7) = 4
                            mWorking.OffenseLocation(14) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(1) = 4
                            mWorking.OffenseLocation(11) = 5
                        ' From stage 3 to stage 4 only slot 2 moves, from 3 to 15. Version 4 makes
                        ' the same kind of step with slot 3, from 2 to 15.
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(7) = 5
                        ElseIf .PlayStage >= 4 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(15) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(7) = 5
                        End If
                    ElseIf .PlayVersion = 4 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(6) = 4
                            mWorking.OffenseLocation(14) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(1) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(6) = 5
                        ElseIf .PlayStage >= 4 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(15) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(6) = 5
                        End If
                    End If
                ' Versions 2 and 4 run to stage 6, and versions 1 and 3 to stage 5.
                Case 4 '<--- Delay Special
                    ' Versions 1 and 3 are the same play with spots 2 and 3, 8 and 9, 10 and 11,
                    ' and 12 and 13 exchanged at every stage. Versions 2 and 4 are paired the same
                    ' way. Example: version 1 stage 1 puts slot 3 on 9 and slot 4 on 12, and
                    ' version 3 stage 1 puts slot 3 on 8 and slot 4 on 13.
                    If .PlayVersion = 1 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(9) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf .PlayStage = 2 Then
                            ' From stage 1 only slot 4 moves, from 12 to 2. Version 3 mirrors this
                            ' step, moving slot 4 from 13 to 3.
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(9) = 3
                            mWorking.OffenseLocation(2) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(13) = 2
                            mWorking.OffenseLocation(10) = 3
                            mWorking.OffenseLocation(2) = 4
                            mWorking.OffenseLocation(1) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(8) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(10) = 3
                            mWorking.OffenseLocation(2) = 4
                            mWorking.OffenseLocation(1) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(11) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        End If
                    ElseIf .PlayVersion = 2 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(11) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(9) = 4
                            mWorking.OffenseLocation(2) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(12) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(10) = 4
                            mWorking.OffenseLocation(2) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(8) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(10) = 4
                            mWorking.OffenseLocation(2) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(11) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(1) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(11) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(1) = 4
                            mWorking.OffenseLocation(9) = 5
                        ElseIf .PlayStage = 6 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(10) = 5
                        End If
                    ElseIf .PlayVersion = 3 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(8) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(8) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(13) = 1
                            mWorking.OffenseLocation(12) = 2
                            mWorking.OffenseLocation(11) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(1) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(9) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(11) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(1) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(10) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        End If
                    ElseIf .PlayVersion = 4 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(10) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(8) = 4
                            mWorking.OffenseLocation(3) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(13) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(3) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(9) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(3) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(13) = 1
                            mWorking.OffenseLocation(10) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(1) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(10) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(1) = 4
                            mWorking.OffenseLocation(8) = 5
                        ElseIf .PlayStage = 6 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(11) = 5
                        End If
                    End If
                ' Versions 1 and 2 run to stage 6, and versions 3 and 4 to stage 7.
                Case 5 '<--- PUJ
                    ' Version 2 reuses version 1's layouts in a different order: its stages 2, 3,
                    ' 5 and 6 match version 1's stages 5, 6, 2 and 3. Version 1 stage 6 and
                    ' version 2 stage 3 both put slot 2 on 4 and slot 3 on 13.
                    If .PlayVersion = 1 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(4) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(2) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(12) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(2) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(5) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 6 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(12) = 5
                        End If
                    ElseIf .PlayVersion = 2 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(5) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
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
                    ' Version 4 is version 3 with spots 2 and 3, 4 and 5, 6 and 7, 10 and 11, and
                    ' 12 and 13 exchanged, and with slots 3 and 4 trading roles, at all seven
                    ' stages. Example: version 3 stage 1 has slot 2 on 7 and slot 5 on 12, and
                    ' version 4 has slot 2 on 6 and slot 5 on 13.
                    ElseIf .PlayVersion = 3 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(7) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(5) = 1
                            mWorking.OffenseLocation(7) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(5) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(5) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(4) = 3
                            mWorking.OffenseLocation(2) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(2) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf .PlayStage = 6 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(4) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf .PlayStage = 7 Then
                            mWorking.OffenseLocation(13) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(4) = 3
                            mWorking.OffenseLocation(6) = 4
                            mWorking.OffenseLocation(11) = 5
                        End If
                    ElseIf .PlayVersion = 4 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(6) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(4) = 1
                            mWorking.OffenseLocation(6) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(4) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(4) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 6 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 7 Then
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(7) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(10) = 5
                        End If
                    End If
                ' All four versions run six stages, and stage 1 is the same layout in every
                ' version.
                Case 6 '<--- Play from PUJ
                    If .PlayVersion = 1 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(4) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(4) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ' Stage 4 repeats stage 3 exactly in versions 1 and 2, so nobody moves
                        ' between those two stages.
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(4) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(4) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(15) = 5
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
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(5) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(5) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(5) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(5) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(15) = 4
                            mWorking.OffenseLocation(10) = 5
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
                        ElseIf .PlayStage = 2 Then
                            ' Stage 2 of version 3 is the same layout as stage 2 of version 1, and
                            ' stage 2 of version 4 matches stage 2 of version 2.
                            mWorking.OffenseLocation(4) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(6) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(5) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(14) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(14) = 5
                        ElseIf .PlayStage = 6 Then
                            ' In versions 3 and 4, stage 6 returns to the stage 1 layout exactly.
                            ' Versions 1 and 2 end elsewhere, with slots 4 and 5 on 11 and 12 or
                            ' on 13 and 10.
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
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(5) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(7) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(4) = 3
                            mWorking.OffenseLocation(14) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(14) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 6 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        End If
                    End If
                ' Six stages in every version. Versions 1 and 2 share stage 1, as do versions 3
                ' and 4.
                Case 7 '<--- Circle
                    If .PlayVersion = 1 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(12) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(1) = 4
                            mWorking.OffenseLocation(4) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(6) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(1) = 4
                            mWorking.OffenseLocation(4) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(6) = 4
                            mWorking.OffenseLocation(2) = 5
                        ElseIf .PlayStage = 5 Then
                            ' From stage 4 only slot 4 moves, from 6 to 4. Stage 6 then brings
                            ' slot 1 back to spot 1.
                            mWorking.OffenseLocation(3) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(2) = 5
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
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(1) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(7) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(1) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(12) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(7) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(12) = 2
                            mWorking.OffenseLocation(1) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(5) = 5
                        ElseIf .PlayStage = 6 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(13) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(5) = 5
                        End If
                    ElseIf .PlayVersion = 3 Then
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(10) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(2) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(13) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(10) = 4
                            mWorking.OffenseLocation(1) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(13) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(9) = 3
                            mWorking.OffenseLocation(10) = 4
                            mWorking.OffenseLocation(1) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(9) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(10) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(11) = 5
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
                        ElseIf .PlayStage = 2 Then
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(11) = 3
                            mWorking.OffenseLocation(2) = 4
                            mWorking.OffenseLocation(3) = 5
                        ElseIf .PlayStage = 3 Then
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(11) = 3
                            mWorking.OffenseLocation(8) = 4
                            mWorking.OffenseLocation(3) = 5
                        ElseIf .PlayStage = 4 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(8) = 2
                            mWorking.OffenseLocation(12) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(3) = 5
                        ElseIf .PlayStage = 5 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(10) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(3) = 5
                        ElseIf .PlayStage = 6 Then
                            mWorking.OffenseLocation(12) = 1
                            mWorking.OffenseLocation(1) = 2
                            mWorking.OffenseLocation(2) = 3
                            mWorking.OffenseLocation(3) = 4
                            mWorking.OffenseLocation(10) = 5
                        End If
                    End If
                ' The Set plays (8-10) choose the layout by where the ball is, and BallPosition
                ' still holds the spot from before this setup. S is drawn once and shared by every
                ' rating test in this Case. Versions 1 and 2 share one layout table, and versions
                ' 3 and 4 another.
                Case 8 '<--- PnR Set
                    S = RandomRange(1, 100)
                    ' Versions are handled in pairs: 1 and 2 use this table and 3 and 4 use the
                    ' next one. Within a pair, PlayVersion changes nothing.
                    If .PlayVersion = 1 Or .PlayVersion = 2 Then
                        ' Stage 1 is a fixed start. Every later stage depends only on the ball
                        ' spot.
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(4) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.BallPosition = 2 Then
                            ' Each layout puts a fixed slot on the ball spot whoever holds the
                            ' ball. Example: ball on 2 held by slot 1 keeps BallPosition at 2, but
                            ' if slot 4 held it, he stands on 12 and the scan after the sweep
                            ' moves BallPosition to 12.
                            mWorking.OffenseLocation(2) = 1
                            ' Slot 2's PrefPerim decides between spot 4 and spot 8. Example:
                            ' PrefPerim 60 puts him on 4 for draws 1-60 and on 8 otherwise.
                            If S <= (mInGame(mWorking.Possession, 2).Rating_PrefPerim) Then
                                mWorking.OffenseLocation(4) = 2
                            Else
                                mWorking.OffenseLocation(8) = 2
                            End If
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf mWorking.BallPosition = 3 Then
                            mWorking.OffenseLocation(2) = 1
                            ' Slot 2's rating again decides, here between spot 5 and spot 9.
                            If S <= (mInGame(mWorking.Possession, 2).Rating_PrefPerim) Then
                                mWorking.OffenseLocation(5) = 2
                            Else
                                mWorking.OffenseLocation(9) = 2
                            End If
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(11) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.BallPosition = 4 Or mWorking.BallPosition = 8 Or mWorking.BallPosition = 10 Then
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
                            ' On ball 5, 9 or 11, slot 1 leaves spot 2 for 12, and slot 4 takes
                            ' 11. Spot 11 is thus covered when the ball is there.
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
                            ' With the ball on 12, the layout depends on who holds it. Only slots
                            ' 1, 2, 4 and 5 have one; any other holder places nobody, and the
                            ' sweep scatters all five.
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
                                ' Slot 5 stands on 12 and slot 4 on 10, so the holder is the one
                                ' on the ball spot.
                                mWorking.OffenseLocation(12) = 5
                                mWorking.OffenseLocation(10) = 4
                            End If
                        ElseIf mWorking.BallPosition = 13 Then
                            ' With the ball on 13, only holders 3 and 5 have a layout. Any other
                            ' holder places nobody, and the sweep scatters all five.
                            If mWorking.PlayerWithBall = 3 Then
                                ' Holder 3 on 13 gets the same layout as holder 4 on 12 in the
                                ' branch above, which already has slot 3 standing on 13.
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
                            ' Here the ball is on 1, 6, 7, 14, 15 or 16 after stage 1. The holder
                            ' stays where the ball is, and the others go to home spots by slot: 1
                            ' to 2, 2 to 4, 3 to 3, 4 to 12, 5 to 13. None of those home spots can
                            ' be the ball spot here, so the holder is never overwritten.
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            For I = 1 To 5
                                If mWorking.PlayerWithBall <> I Then
                                    If I = 1 Then
                                        mWorking.OffenseLocation(2) = I
                                    ElseIf I = 2 Then
                                        mWorking.OffenseLocation(4) = I
                                    ElseIf I = 3 Then
                                        mWorking.OffenseLocation(3) = I
                                    ElseIf I = 4 Then
                                        mWorking.OffenseLocation(12) = I
                                    ElseIf I = 5 Then
                                        mWorking.OffenseLocation(13) = I
                                    End If
                                End If
                            Next I
                        End If
                    ' Versions 3 and 4 keep slot 5 on spot 14 at stage 1 and for ball spots 2, 3
                    ' and 14.
                    ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then
                        ' Versions 3 and 4 open with slot 2 on 3, slot 3 on 13 and slot 5 on 14,
                        ' where versions 1 and 2 use 4, 3 and 13.
                        If .PlayStage = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(14) = 5
                        ElseIf mWorking.BallPosition = 2 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(13) = 3
                            ' Slot 4's own PrefPerim decides between 4 and 8 here. Slot 3's
                            ' decides between 5 and 9 in the next branch.
                            If S <= (mInGame(mWorking.Possession, 4).Rating_PrefPerim) Then
                                mWorking.OffenseLocation(4) = 4
                            Else
                                mWorking.OffenseLocation(8) = 4
                            End If
                            mWorking.OffenseLocation(14) = 5
                        ElseIf mWorking.BallPosition = 3 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            If S <= (mInGame(mWorking.Possession, 3).Rating_PrefPerim) Then
                                mWorking.OffenseLocation(5) = 3
                            Else
                                mWorking.OffenseLocation(9) = 3
                            End If
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(14) = 5
                        ElseIf mWorking.BallPosition = 4 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf mWorking.BallPosition = 5 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(5) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.BallPosition = 8 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(8) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf mWorking.BallPosition = 9 Then
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(9) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.BallPosition = 12 Then
                            ' With the ball on 12, only holders 4 and 5 have a layout here. Any
                            ' other holder places nobody.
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
                            ' With the ball on 13, only holders 3 and 5 have a layout here.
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
                            mWorking.OffenseLocation(2) = 1
                            mWorking.OffenseLocation(3) = 2
                            mWorking.OffenseLocation(13) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(14) = 5
                        Else
                            ' The ball spots reaching here are 1, 6, 7, 10, 11, 15 and 16. None of
                            ' them is a home spot (2, 3, 4, 12 or 13), so the holder keeps his
                            ' spot.
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            For I = 1 To 5
                                If mWorking.PlayerWithBall <> I Then
                                    If I = 1 Then
                                        mWorking.OffenseLocation(2) = I
                                    ElseIf I = 2 Then
                                        mWorking.OffenseLocation(4) = I
                                    ElseIf I = 3 Then
                                        mWorking.OffenseLocation(3) = I
                                    ElseIf I = 4 Then
                                        mWorking.OffenseLocation(12) = I
                                    ElseIf I = 5 Then
                                        mWorking.OffenseLocation(13) = I
                                    End If
                                End If
                            Next I
                        End If
                    End If
                ' HHG Set has no PlayStage test, so the layout follows the ball spot alone. In
                ' versions 1 and 2, both rating tests use slot 4's PrefPerim.
                Case 9 '<--- HHG Set
                    S = RandomRange(1, 100)
                    If .PlayVersion = 1 Or .PlayVersion = 2 Then
                        ' Because there is no stage test, stage 1 here is also chosen by the ball
                        ' spot left from before this call. Example: ball on 1 gives slots 1-3
                        ' spots 1-3, with 4 on 13 and 5 on 14.
                        If mWorking.BallPosition = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(14) = 5
                        ElseIf mWorking.BallPosition = 2 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(7) = 3
                            If S <= (mInGame(mWorking.Possession, 4).Rating_PrefPerim) Then
                                mWorking.OffenseLocation(4) = 4
                            Else
                                mWorking.OffenseLocation(8) = 4
                            End If
                            mWorking.OffenseLocation(10) = 5
                        ElseIf mWorking.BallPosition = 3 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(6) = 2
                            mWorking.OffenseLocation(3) = 3
                            If S <= (mInGame(mWorking.Possession, 4).Rating_PrefPerim) Then
                                mWorking.OffenseLocation(5) = 4
                            Else
                                mWorking.OffenseLocation(9) = 4
                            End If
                            mWorking.OffenseLocation(11) = 5
                        ElseIf mWorking.BallPosition = 4 Or mWorking.BallPosition = 12 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(10) = 3
                            mWorking.OffenseLocation(4) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf mWorking.BallPosition = 5 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(11) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(5) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.BallPosition = 6 Or mWorking.BallPosition = 9 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(6) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(9) = 4
                            mWorking.OffenseLocation(11) = 5
                        ElseIf mWorking.BallPosition = 7 Or mWorking.BallPosition = 8 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(7) = 3
                            mWorking.OffenseLocation(8) = 4
                            mWorking.OffenseLocation(10) = 5
                        ElseIf mWorking.BallPosition = 10 Then
                            ' With the ball on 10, only holders 3 and 5 have a layout. Any other
                            ' holder places nobody.
                            If mWorking.PlayerWithBall = 3 Then
                                ' Each holder-specific layout on 10, 11 and 13 reuses another
                                ' branch's layout, chosen so the holder stands on the ball spot.
                                ' Example: holder 3 on 10 gets the ball-on-4 layout, and holder 5
                                ' gets the ball-on-7 layout.
                                mWorking.OffenseLocation(1) = 1
                                mWorking.OffenseLocation(2) = 2
                                mWorking.OffenseLocation(10) = 3
                                mWorking.OffenseLocation(4) = 4
                                mWorking.OffenseLocation(12) = 5
                            ElseIf mWorking.PlayerWithBall = 5 Then
                                mWorking.OffenseLocation(1) = 1
                                mWorking.OffenseLocation(2) = 2
                                mWorking.OffenseLocation(7) = 3
                                mWorking.OffenseLocation(8) = 4
                                mWorking.OffenseLocation(10) = 5
                            End If
                        ElseIf mWorking.BallPosition = 11 Then
                            ' With the ball on 11, only holders 2 and 5 have a layout.
                            If mWorking.PlayerWithBall = 2 Then
                                mWorking.OffenseLocation(1) = 1
                                mWorking.OffenseLocation(11) = 2
                                mWorking.OffenseLocation(3) = 3
                                mWorking.OffenseLocation(5) = 4
                                mWorking.OffenseLocation(13) = 5
                            ElseIf mWorking.PlayerWithBall = 5 Then
                                mWorking.OffenseLocation(1) = 1
                                mWorking.OffenseLocation(6) = 2
                                mWorking.OffenseLocation(3) = 3
                                mWorking.OffenseLocation(9) = 4
                                mWorking.OffenseLocation(11) = 5
                            End If
                        ElseIf mWorking.BallPosition = 13 Then
                            ' With the ball on 13, only holders 4 and 5 have a layout.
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
                            ' Ball on 14 uses the same layout as ball on 1, which already has slot
                            ' 5 on 14.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(14) = 5
                        Else
                            ' Only ball spots 15 and 16 get here, since every spot from 1 to 14
                            ' has its own branch. The home spots 1, 2, 3, 13 and 14 therefore
                            ' never clash with the ball.
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            For I = 1 To 5
                                If mWorking.PlayerWithBall <> I Then
                                    If I = 1 Then
                                        mWorking.OffenseLocation(1) = I
                                    ElseIf I = 2 Then
                                        mWorking.OffenseLocation(2) = I
                                    ElseIf I = 3 Then
                                        mWorking.OffenseLocation(3) = I
                                    ElseIf I = 4 Then
                                        mWorking.OffenseLocation(13) = I
                                    ElseIf I = 5 Then
                                        mWorking.OffenseLocation(14) = I
                                    End If
                                End If
                            Next I
                        End If
                    ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then
                        ' Versions 3 and 4 treat ball spots 1, 12 and 13 alike.
                        If mWorking.BallPosition = 1 Or mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Then
                            ' Holder 4 on 13 is covered by this layout, but a holder of another
                            ' slot on 12 or 13 ends elsewhere. Example: ball on 12 held by slot 5
                            ' puts him on 14, and the scan after the sweep moves BallPosition to
                            ' 14.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(14) = 5
                        ElseIf mWorking.BallPosition = 2 Then
                            ' On ball 2, slot 3 leaves 3 for 14. On ball 3, slot 2 leaves 2 for
                            ' 14. In both, slot 5 drops from 14 to 12.
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(14) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf mWorking.BallPosition = 3 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(14) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(13) = 4
                            mWorking.OffenseLocation(12) = 5
                        ElseIf mWorking.BallPosition = 14 Then
                            ' Slots 1 and 4 take spots 1 and 13 whoever holds the ball on 14. A
                            ' holder of 2, 3 or 5 takes 14, and the other two of those three keep
                            ' their usual spots. A holder of 1 or 4 leaves slots 2, 3 and 5 to the
                            ' sweep.
                            mWorking.OffenseLocation(1) = 1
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
                            ' The ball spots here are 4-11, 15 and 16. The home spots 1, 2, 3, 13
                            ' and 14 do not overlap them.
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            For I = 1 To 5
                                If mWorking.PlayerWithBall <> I Then
                                    If I = 1 Then
                                        mWorking.OffenseLocation(1) = I
                                    ElseIf I = 2 Then
                                        mWorking.OffenseLocation(2) = I
                                    ElseIf I = 3 Then
                                        mWorking.OffenseLocation(3) = I
                                    ElseIf I = 4 Then
                                        mWorking.OffenseLocation(13) = I
                                    ElseIf I = 5 Then
                                        mWorking.OffenseLocation(14) = I
                                    End If
                                End If
                            Next I
                        End If
                    End If
                ' Like HHG Set, Elevators Set has no stage test. Versions 1 and 2 use slot 2's
                ' PrefPerim for both rating tests.
                Case 10 '<--- Elevators Set
                    S = RandomRange(1, 100)
                    If .PlayVersion = 1 Or .PlayVersion = 2 Then
                        ' Ball on 1 sends slots 1-3 to spots 1-3, with 4 on 12 and 5 on 13. These
                        ' are the same home spots the fallback below uses for slots that do not
                        ' hold the ball.
                        If mWorking.BallPosition = 1 Then
                            mWorking.OffenseLocation(1) = 1
                            mWorking.OffenseLocation(2) = 2
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.BallPosition = 2 Or mWorking.BallPosition = 12 Then
                            ' Ball 2 shares a layout with ball 12, and ball 3 with ball 13. Slot 4
                            ' stands on 12 and slot 5 on 13 in all of them, so the ball spot is
                            ' covered either way. Slot 1 moves to 2 here.
                            mWorking.OffenseLocation(2) = 1
                            If S <= (mInGame(mWorking.Possession, 2).Rating_PrefPerim) Then
                                mWorking.OffenseLocation(4) = 2
                            Else
                                mWorking.OffenseLocation(8) = 2
                            End If
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.BallPosition = 3 Or mWorking.BallPosition = 13 Then
                            mWorking.OffenseLocation(2) = 1
                            If S <= (mInGame(mWorking.Possession, 2).Rating_PrefPerim) Then
                                mWorking.OffenseLocation(5) = 2
                            Else
                                mWorking.OffenseLocation(9) = 2
                            End If
                            mWorking.OffenseLocation(3) = 3
                            mWorking.OffenseLocation(12) = 4
                            mWorking.OffenseLocation(13) = 5
                        ElseIf mWorking.BallPosition = 4 Then
                            ' On ball 4, 5, 8 or 9, slot 2 stands on the ball spot and slot 1
                            ' returns to spot 1. Example: ball on 9 puts slot 2 on 9, with the
                            ' rest on their home spots.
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
                            ' The ball spots here are 6, 7, 10, 11, 14, 15 and 16. The home spots
                            ' 1, 2, 3, 12 and 13 do not overlap them.
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            For I = 1 To 5
                                If mWorking.PlayerWithBall <> I Then
                                    If I = 1 Then
                                        mWorking.OffenseLocation(1) = I
                                    ElseIf I = 2 Then
                                        mWorking.OffenseLocation(2) = I
                                    ElseIf I = 3 Then
                                        mWorking.OffenseLocation(3) = I
                                    ElseIf I = 4 Then
                                        mWorking.OffenseLocation(12) = I
                                    ElseIf I = 5 Then
                                        mWorking.OffenseLocation(13) = I
                                    End If
                                End If
                            Next I
                        End If
                    ' In versions 3 and 4 the ball spot moves slot 1 between 1, 4 and 5, and slot
                    ' 5 between 14 and 12.
                    ElseIf .PlayVersion = 3 Or .PlayVersion = 4 Then
                        If mWorking.BallPosition = 1 Or mWorking.BallPosition = 14 Then
                            ' Ball 1 and ball 14 share the opening layout, which has slot 1 on 1
                            ' and slot 5 on 14.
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
                            ' The ball spots here are 6-11, 15 and 16. The home spots 1, 2, 3, 12
                            ' and 13 do not overlap them.
                            mWorking.OffenseLocation(mWorking.BallPosition) = mWorking.PlayerWithBall
                            For I = 1 To 5
                                If mWorking.PlayerWithBall <> I Then
                                    If I = 1 Then
                                        mWorking.OffenseLocation(1) = I
                                    ElseIf I = 2 Then
                                        mWorking.OffenseLocation(2) = I
                                    ElseIf I = 3 Then
                                        mWorking.OffenseLocation(3) = I
                                    ElseIf I = 4 Then
                                        mWorking.OffenseLocation(12) = I
                                    ElseIf I = 5 Then
                                        mWorking.OffenseLocation(13) = I
                                    End If
                                End If
                            Next I
                        End If
                    End If
                ' Lob Drive places nothing at stage 2, so the layout kept by the clearing loop
                ' stands. Players are matched to PlayerCalled by PlayerID, not by slot. The first
                ' called player takes spot 1.
                Case 11 '<--- Lob Drive
                    ' Stage 1 and every stage past 2 rebuild the whole layout here, because the
                    ' clearing loop emptied the arrays for those stages.
                    If .PlayStage <> 2 Then
                        For I = 1 To 5
                            ' Slots are matched by PlayerID. If PlayerCalled(1) is not among the
                            ' five on court, spot 1 stays empty, since none of the draws below
                            ' include it.
                            If mInGame(mWorking.Possession, I).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                                mWorking.OffenseLocation(1) = I
                            End If
                        Next I
                        ' The second called player rolls T against PrefPost+PrefDunk, then against
                        ' that sum plus PrefJumper+PrefDrive. Example: Post 20, Dunk 10, Jumper
                        ' 25, Drive 15 send T 1-30 to one of 8, 9, 12, 13, 15, T 31-70 to one of
                        ' 6, 7, 10, 11, 14, and T 71-100 to one of 2-5.
                        For I = 1 To 5
                            If mInGame(mWorking.Possession, I).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                                T = RandomRange(1, 100)
                                Already = False
                                If T <= (mInGame(mWorking.Possession, I).Rating_PrefPost + mInGame(mWorking.Possession, I).Rating_PrefDunk) Then
                                    Do Until Already = True
                                        ' A draw of 1-5 is mapped to one spot of the group, and
                                        ' the loop redraws until that spot is empty.
                                        S = RandomRange(1, 5)
                                        If S = 1 Then
                                            S = 8
                                        ElseIf S = 2 Then
                                            S = 9
                                        ElseIf S = 3 Then
                                            S = 12
                                        ElseIf S = 4 Then
                                            S = 13
                                        ElseIf S = 5 Then
                                            S = 15
                                        End If
                                        ' Both statements after Then belong to the single-line If,
                                        ' so Already turns True only when the spot was empty.
                                        ' Otherwise the loop draws again.
                                        If mWorking.OffenseLocation(S) = 0 Then mWorking.OffenseLocation(S) = I : Already = True
                                    Loop
                                ElseIf T <= (mInGame(mWorking.Possession, I).Rating_PrefPost + mInGame(mWorking.Possession, I).Rating_PrefDunk + mInGame(mWorking.Possession, I).Rating_PrefJumper + mInGame(mWorking.Possession, I).Rating_PrefDrive) Then
                                    Do Until Already = True
                                        ' The jumper group works like the post group: the 1-5 draw
                                        ' maps to 6, 7, 10, 11 or 14, and a taken spot is simply
                                        ' drawn again.
                                        S = RandomRange(1, 5)
                                        If S = 1 Then
                                            S = 6
                                        ElseIf S = 2 Then
                                            S = 7
                                        ElseIf S = 3 Then
                                            S = 10
                                        ElseIf S = 4 Then
                                            S = 11
                                        ElseIf S = 5 Then
                                            S = 14
                                        End If
                                        If mWorking.OffenseLocation(S) = 0 Then mWorking.OffenseLocation(S) = I : Already = True
                                    Loop
                                Else
                                    Do Until Already = True
                                        ' The perimeter draw runs from 2 to 5, skipping spot 1,
                                        ' which the first called player holds.
                                        S = RandomRange(2, 5)
                                        If mWorking.OffenseLocation(S) = 0 Then mWorking.OffenseLocation(S) = I : Already = True
                                    Loop
                                End If
                            End If
                        Next I
                        ' Everyone else uses the same thresholds, but with wider, overlapping
                        ' draws: 8-14, 2-9 or 2-5. None of these ranges include spot 1, so the
                        ' first called player is never displaced. At most four players draw into
                        ' 2-5, so the last loop always finds an empty spot.
                        For I = 1 To 5
                            ' The test excludes both called players by PlayerID, so a slot
                            ' matching either one is handled only by the two loops above.
                            If mInGame(mWorking.Possession, I).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, I).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                                T = RandomRange(1, 100)
                                Already = False
                                If T <= (mInGame(mWorking.Possession, I).Rating_PrefPost + mInGame(mWorking.Possession, I).Rating_PrefDunk) Then
                                    Do Until Already = True
                                        ' The 8-14 draw can land on 10, 11 or 14, which the second
                                        ' called player's jumper group also uses. Whoever reaches
                                        ' a spot first keeps it, and the other redraws.
                                        S = RandomRange(8, 14)
                                        If mWorking.OffenseLocation(S) = 0 Then mWorking.OffenseLocation(S) = I : Already = True
                                    Loop
                                ElseIf T <= (mInGame(mWorking.Possession, I).Rating_PrefPost + mInGame(mWorking.Possession, I).Rating_PrefDunk + mInGame(mWorking.Possession, I).Rating_PrefJumper + mInGame(mWorking.Possession, I).Rating_PrefDrive) Then
                                    Do Until Already = True
                                        ' Example: with Post 20, Dunk 10, Jumper 25 and Drive 15,
                                        ' a roll of T 45 falls in 31-70, so this player draws from
                                        ' 2-9 until an empty spot comes up.
                                        S = RandomRange(2, 9)
                                        If mWorking.OffenseLocation(S) = 0 Then mWorking.OffenseLocation(S) = I : Already = True
                                    Loop
                                Else
                                    Do Until Already = True
                                        S = RandomRange(2, 5)
                                        If mWorking.OffenseLocation(S) = 0 Then mWorking.OffenseLocation(S) = I : Already = True
                                    Loop
                                End If
                            End If
                        Next I
                    End If
                ' Early Offense places nothing at stage 2. The first called player goes to spot 6
                ' and the second to 10. The rest go to fixed spots by slot (1 to 3, 2 to 5, 3 to
                ' 7, 4 to 11, 5 to 13), which never equal 6 or 10.
                Case 12 '<--- Early Offense
                    If .PlayStage <> 2 Then
                        For I = 1 To 5
                            If mInGame(mWorking.Possession, I).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                                ' The sweep places every slot 1-5, so a PlayerWithBall of 1-5 is
                                ' always found by the ball scan. The BallPosition of 6 set next
                                ' therefore lasts only if the holder ends on spot 6.
                                mWorking.OffenseLocation(6) = I
                                ' The scan after the Select sets BallPosition again from the spot
                                ' holding PlayerWithBall whenever one matches.
                                mWorking.BallPosition = 6
                            End If
                            If mInGame(mWorking.Possession, I).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                                mWorking.OffenseLocation(10) = I
                            End If
                        Next I
                        For I = 1 To 5
                            If mInGame(mWorking.Possession, I).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, I).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                                ' A slot that matches neither called player goes to his slot's
                                ' home spot whoever else was called. Example: slot 4 goes to 11
                                ' even when slot 1 is the first called player.
                                If I = 1 Then
                                    mWorking.OffenseLocation(3) = 1
                                ElseIf I = 2 Then
                                    mWorking.OffenseLocation(5) = 2
                                ElseIf I = 3 Then
                                    mWorking.OffenseLocation(7) = 3
                                ElseIf I = 4 Then
                                    mWorking.OffenseLocation(11) = 4
                                ElseIf I = 5 Then
                                    mWorking.OffenseLocation(13) = 5
                                End If
                            End If
                        Next I
                    End If
                ' Star Passes places nothing at stage 2. The first called player goes to 1 and the
                ' second to 2 or 3 by draw. The rest go to 4, 5, 7, 14 or 13 by slot, none of
                ' which is 1, 2 or 3.
                Case 13 '<--- Star Passes
                    If .PlayStage <> 2 Then
                        For I = 1 To 5
                            If mInGame(mWorking.Possession, I).PlayerID = mTeam(mWorking.Possession).PlayerCalled(1) Then
                                ' If PlayerCalled(1) matches no one on court, spot 1 stays empty,
                                ' because the sweep draws only from 6-15.
                                mWorking.OffenseLocation(1) = I
                            End If
                            If mInGame(mWorking.Possession, I).PlayerID = mTeam(mWorking.Possession).PlayerCalled(2) Then
                                ' Whichever of 2 and 3 is not drawn stays empty, because the sweep
                                ' below only uses spots 6-15.
                                S = RandomRange(2, 3)
                                mWorking.OffenseLocation(S) = I
                            End If
                        Next I
                        For I = 1 To 5
                            ' A slot that matches neither called player goes to 4, 5, 7, 14 or 13
                            ' by his own number, so those spots do not depend on who was called.
                            If mInGame(mWorking.Possession, I).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(1) And mInGame(mWorking.Possession, I).PlayerID <> mTeam(mWorking.Possession).PlayerCalled(2) Then
                                If I = 1 Then
                                    mWorking.OffenseLocation(4) = 1
                                ElseIf I = 2 Then
                                    mWorking.OffenseLocation(5) = 2
                                ElseIf I = 3 Then
                                    mWorking.OffenseLocation(7) = 3
                                ElseIf I = 4 Then
                                    mWorking.OffenseLocation(14) = 4
                                ElseIf I = 5 Then
                                    mWorking.OffenseLocation(13) = 5
                                End If
                            End If
                        Next I
                    End If
                ' Custom plays ask the playbook entry for each slot's spot at the current stage.
                ' This is reached only when the checks at the top kept the play.
                Case Is > 13
                    For I = 1 To 5
                        ' GetLocation's result is used directly as the index. If it gives two
                        ' slots the same spot, the later slot overwrites the earlier, and the
                        ' earlier is placed by the sweep. A result of 0 writes to index 0, which
                        ' the scans over 1-16 never read, so that slot is also swept.
                        mWorking.OffenseLocation(PlayList(mTeam(mWorking.Possession).PlayIDs(mPossession.OffenseSet - 13)).GetLocation(I, mPossession.PlayStage)) = I
                    Next I
            End Select
        End With

        ' Sweep: any slot 1-5 not yet standing on a spot gets a random empty spot from 6-15. A
        ' slot ends up here from a version, stage or ball spot with no branch, from having no old
        ' spot, or from matching no PlayerCalled entry. The chained J = 16 ends the search once he
        ' is found. Both statements after Then are conditional.
        For I = 1 To 5
            ' Already is reset for each slot. The scan then sets it only if the slot stands on one
            ' of spots 1-16.
            Already = False
            For J = 1 To 16
                If mWorking.OffenseLocation(J) = I Then Already = True : J = 16
            Next J
            ' Example: a PlayVersion outside 1-4 places nobody in Cases 1-7. Slot 1 then draws
            ' from 6-15 with all ten spots empty, and each later slot redraws past the spots
            ' already taken.
            If Already = False Then
                Do Until Already = True
                    ' At most four other slots are on the court, so at least six of these ten
                    ' spots are empty and the redraw always ends.
                    S = RandomRange(6, 15)
                    If mWorking.OffenseLocation(S) = 0 Then mWorking.OffenseLocation(S) = I : Already = True
                Loop
            End If
        Next I

        ' BallPosition is rebuilt from the spot PlayerWithBall ended on. The loop does not stop
        ' early, so if the slot stood on two spots the higher one would win.
        For I = 1 To 16
            ' If PlayerWithBall were 0, every empty spot would match, and BallPosition would end
            ' on the highest empty spot.
            If mWorking.PlayerWithBall = mWorking.OffenseLocation(I) Then mWorking.BallPosition = I
        Next I

        With mPossession
            ' Man-to-man: each defender stands on the same spot as the offensive player his
            ' DefendedBy links him to. Empty spots get no defender.
            If .DefenseSet = 1 Then '<-- Man-to-Man
                For I = 1 To 16
                    ' After the sweep all five attackers are on the court, so exactly five spots
                    ' get a defender here. A DefendedBy of 0 leaves that spot at 0, and the
                    ' defender sweep then places any defender still missing.
                    If mWorking.OffenseLocation(I) > 0 Then
                        mWorking.DefenseLocation(I) = mInGame(mWorking.Possession, mWorking.OffenseLocation(I)).DefendedBy
                    End If
                Next I
                ' CheckForDoubleTeam runs only for man-to-man and only after every attacker's spot
                ' has its defender, so it sees the full layout. None of the zone branches call it.
                CheckForDoubleTeam()
            ' The zones take a fixed layout from the ball spot alone, with values being defender
            ' slots 1-5. Ball spots 1-5 each have their own layout, and 6 and up split into two
            ' layouts by parity.
            ElseIf .DefenseSet = 2 Then '<-- 2-3
                ' Example: ball on 8 is even and takes the layout with defender 1 on 14. Ball on 9
                ' is odd and takes the layout with defender 1 on 7.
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
                Else
                    mWorking.DefenseLocation(7) = 1
                    mWorking.DefenseLocation(14) = 2
                    mWorking.DefenseLocation(9) = 3
                    mWorking.DefenseLocation(15) = 4
                    mWorking.DefenseLocation(13) = 5
                End If
            ' The 2-1-2 zone lists ball spots 1-11 and 14 one by one.
            ElseIf .DefenseSet = 3 Then '<-- 2-1-2
                ' Unlike the other zones, ball spots 6 and up are not split by parity. Each listed
                ' spot has its own layout, and ball 8 gets the same layout the 2-3 zone uses for
                ' even spots.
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
                    ' Ball on 12, 13, 15 or 16 restores the defense that stood before the clearing
                    ' loop. DefenseLocation2 stays as the clearing loop left it.
                    For I = 1 To 16
                        ' Every one of spots 1-16 is overwritten, so this branch sets no zone
                        ' layout of its own. A defender missing from the old layout is placed by
                        ' the defender sweep below.
                        mWorking.DefenseLocation(I) = OrigDefense(I)
                    Next I
                End If
            ' Ball spots 1-5 are listed one by one, and 6 and up use the same parity split as the
            ' 2-3 zone.
            ElseIf .DefenseSet = 4 Then '<-- Diamond 1-3-1
                ' Ball on 4 gives the same layout here as in the 2-3 zone. The even-spot layout
                ' below is also the same as the 2-3 zone's even layout.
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
                Else
                    mWorking.DefenseLocation(14) = 1
                    mWorking.DefenseLocation(15) = 2
                    mWorking.DefenseLocation(7) = 3
                    mWorking.DefenseLocation(13) = 4
                    mWorking.DefenseLocation(9) = 5
                End If
            ' Ball spots 1-5 are listed one by one, and 6 and up use the same parity split as the
            ' 2-3 zone.
            ElseIf .DefenseSet = 5 Then '<-- Diamond 1-2-2
                ' Diamond 1-2-2 matches Diamond 1-3-1 for every ball spot except in where defender
                ' 1 stands. Example: ball on 1 puts him on 14 instead of 1, and an even ball spot
                ' puts him on 10 instead of 14. On balls 4 and 5 the two layouts are the same.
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
            End If
        End With

        ' Any defender found on no spot of DefenseLocation or DefenseLocation2 goes to the first
        ' empty spot of 10, 11, 12, 15, 6 and 7, in that order. If all six are taken, he is left
        ' without a spot for this setup. This picks up whoever the man or zone step left out.
        For I = 1 To 5
            ' Already is reset for each defender. The scan ends as soon as he is found in either
            ' DefenseLocation or DefenseLocation2.
            Already = False
            For J = 1 To 16
                If mWorking.DefenseLocation(J) = I Or mWorking.DefenseLocation2(J) = I Then Already = True : J = 16
            Next J
            If Already = False Then
                ' Example: a DefenseSet outside 1-5 places no defender, so defenders 1 to 5 take
                ' 10, 11, 12, 15 and 6 in turn and spot 7 stays empty. A spot already held by a
                ' zone defender is skipped, and the next free one in the list is used.
                If mWorking.DefenseLocation(10) = 0 Then
                    mWorking.DefenseLocation(10) = I
                ElseIf mWorking.DefenseLocation(11) = 0 Then
                    mWorking.DefenseLocation(11) = I
                ElseIf mWorking.DefenseLocation(12) = 0 Then
                    mWorking.DefenseLocation(12) = I
                ElseIf mWorking.DefenseLocation(15) = 0 Then
                    mWorking.DefenseLocation(15) = I
                ElseIf mWorking.DefenseLocation(6) = 0 Then
                    mWorking.DefenseLocation(6) = I
                ElseIf mWorking.DefenseLocation(7) = 0 Then
                    mWorking.DefenseLocation(7) = I
                End If
            End If
        Next I

        ' The colon keeps both statements under the single-line If. In fast-forward the move type
        ' is left unchanged and no animation starts. Otherwise sMoveType is set to "HC" before
        ' AnimateMovement runs.
        If FastForward = False Then sMoveType = "HC" : AnimateMovement()

    End Sub

End Class
