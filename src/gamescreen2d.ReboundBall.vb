' Works out who gets a rebound. Each of the five players on both teams gets an integer weight from
' their court slot and their rebounding rating, and those weights are then shifted and scaled by
' the coaches' crash settings. One weighted draw over both teams' totals picks the team, a second
' draw within that team picks the player, and the ball moves to that player's slot. A small random
' chance turns the board into a dead-ball team rebound instead. Clock, stats, popups, shot clock
' and mPossession's flags are then set for the next action. Option Strict Off lets the Double
' results of Int() and of the 0.2 multiply be stored straight into Integer variables.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports ElectricUI
Imports System.Data.SQLite

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Reads mWorking.Possession (0 or 1) and mWorking.Defenders to decide which team's ratings
    ''' feed which array, and reads mWorking.BallPosition as the slot the ball came off. On return,
    ''' PlayerWithBall and BallPosition name the rebounder and their slot, or a team-rebound
    ''' restart. The location arrays are indexed by court slot 1 to 16 and hold a player index 1 to
    ''' 5, with 0 meaning the slot is empty.
    ''' </summary>
    Private Sub ReboundBall()
        Dim x As Integer
        Dim i As Integer
        Dim j As Integer
        Dim TotalOBReb As Integer
        Dim TotalDBReb As Integer
        Dim TotalReb As Integer
        ' Weights are kept per team, not per side of the ball. OReb always holds team 0 and DReb
        ' team 1, so when team 1 has possession its offensive weights go into DReb. Index 0 is
        ' never used.
        Dim OReb(5) As Integer
        Dim DReb(5) As Integer
        Dim mTotalOReb As Integer
        Dim mTotalDReb As Integer
        Dim RebResult As String
        Dim RebResult2 As String
        Dim TimeOff As Integer
        Dim OffOrDef As String
        Dim TmpRebResult As String
        Dim bDeadball As Boolean
        Dim StrCrashRes As String

        mTotalOReb = 0
        mTotalDReb = 0

        For i = 1 To 5
            OReb(i) = 0
            DReb(i) = 0
        Next i

        TotalDBReb = 0
        TotalOBReb = 0
        mWorking.BasketScored = False
        RebResult = ""
        RebResult2 = ""

        StrCrashRes = ""
        TmpRebResult = ""
        '========== DB/OB AND VOICE ASSIGNMENTS ===========

        bDeadball = False
        mWorking.PotentialAssistBy = 0

        ' Players rated 40 or more at rebounding slide deeper before any weights are computed.
        ' Defenders use Rating_DReb and DefenseLocation; attackers use Rating_OReb and
        ' OffenseLocation.
        For i = 1 To 5
            '              - Crash Boards, check coach decision on OB vs trans defense.

            If mInGame(mWorking.Defenders, i).Rating_DReb >= 40 Then
                ' Slot moves are 1 to 14, 2 to 6, 3 to 7, 4 to 8, 5 to 9, 6 to 10, 7 to 11, 8 to
                ' 12, 9 to 13, and both 10 and 11 to 15, each only into an empty slot. Because j
                ' keeps rising after a move, the same player can be found again and move several
                ' steps in one pass.
                For j = 1 To 11
                    If mWorking.DefenseLocation(j) = i Then
                        ' Trace: defender 3 at slot 2, with slots 6, 10 and 15 empty, moves to 6
                        ' at j = 2, to 10 at j = 6 and to 15 at j = 10. Slot 14 lies outside the 1
                        ' to 11 scan, so a move from slot 1 stops there.
                        If j = 1 And mWorking.DefenseLocation(14) = 0 Then
                            mWorking.DefenseLocation(1) = 0
                            mWorking.DefenseLocation(14) = i
                        ElseIf j = 2 And mWorking.DefenseLocation(6) = 0 Then
                            mWorking.DefenseLocation(2) = 0
                            mWorking.DefenseLocation(6) = i
                        ElseIf j = 3 And mWorking.DefenseLocation(7) = 0 Then
                            mWorking.DefenseLocation(3) = 0
                            mWorking.DefenseLocation(7) = i
                        ElseIf j = 4 And mWorking.DefenseLocation(8) = 0 Then
                            mWorking.DefenseLocation(4) = 0
                            mWorking.DefenseLocation(8) = i
                        ElseIf j = 5 And mWorking.DefenseLocation(9) = 0 Then
                            mWorking.DefenseLocation(5) = 0
                            mWorking.DefenseLocation(9) = i
                        ElseIf j = 6 And mWorking.DefenseLocation(10) = 0 Then
                            mWorking.DefenseLocation(6) = 0
                            mWorking.DefenseLocation(10) = i
                        ElseIf j = 7 And mWorking.DefenseLocation(11) = 0 Then
                            mWorking.DefenseLocation(7) = 0
                            mWorking.DefenseLocation(11) = i
                        ElseIf j = 8 And mWorking.DefenseLocation(12) = 0 Then
                            mWorking.DefenseLocation(8) = 0
                            mWorking.DefenseLocation(12) = i
                        ElseIf j = 9 And mWorking.DefenseLocation(13) = 0 Then
                            mWorking.DefenseLocation(9) = 0
                            mWorking.DefenseLocation(13) = i
                        ElseIf j = 10 And mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(10) = 0
                            mWorking.DefenseLocation(15) = i
                        ElseIf j = 11 And mWorking.DefenseLocation(15) = 0 Then
                            mWorking.DefenseLocation(11) = 0
                            mWorking.DefenseLocation(15) = i
                        End If
                    End If
                Next j
            End If

            '              - Crash Boards, check coach decision on DB vs trans defense.
            If mInGame(mWorking.Possession, i).Rating_OReb >= 40 Then
                ' Same slot chain as the defensive pass above, applied to attackers with
                ' Rating_OReb of 40 or more.
                For j = 1 To 11
                    If mWorking.OffenseLocation(j) = i Then
                        If j = 1 And mWorking.OffenseLocation(14) = 0 Then
                            mWorking.OffenseLocation(1) = 0
                            mWorking.OffenseLocation(14) = i
                        ElseIf j = 2 And mWorking.OffenseLocation(6) = 0 Then
                            mWorking.OffenseLocation(2) = 0
                            mWorking.OffenseLocation(6) = i
                        ElseIf j = 3 And mWorking.OffenseLocation(7) = 0 Then
                            mWorking.OffenseLocation(3) = 0
                            mWorking.OffenseLocation(7) = i
                        ElseIf j = 4 And mWorking.OffenseLocation(8) = 0 Then
                            mWorking.OffenseLocation(4) = 0
                            mWorking.OffenseLocation(8) = i
                        ElseIf j = 5 And mWorking.OffenseLocation(9) = 0 Then
                            mWorking.OffenseLocation(5) = 0
                            mWorking.OffenseLocation(9) = i
                        ElseIf j = 6 And mWorking.OffenseLocation(10) = 0 Then
                            mWorking.OffenseLocation(6) = 0
                            mWorking.OffenseLocation(10) = i
                        ElseIf j = 7 And mWorking.OffenseLocation(11) = 0 Then
                            mWorking.OffenseLocation(7) = 0
                            mWorking.OffenseLocation(11) = i
                        ElseIf j = 8 And mWorking.OffenseLocation(12) = 0 Then
                            mWorking.OffenseLocation(8) = 0
                            mWorking.OffenseLocation(12) = i
                        ElseIf j = 9 And mWorking.OffenseLocation(13) = 0 Then
                            mWorking.OffenseLocation(9) = 0
                            mWorking.OffenseLocation(13) = i
                        ElseIf j = 10 And mWorking.OffenseLocation(15) = 0 Then
                            mWorking.OffenseLocation(10) = 0
                            mWorking.OffenseLocation(15) = i
                        ElseIf j = 11 And mWorking.OffenseLocation(15) = 0 Then
                            mWorking.OffenseLocation(11) = 0
                            mWorking.OffenseLocation(15) = i
                        End If
                    End If
                Next j
            End If
        Next i

        ' Weights depend on the band of the ball's slot: 12 or more but not 14, then 10, 11 or 14,
        ' then 6 to 9, then 5 or below. Each band scores attackers and defenders by their own
        ' slot, and the Possession = 1 half repeats the same bands with the arrays swapped. A
        ' player found in no slot keeps weight 0.
        For i = 1 To 5
            If mWorking.Possession = 0 Then
                If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                    ' Setting j to 16 makes Next j step past the upper bound, so only the first
                    ' slot that holds player i is scored.
                    For j = 1 To 16
                        If mWorking.OffenseLocation(j) = i Then
                            If j = 16 And mWorking.BallPosition = 16 Then
                                ' Full rating only when both the attacker and the ball are in slot
                                ' 16. Slots 12, 13, 15 and 16 otherwise give Int(rating / 1.5), so
                                ' a rating of 70 becomes 46.
                                OReb(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb * 1) 'We'll see how this works out...
                            ElseIf j = 12 Or j = 13 Or j >= 15 Then
                                OReb(i) = Int((mInGame(mWorking.Possession, i).Rating_OReb / 1.5))                            'We'll see how this works out...
                            Else
                                OReb(i) = 0
                            End If

                            ' Players 1 and 2 keep three quarters of their weight, floored: 46
                            ' becomes Int(34.5) = 34.
                            If i <= 2 Then
                                OReb(i) = Int(OReb(i) * 0.75)
                            End If

                            j = 16
                        End If
                    Next j

                    For j = 1 To 16
                        ' A defender counts if found in either DefenseLocation or
                        ' DefenseLocation2. Defenders from slot 10 up get their full Rating_DReb;
                        ' shallower defenders get nothing.
                        If mWorking.DefenseLocation(j) = i Or (mWorking.DefenseLocation2(j) = i) Then
                            If j >= 10 Then
                                DReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else
                                DReb(i) = 0
                            End If
                            If i <= 2 Then
                                DReb(i) = Int(DReb(i) * 0.75)
                            End If

                            j = 16
                        End If
                    Next j
                ElseIf mWorking.BallPosition >= 10 Then 'block
                    ' With the ball at 10, 11 or 14, attackers in 12, 13, 15 or 16 get half their
                    ' rating and defenders from slot 6 up get the full rating. Players 1 and 2 get
                    ' no reduction in this band.
                    For j = 1 To 16
                        If mWorking.OffenseLocation(j) = i Then
                            If j >= 12 And j <> 14 Then
                                OReb(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)
                            Else
                                OReb(i) = 0
                            End If
                            j = 16
                        End If
                    Next j

                    For j = 1 To 16
                        If mWorking.DefenseLocation(j) = i Or (mWorking.DefenseLocation2(j) = i) Then
                            If j >= 6 Then
                                DReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else
                                DReb(i) = 0
                            End If
                            j = 16
                        End If
                    Next j
                ElseIf mWorking.BallPosition > 5 Then 'layup
                    ' With the ball at slots 6 to 9, any attacker past slot 5 gets half rating and
                    ' any defender past slot 5 gets full rating.
                    For j = 1 To 16
                        If mWorking.OffenseLocation(j) = i Then
                            If j > 5 Then
                                OReb(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)
                            Else
                                OReb(i) = 0
                            End If
                            j = 16
                        End If
                    Next j

                    For j = 1 To 16
                        If mWorking.DefenseLocation(j) = i Or (mWorking.DefenseLocation2(j) = i) Then
                            If j > 5 Then
                                DReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else
                                DReb(i) = 0
                            End If
                            j = 16
                        End If
                    Next j
                Else
                    ' Ball at slot 5 or below: attackers at 12 or 13 get rating / 1.2 (70 gives
                    ' 58), those at 6 to 11 or 14 get half, and those at 1 to 5, 15 or 16 get
                    ' nothing.
                    For j = 1 To 16
                        If mWorking.OffenseLocation(j) = i Then
                            If (j > 5 And j < 12) Or j = 14 Then
                                OReb(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)
                            ElseIf j = 12 Or j = 13 Then
                                OReb(i) = Int((mInGame(mWorking.Possession, i).Rating_OReb / 1.2))                            'We'll see how this works out...
                            Else
                                OReb(i) = 0
                            End If
                            j = 16
                        End If
                    Next j

                    For j = 1 To 16
                        If mWorking.DefenseLocation(j) = i Or (mWorking.DefenseLocation2(j) = i) Then
                            ' Defenders at 6 to 11 or 14 get full rating, those at 1 to 5 get
                            ' rating / 1.25, and those at 12, 13, 15 or 16 get rating / 1.1. A
                            ' rating of 60 gives 60, 48 and 54.
                            If (j > 5 And j <> 12) And (j <> 13 And j <> 15 And j <> 16) Then
                                DReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            ElseIf j <= 5 Then
                                DReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb / 1.25)
                            Else
                                DReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb / 1.1)
                            End If
                            j = 16
                        End If
                    Next j
                End If
            ElseIf mWorking.Possession = 1 Then
                ' Team 1 has the ball here, so its attackers' Rating_OReb fills DReb and team 0's
                ' defenders' Rating_DReb fills OReb. The bands and factors match the Possession =
                ' 0 half.
                If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                    For j = 1 To 16
                        If mWorking.OffenseLocation(j) = i Then
                            If j = 16 And mWorking.BallPosition = 16 Then
                                DReb(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb * 1) 'let's see how it works out
                            ElseIf j = 12 Or j = 13 Or j >= 15 Then
                                DReb(i) = Int((mInGame(mWorking.Possession, i).Rating_OReb / 1.5))                            'We'll see how this works out...
                            Else
                                DReb(i) = 0
                            End If
                            If i <= 2 Then
                                DReb(i) = Int(DReb(i) * 0.75)
                            End If
                            j = 16
                        End If
                    Next j

                    ' Team 0 defends here, so any of its defenders from slot 10 up adds full
                    ' Rating_DReb to OReb. Players 1 and 2 are again cut to three quarters.
                    For j = 1 To 16
                        If mWorking.DefenseLocation(j) = i Or (mWorking.DefenseLocation2(j) = i) Then
                            If j >= 10 Then
                                OReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else
                                OReb(i) = 0
                            End If

                            If i <= 2 Then
                                OReb(i) = Int(OReb(i) * 0.75)
                            End If

                            j = 16
                        End If
                    Next j
                ElseIf mWorking.BallPosition >= 10 Then 'block
                    For j = 1 To 16
                        If mWorking.OffenseLocation(j) = i Then
                            If j >= 12 And j <> 14 Then
                                DReb(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)
                            Else
                                DReb(i) = 0
                            End If
                            j = 16
                        End If
                    Next j

                    For j = 1 To 16
                        If mWorking.DefenseLocation(j) = i Or (mWorking.DefenseLocation2(j) = i) Then
                            If j >= 6 Then
                                OReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else
                                OReb(i) = 0
                            End If
                            j = 16
                        End If
                    Next j
                ElseIf mWorking.BallPosition > 5 Then 'layup
                    For j = 1 To 16
                        If mWorking.OffenseLocation(j) = i Then
                            If j > 5 Then
                                DReb(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)
                            Else
                                DReb(i) = 0
                            End If
                            j = 16
                        End If
                    Next j

                    For j = 1 To 16
                        If mWorking.DefenseLocation(j) = i Or (mWorking.DefenseLocation2(j) = i) Then
                            If j > 5 Then
                                OReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            Else
                                OReb(i) = 0
                            End If
                            j = 16
                        End If
                    Next j
                Else
                    For j = 1 To 16
                        If mWorking.OffenseLocation(j) = i Then
                            If (j > 5 And j < 12) Or j = 14 Then
                                DReb(i) = Int(mInGame(mWorking.Possession, i).Rating_OReb / 2)
                            ElseIf j = 12 Or j = 13 Then
                                DReb(i) = Int((mInGame(mWorking.Possession, i).Rating_OReb / 1.2))                        'we'll see how it works out
                            Else
                                DReb(i) = 0
                            End If
                            j = 16
                        End If
                    Next j

                    For j = 1 To 16
                        If mWorking.DefenseLocation(j) = i Or (mWorking.DefenseLocation2(j) = i) Then
                            If (j > 5 And j <> 12) And (j <> 13 And j <> 15 And j <> 16) Then
                                OReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb)
                            ElseIf j <= 5 Then
                                OReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb / 1.25)
                            Else
                                OReb(i) = Int(mInGame(mWorking.Defenders, i).Rating_DReb / 1.1)
                            End If
                            j = 16
                        End If
                    Next j
                End If
            End If
        Next i

        Dim mTransfer As Integer

        ' Shifts a fifth of players 1 and 2's combined weight onto players 4 and 5. With OReb(1) =
        ' 34 and OReb(2) = 20, 54 * 0.2 = 10.8 is stored as 11, so player 1 loses 6, player 2
        ' loses 4, player 4 gains 4 and player 5 gains 6. The amounts taken and given are equal,
        ' so the team total is unchanged.
        mTransfer = Int(OReb(1) + OReb(2)) * 0.2 'Transference of rebounder's probability of OReb.
        OReb(1) = OReb(1) - Int(mTransfer * 0.6)
        OReb(2) = OReb(2) - Int(mTransfer * 0.4)
        OReb(3) = OReb(3)
        OReb(4) = OReb(4) + Int(mTransfer * 0.4)
        OReb(5) = OReb(5) + Int(mTransfer * 0.6)

        ' Same shift for team 1's weights.
        mTransfer = Int(DReb(1) + DReb(2)) * 0.2 'Transference of rebounder's probability of DReb.
        DReb(1) = DReb(1) - Int(mTransfer * 0.6)
        DReb(2) = DReb(2) - Int(mTransfer * 0.4)
        DReb(3) = DReb(3)
        DReb(4) = DReb(4) + Int(mTransfer * 0.4)
        DReb(5) = DReb(5) + Int(mTransfer * 0.6)

        ' When team 0 has the ball, whichever is larger of team 1's CrashDefReb and team 0's
        ' CrashOffReb lifts its own side's weights by 5 percent per point of difference, floored
        ' per player. A difference of 3 turns a weight of 40 into 40 + Int(6) = 46. Equal settings
        ' change nothing.
        If mWorking.Possession = 0 Then 'Coach probabilities of OReb
            If mCoach(1).CrashDefReb > mCoach(0).CrashOffReb Then
                For i = 1 To 5
                    DReb(i) = DReb(i) + Int((mCoach(1).CrashDefReb - mCoach(0).CrashOffReb) * 5 / 100 * DReb(i))
                Next i
            ElseIf mCoach(0).CrashOffReb > mCoach(1).CrashDefReb Then
                For i = 1 To 5
                    OReb(i) = OReb(i) + Int((mCoach(0).CrashOffReb - mCoach(1).CrashDefReb) * 5 / 100 * OReb(i))
                Next i
            End If
        Else 'Coach probabilities of OReb
            ' Any Possession other than 0 lands here. It compares team 0's CrashDefReb against
            ' team 1's CrashOffReb, still boosting OReb for team 0 and DReb for team 1.
            If mCoach(0).CrashDefReb > mCoach(1).CrashOffReb Then
                For i = 1 To 5
                    OReb(i) = OReb(i) + Int((mCoach(0).CrashDefReb - mCoach(1).CrashOffReb) * 5 / 100 * OReb(i))
                Next i
            ElseIf mCoach(1).CrashOffReb > mCoach(0).CrashDefReb Then
                For i = 1 To 5
                    DReb(i) = DReb(i) + Int((mCoach(1).CrashOffReb - mCoach(0).CrashDefReb) * 5 / 100 * DReb(i))
                Next i
            End If
        End If

        ' Team totals after all adjustments. They set both the range of the team draw and the
        ' range of the player draw below.
        For i = 1 To 5
            TotalOBReb = TotalOBReb + OReb(i)
            TotalDBReb = TotalDBReb + DReb(i)
        Next i

        'MIGHT NOT USE THIS
        mTotalOReb = TotalOBReb
        mTotalDReb = TotalDBReb
        '/MIGHT NOT USE THIS

        'Changed so that Home team is HOME DB/AWAY OB always
        TotalReb = TotalDBReb + TotalOBReb
        ' With x drawn from 1 to TotalReb, values up to TotalOBReb go to team 0 and the rest to
        ' team 1. Totals of 120 and 180 give Home 120 of the 300 values.
        x = RandomRange(1, TotalReb)
        Dim DefOrOff As String
        ' DefOrOff is Offensive when the winning team is the one in mWorking.Possession. The
        ' ElseIf test is the exact complement of this one, so one of the two branches always runs.
        If x <= TotalOBReb Then
            RebResult = "Home"
            If mWorking.Possession = 0 Then
                DefOrOff = "Offensive"
            Else
                DefOrOff = "Defensive"
            End If
        ElseIf x > TotalOBReb Then
            RebResult = "Away"
            If mWorking.Possession = 1 Then
                DefOrOff = "Offensive"
            Else
                DefOrOff = "Defensive"
            End If
        End If

        Dim pWinner As Integer
        If RebResult = "Home" Then
            ' Walks team 0's cumulative weights. With weights 28, 16, 30, 24 and 46, a draw of 40
            ' is past 28 but within 44, giving player 2, and any draw over 98 falls to player 5.
            pWinner = RandomRange(1, TotalOBReb)
            If pWinner <= OReb(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf pWinner > OReb(1) And pWinner <= OReb(1) + OReb(2) Then
                mWorking.PlayerWithBall = 2
            ElseIf pWinner > OReb(1) + OReb(2) And pWinner <= OReb(1) + OReb(2) + OReb(3) Then
                mWorking.PlayerWithBall = 3
            ElseIf pWinner > OReb(1) + OReb(2) + OReb(3) And pWinner <= OReb(1) + OReb(2) + OReb(3) + OReb(4) Then
                mWorking.PlayerWithBall = 4
            Else
                mWorking.PlayerWithBall = 5
            End If
        ElseIf RebResult = "Away" Then
            ' Same cumulative walk over team 1's weights.
            pWinner = RandomRange(1, TotalDBReb)
            If pWinner <= DReb(1) Then
                mWorking.PlayerWithBall = 1
            ElseIf pWinner > DReb(1) And pWinner <= DReb(1) + DReb(2) Then
                mWorking.PlayerWithBall = 2
            ElseIf pWinner > DReb(1) + DReb(2) And pWinner <= DReb(1) + DReb(2) + DReb(3) Then
                mWorking.PlayerWithBall = 3
            ElseIf pWinner > DReb(1) + DReb(2) + DReb(3) And pWinner <= DReb(1) + DReb(2) + DReb(3) + DReb(4) Then
                mWorking.PlayerWithBall = 4
            Else
                mWorking.PlayerWithBall = 5
            End If
        End If

        Dim PlayerDecision As Integer
        ' Moves the ball to the rebounder's slot. There is no early exit, so if the player appears
        ' in more than one slot the highest index wins. If they appear in none, BallPosition keeps
        ' the slot the ball came off.
        For i = 1 To 16
            If DefOrOff = "Offensive" Then
                If mWorking.OffenseLocation(i) = mWorking.PlayerWithBall Then mWorking.BallPosition = i
            Else
                If mWorking.DefenseLocation(i) = mWorking.PlayerWithBall Or (mWorking.DefenseLocation2(i) = mWorking.PlayerWithBall) Then mWorking.BallPosition = i
            End If
        Next i

        bDeadball = False

        ' A defensive board from slot 12, 13, 15 or 16 becomes a dead-ball team rebound on a draw
        ' of 15 or less out of 100; any other defensive board does so on 2 or less. The tag set
        ' here drives both the play-by-play text and the restart below.
        If DefOrOff = "Defensive" And mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
            If RandomRange(1, 100) <= 15 Then
                bDeadball = True
                TmpRebResult = "TeamReb1"
            End If
        ElseIf DefOrOff = "Defensive" Then
            If RandomRange(1, 100) <= 2 Then
                bDeadball = True
                TmpRebResult = "TeamReb2"
            End If
        Else
            ' Offensive boards go dead only from the same deep slots, also at 15 percent; from any
            ' other slot they stay live.
            If DefOrOff = "Offensive" And mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                If RandomRange(1, 100) <= 15 Then
                    bDeadball = True
                    TmpRebResult = "TeamReb3"
                End If
            End If
        End If

        ' Clock time comes off before the live or dead branch, so every rebound uses up time, team
        ' rebounds included.
        TimeOff = Me.GetTimeOffClock(2, 3)

        TakeTimeOff(TimeOff)

        If bDeadball = False Then

            ' Individual rebounds are credited only when no foul is flagged on the play, or when
            ' the foul flag is set and PlayResult is FT Miss. Team rebounds never reach this step.
            If (mWorking.FoulOnPlay = False) Or (mPossession.PlayResult = "FT Miss" And mWorking.FoulOnPlay = True) Then
                If RebResult = "Home" And DefOrOff = "Defensive" Then
                    mInGameStats(0, mWorking.PlayerWithBall).DRebs = mInGameStats(0, mWorking.PlayerWithBall).DRebs + 1
                ElseIf RebResult = "Home" And DefOrOff = "Offensive" Then
                    mInGameStats(0, mWorking.PlayerWithBall).ORebs = mInGameStats(0, mWorking.PlayerWithBall).ORebs + 1
                ElseIf RebResult = "Away" And DefOrOff = "Defensive" Then
                    mInGameStats(1, mWorking.PlayerWithBall).DRebs = mInGameStats(1, mWorking.PlayerWithBall).DRebs + 1
                ElseIf RebResult = "Away" And DefOrOff = "Offensive" Then
                    mInGameStats(1, mWorking.PlayerWithBall).ORebs = mInGameStats(1, mWorking.PlayerWithBall).ORebs + 1
                End If
            End If

            If RebResult = "Home" Then
                ' Milestone checks test total rebounds for equality, so each popup shows on the
                ' rebound that reaches exactly 10, 15, 20 or 25.
                If (mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 10) Then
                    ' At 10 rebounds the popup also needs 10 points and 10 assists; otherwise
                    ' nothing shows for that count.
                    If mInGameStats(0, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(0, mWorking.PlayerWithBall).Assists >= 10 And mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs >= 10 Then SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                ElseIf (mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 15) Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "15rebounds")
                ElseIf (mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 20) Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "20rebounds")
                ElseIf (mInGameStats(0, mWorking.PlayerWithBall).DRebs + mInGameStats(0, mWorking.PlayerWithBall).ORebs = 25) Then
                    SpecialPopup(0, mInGame(0, mWorking.PlayerWithBall).PlayerID, "25rebounds")
                End If
            Else
                If (mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 10) Then
                    If mInGameStats(1, mWorking.PlayerWithBall).Points >= 10 And mInGameStats(1, mWorking.PlayerWithBall).Assists >= 10 And mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs >= 10 Then SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "tripledouble")
                ElseIf (mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 15) Then
                    SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "15rebounds")
                ElseIf (mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 20) Then
                    SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "20rebounds")
                ElseIf (mInGameStats(1, mWorking.PlayerWithBall).DRebs + mInGameStats(1, mWorking.PlayerWithBall).ORebs = 25) Then
                    SpecialPopup(1, mInGame(1, mWorking.PlayerWithBall).PlayerID, "25rebounds")
                End If
            End If

            'RESET SHOT CLOCK
            If sShotResult = "Block" Or sShotResult = "Block2" Then
                ' After a block (Block or Block2), only a defensive board resets the shot clock;
                ' an offensive board leaves it as it is.
                If DefOrOff = "Defensive" Then
                    ResetShotClock(True)
                End If
            Else
                ' Without a block, a defensive board resets with True and an offensive board with
                ' False.
                If DefOrOff = "Defensive" Then
                    ResetShotClock(True)
                Else
                    ResetShotClock(False)
                End If
            End If

            ' Cleared for every live rebound. bPutback is set again below only when an offensive
            ' board leads straight to a shot.
            mWorking.FoulOnPlay = False
            bPutback = False

            If DefOrOff = "Defensive" Then
                ' NewPossession runs before the Touches increment, so Touches is indexed by the
                ' Possession value it leaves behind.
                NewPossession()
                mPossession.PlayFlag = "ContinuePossession"

                DisplayPBP("DefRebound")
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1
                ' Only an exact Block result hides the DReb popup; Block2 still shows it.
                If sShotResult <> "Block" Then
                    ShowPopup("DReb")
                End If
                If FastForward = False Then
                    sMoveType = "DefReb"
                    AnimateMovement()

                End If
            Else

                ' With DefenseSet = 1, each defender is placed, through DefendedBy, on the slot of
                ' the attacker they guard. DefenseLocation2 is then zeroed, so only
                ' DefenseLocation places defenders from here on.
                If mPossession.DefenseSet = 1 Then
                    For x = 1 To 16
                        If mWorking.OffenseLocation(x) > 0 Then
                            mWorking.DefenseLocation(x) = mInGame(mWorking.Possession, mWorking.OffenseLocation(x)).DefendedBy
                        End If
                    Next x

                    For x = 1 To 16
                        mWorking.DefenseLocation2(x) = 0
                    Next x

                    If mWorking.BallPosition >= 10 Then   'POSSIBLY CRASH BOARDS FROM THE BLOCK IF D IN
                        ' From the block, players at slots 9 down to 2 may crash to slot x + 4 (6
                        ' to 13). Going downward means a player who has moved up is never visited
                        ' again in the same pass.
                        For x = 9 To 2 Step -1
                            If mWorking.OffenseLocation(x) > 0 Then
                                If mWorking.OffenseLocation(x + 4) = 0 Then
                                    ' Each move needs its own draw from 1 to 10 at or below the
                                    ' coach's CrashOffReb. A setting of 6 succeeds on 6 of the 10
                                    ' values, and a setting of 0 never moves anyone.
                                    If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then
                                        mWorking.OffenseLocation(x + 4) = mWorking.OffenseLocation(x)
                                        mWorking.OffenseLocation(x) = 0
                                    End If
                                Else
                                    ' When x + 4 is already filled, the crash goes to 15 if it is
                                    ' empty, or else to 14 if it is empty, each move again needing
                                    ' a successful draw. If both are filled, the player stays.
                                    If mWorking.OffenseLocation(15) = 0 Then
                                        If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then
                                            mWorking.OffenseLocation(15) = mWorking.OffenseLocation(x)
                                            mWorking.OffenseLocation(x) = 0
                                        End If
                                    ElseIf mWorking.OffenseLocation(14) = 0 Then
                                        If RandomRange(1, 10) <= mCoach(mWorking.Possession).CrashOffReb Then
                                            mWorking.OffenseLocation(14) = mWorking.OffenseLocation(x)
                                            mWorking.OffenseLocation(x) = 0
                                        End If
                                    End If
                                End If
                            End If
                            ' Defenders at the same slot get the same chain and chances, using the
                            ' defending coach's CrashDefReb.
                            If mWorking.DefenseLocation(x) > 0 Then
                                If mWorking.DefenseLocation(x + 4) = 0 Then
                                    If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then
                                        mWorking.DefenseLocation(x + 4) = mWorking.DefenseLocation(x)
                                        mWorking.DefenseLocation(x) = 0
                                    End If
                                Else
                                    If mWorking.DefenseLocation(15) = 0 Then
                                        If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then
                                            mWorking.DefenseLocation(15) = mWorking.DefenseLocation(x)
                                            mWorking.DefenseLocation(x) = 0
                                        End If
                                    ElseIf mWorking.DefenseLocation(14) = 0 Then
                                        If RandomRange(1, 10) <= mCoach(mWorking.Defenders).CrashDefReb Then
                                            mWorking.DefenseLocation(14) = mWorking.DefenseLocation(x)
                                            mWorking.DefenseLocation(x) = 0
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If

                ' From slot 12, 13, 15 or 16, a draw of 10 or more out of 100 (91 of the values)
                ' turns the board straight into a putback shot; otherwise the possession continues
                ' normally.
                If mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition >= 15 Then
                    If RandomRange(1, 100) >= 10 Then
                        mPossession.PlayerDecision = "Shot"
                        mPossession.PlayFlag = "CarryOutAction"
                        bPutback = True
                    Else
                        mPossession.PlayFlag = "ContinuePossession"
                    End If
                Else
                    mPossession.PlayFlag = "ContinuePossession"
                End If

                mPossession.SecondChance = True
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Touches + 1

                DisplayPBP("OffRebound")
                If sShotResult <> "Block" Then
                    ShowPopup("OReb")
                End If

                ' Animation runs only when not fast-forwarding. An offensive board uses move type
                ' HC, where a defensive board uses DefReb.
                If FastForward = False Then
                    sMoveType = "HC"
                    AnimateMovement()
                End If
            End If
        Else   'TEAM REBOUND
            ' TeamReb3 is the offensive dead ball: the same team restarts from slot 1, with no
            ' shot-clock reset and no NewPossession call.
            If TmpRebResult = "TeamReb3" Then
                mWorking.FoulOnPlay = False
                mWorking.IsDeadball = True
                mWorking.BallPosition = 1

                DisplayPBP(TmpRebResult)
                mWorking.IsInbounds = False
                CheckForSubs()
                mPossession.PlayFlag = "ContinuePossession"
                If FastForward = False Then
                    sMoveType = "ShotOB"
                    AnimateMovement()
                End If
            Else
                ' TeamReb1 and TeamReb2 reset the shot clock with True and call NewPossession
                ' before placing the ball at slot 0 for the restart.
                Call ResetShotClock(True)
                mWorking.FoulOnPlay = False
                mWorking.IsDeadball = True
                NewPossession()
                mWorking.BallPosition = 0

                DisplayPBP(TmpRebResult)
                mWorking.IsInbounds = False
                CheckForSubs()
                mPossession.PlayFlag = "ContinuePossession"

                If FastForward = False Then
                    sMoveType = "ShotOB"
                    AnimateMovement()
                End If

            End If
        End If

    End Sub
End Class
