' Accumulates per-lineup statistics for both teams of a basketball game by crediting the stretch
' of play since the previous call to the five players now on the floor. It first totals each
' team's current figures, taking live in-game figures for players on court and stored figures for
' everyone else. Then, for most play types, it finds or appends the matching stored lineup for
' each team and adds time, score and stat differences measured against snapshots kept from the
' last call. At the end it overwrites those snapshots, so each call's deltas cover only the play
' since the call before.
Imports ElectricUI
Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Private Sub UpdateLineupStats()
        ' Because we need this functionality both live/streaming and
        ' in boxscore view, this section has to look at current stats
        ' by adding together the mStats and mInGameStats to compare.
        ' The team stat portion is tricky too.
        Dim i, x, y As Integer
        Dim TotalFound As Boolean
        Dim ChkArray() As String
        Dim ChkArray2() As String
        ' Per-lineup match flags for the home team, indexed 1 to 500 like the lineup slots: "?"
        ' means untested, "Y" means every current player is in that lineup so far, "N" means at
        ' least one is missing.
        ReDim ChkArray(500)     ' Home Team lineups are record 0 in array
        ReDim ChkArray2(500)    ' Away Team lineups are record 1 in array
        ' 501 means no empty slot was found among the 500; the add branches only run when this has
        ' been lowered to a real slot.
        Dim HomeNewLineup As Integer = 501
        Dim AwayNewLineup As Integer = 501
        Dim FOHome As Boolean
        Dim FOAway As Boolean
        Dim FOHomePos As Integer
        Dim FOAwayPos As Integer
        ' Team totals indexed (team, stat) with 1 ORebs, 2 Turnovers, 3 FGA, 4 FGM, 5 FTA, 6 FTM,
        ' 7 FGA3, 8 FGM3, 9 DRebs; column 0 is unused.
        Dim CurStats(1, 9) As Integer

        ' If the clock value has risen above the last recorded time, LastTime is raised to match,
        ' so the elapsed time added below is 0 rather than negative.
        If mWorking.LastTime < mWorking.HSeconds Then
            mWorking.LastTime = mWorking.HSeconds
        End If
        For i = 0 To 1
            For x = 1 To 15
                TotalFound = False
                For y = 1 To 5
                    ' A rostered player on court contributes his in-game figures instead of his
                    ' stored ones; if his ID appears in several on-court slots, each matching slot
                    ' is added.
                    If mPlayers(i, x).PlayerID = mInGame(i, y).PlayerID Then
                        TotalFound = True
                        CurStats(i, 1) += mInGameStats(i, y).ORebs
                        CurStats(i, 2) += mInGameStats(i, y).Turnovers
                        CurStats(i, 3) += mInGameStats(i, y).FGA
                        CurStats(i, 4) += mInGameStats(i, y).FGM
                        CurStats(i, 5) += mInGameStats(i, y).FTA
                        CurStats(i, 6) += mInGameStats(i, y).FTM
                        CurStats(i, 7) += mInGameStats(i, y).FGA3
                        CurStats(i, 8) += mInGameStats(i, y).FGM3
                        CurStats(i, 9) += mInGameStats(i, y).DRebs
                    End If
                Next
                ' Off-court players contribute their stored mStats figures, so every one of the 15
                ' roster slots is counted exactly once unless it matches more than one on-court
                ' slot.
                If TotalFound = False Then
                    CurStats(i, 1) += mStats(i, x).ORebs
                    CurStats(i, 2) += mStats(i, x).Turnovers
                    CurStats(i, 3) += mStats(i, x).FGA
                    CurStats(i, 4) += mStats(i, x).FGM
                    CurStats(i, 5) += mStats(i, x).FTA
                    CurStats(i, 6) += mStats(i, x).FTM
                    CurStats(i, 7) += mStats(i, x).FGA3
                    CurStats(i, 8) += mStats(i, x).FGM3
                    CurStats(i, 9) += mStats(i, x).DRebs
                End If
            Next
        Next
        ' Lineup crediting is skipped for play types 0, 7 and 100, but the snapshots at the end
        ' are still refreshed, so stats gained during those play types are never credited to any
        ' lineup.
        If GamePlayType <> 0 And GamePlayType <> 7 And GamePlayType <> 100 Then
            For x = 1 To 500
                ' Reset every slot to untested, since the match loops below only examine slots
                ' still marked "?" or "Y".
                ChkArray(x) = "?"
                ChkArray2(x) = "?"
            Next
            ' Begin by cycling through all the existing lineups, a lineup holding
            ' all my current players is marked Y, otherwise N. The first empty
            ' lineup slot is at position HomeNewLineup.
            ' Home team lineups first (team index 0)
            For x = 1 To 500
                ' A slot counts as empty when its first player ID is 0. Setting x to 500 ends the
                ' loop after this pass, so HomeNewLineup is the first empty slot. Example: slots 1
                ' to 3 used, slot 4 empty, gives 4.
                If mTeam(0).LineupCombo(1, x) = 0 Then
                    HomeNewLineup = x
                    x = 500
                End If
            Next
            ' Only slots before the first empty one are examined, so a stored lineup that sits
            ' after an empty slot is never matched.
            For i = 1 To HomeNewLineup - 1
                For x = 1 To 5
                    ' Once a slot is marked "N" it is skipped for the remaining on-court players.
                    ' It stays "Y" only if all five current player IDs appear in its five combo
                    ' columns.
                    If ChkArray(i) = "?" Or ChkArray(i) = "Y" Then
                        TotalFound = False
                        For y = 1 To 5
                            If mInGame(0, x).PlayerID = mTeam(0).LineupCombo(y, i) Then
                                TotalFound = True
                            End If
                        Next
                        If TotalFound = True Then
                            ChkArray(i) = "Y"
                        Else
                            ChkArray(i) = "N"
                        End If
                    End If
                Next
            Next
            FOHome = False
            FOHomePos = 0
            ' The scan does not stop at the first match, so if several slots hold the current five
            ' players, the last one receives the credit.
            For i = 1 To HomeNewLineup - 1
                If ChkArray(i) = "Y" Then
                    FOHome = True
                    FOHomePos = i
                End If
            Next
            ' When all 500 slots are full and no stored lineup matches, neither branch runs, yet
            ' the snapshots below still advance, so that interval's time and stats are not
            ' recorded anywhere.
            If FOHome = False And HomeNewLineup <= 500 Then
                ' We didn't find our current lineup add it at the HomeNewLineup position
                ' (Hopefully we have enough room to do so)
                For i = 1 To 5
                    ' The five on-court IDs are stored in on-court slot order. Because matching
                    ' checks membership rather than position, the same five players in a different
                    ' order still match this slot later.
                    mTeam(0).LineupCombo(i, HomeNewLineup) = mInGame(0, i).PlayerID
                Next
                ' Stat 1 is set to 1 rather than accumulated, marking the lineup as used.
                mTeam(0).LineupStat(1, HomeNewLineup) = 1
                ' Elapsed time is LastTime minus HSeconds. Example: LastTime 600 and HSeconds 570
                ' add 30 to this lineup's total.
                mTeam(0).LineupStat(2, HomeNewLineup) += mWorking.LastTime - mWorking.HSeconds
                ' Stat 3 is points scored by the lineup's own team and stat 4 is points allowed,
                ' each measured since the last scores recorded at the end of the previous
                ' crediting pass.
                mTeam(0).LineupStat(3, HomeNewLineup) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(0).LineupStat(4, HomeNewLineup) += mWorking.ScoreAway - mWorking.LastAway
                ' Stats 5 to 12 and 21 are the own team's differences since the last call.
                ' Example: CurStats(0, 3) of 42 with a LastTmFGA snapshot of 40 adds 2 field goal
                ' attempts.
                mTeam(0).LineupStat(5, HomeNewLineup) += CurStats(0, 1) - mTeam(0).LastTmOrb
                mTeam(0).LineupStat(6, HomeNewLineup) += CurStats(0, 2) - mTeam(0).LastTmTo
                mTeam(0).LineupStat(7, HomeNewLineup) += CurStats(0, 3) - mTeam(0).LastTmFGA
                mTeam(0).LineupStat(8, HomeNewLineup) += CurStats(0, 4) - mTeam(0).LastTmFGM
                mTeam(0).LineupStat(9, HomeNewLineup) += CurStats(0, 5) - mTeam(0).LastTmFTA
                mTeam(0).LineupStat(10, HomeNewLineup) += CurStats(0, 6) - mTeam(0).LastTmFTM
                mTeam(0).LineupStat(11, HomeNewLineup) += CurStats(0, 7) - mTeam(0).LastTm3PA
                mTeam(0).LineupStat(12, HomeNewLineup) += CurStats(0, 8) - mTeam(0).LastTm3PM
                mTeam(0).LineupStat(21, HomeNewLineup) += CurStats(0, 9) - mTeam(0).LastTmDrb
                ' Stats 13 to 20 and 22 hold the opponent's differences over the same interval,
                ' using the opponent team's snapshots.
                mTeam(0).LineupStat(13, HomeNewLineup) += CurStats(1, 1) - mTeam(1).LastTmOrb
                mTeam(0).LineupStat(14, HomeNewLineup) += CurStats(1, 2) - mTeam(1).LastTmTo
                mTeam(0).LineupStat(15, HomeNewLineup) += CurStats(1, 3) - mTeam(1).LastTmFGA
                mTeam(0).LineupStat(16, HomeNewLineup) += CurStats(1, 4) - mTeam(1).LastTmFGM
                mTeam(0).LineupStat(17, HomeNewLineup) += CurStats(1, 5) - mTeam(1).LastTmFTA
                mTeam(0).LineupStat(18, HomeNewLineup) += CurStats(1, 6) - mTeam(1).LastTmFTM
                mTeam(0).LineupStat(19, HomeNewLineup) += CurStats(1, 7) - mTeam(1).LastTm3PA
                mTeam(0).LineupStat(20, HomeNewLineup) += CurStats(1, 8) - mTeam(1).LastTm3PM
                mTeam(0).LineupStat(22, HomeNewLineup) += CurStats(1, 9) - mTeam(1).LastTmDrb
            ElseIf FOHome = True Then
                ' Found our current lineup at position FOHomePos
                mTeam(0).LineupStat(1, FOHomePos) = 1
                ' Same accumulation as the new-slot branch, applied to the matched slot without
                ' rewriting its player IDs.
                mTeam(0).LineupStat(2, FOHomePos) += mWorking.LastTime - mWorking.HSeconds
                mTeam(0).LineupStat(3, FOHomePos) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(0).LineupStat(4, FOHomePos) += mWorking.ScoreAway - mWorking.LastAway
                mTeam(0).LineupStat(5, FOHomePos) += CurStats(0, 1) - mTeam(0).LastTmOrb
                mTeam(0).LineupStat(6, FOHomePos) += CurStats(0, 2) - mTeam(0).LastTmTo
                mTeam(0).LineupStat(7, FOHomePos) += CurStats(0, 3) - mTeam(0).LastTmFGA
                mTeam(0).LineupStat(8, FOHomePos) += CurStats(0, 4) - mTeam(0).LastTmFGM
                mTeam(0).LineupStat(9, FOHomePos) += CurStats(0, 5) - mTeam(0).LastTmFTA
                mTeam(0).LineupStat(10, FOHomePos) += CurStats(0, 6) - mTeam(0).LastTmFTM
                mTeam(0).LineupStat(11, FOHomePos) += CurStats(0, 7) - mTeam(0).LastTm3PA
                mTeam(0).LineupStat(12, FOHomePos) += CurStats(0, 8) - mTeam(0).LastTm3PM
                mTeam(0).LineupStat(21, FOHomePos) += CurStats(0, 9) - mTeam(0).LastTmDrb
                mTeam(0).LineupStat(13, FOHomePos) += CurStats(1, 1) - mTeam(1).LastTmOrb
                mTeam(0).LineupStat(14, FOHomePos) += CurStats(1, 2) - mTeam(1).LastTmTo
                mTeam(0).LineupStat(15, FOHomePos) += CurStats(1, 3) - mTeam(1).LastTmFGA
                mTeam(0).LineupStat(16, FOHomePos) += CurStats(1, 4) - mTeam(1).LastTmFGM
                mTeam(0).LineupStat(17, FOHomePos) += CurStats(1, 5) - mTeam(1).LastTmFTA
                mTeam(0).LineupStat(18, FOHomePos) += CurStats(1, 6) - mTeam(1).LastTmFTM
                mTeam(0).LineupStat(19, FOHomePos) += CurStats(1, 7) - mTeam(1).LastTm3PA
                mTeam(0).LineupStat(20, FOHomePos) += CurStats(1, 8) - mTeam(1).LastTm3PM
                mTeam(0).LineupStat(22, FOHomePos) += CurStats(1, 9) - mTeam(1).LastTmDrb
            End If

            ' Now we do the same process for Away as for Home.
            For x = 1 To 500
                ' The away team repeats the home logic on mTeam(1) with its own flags in ChkArray2
                ' and its own empty-slot index.
                If mTeam(1).LineupCombo(1, x) = 0 Then
                    AwayNewLineup = x
                    x = 500
                End If
            Next
            For i = 1 To AwayNewLineup - 1
                For x = 1 To 5
                    If ChkArray2(i) = "?" Or ChkArray2(i) = "Y" Then
                        TotalFound = False
                        For y = 1 To 5
                            ' Compares away on-court players against the away team's stored
                            ' combos; a miss marks the slot "N".
                            If mInGame(1, x).PlayerID = mTeam(1).LineupCombo(y, i) Then
                                TotalFound = True
                            End If
                        Next
                        If TotalFound = True Then
                            ChkArray2(i) = "Y"
                        Else
                            ChkArray2(i) = "N"
                        End If
                    End If
                Next
            Next
            FOAway = False
            FOAwayPos = 0
            For i = 1 To AwayNewLineup - 1
                If ChkArray2(i) = "Y" Then
                    FOAway = True
                    FOAwayPos = i
                End If
            Next
            ' As for home, a full table with no matching lineup records nothing for this interval.
            If FOAway = False And AwayNewLineup <= 500 Then
                ' We didn't find our current lineup add it at the AwayNewLineup position
                ' (Hopefully we have enough room to do so)
                For i = 1 To 5
                    mTeam(1).LineupCombo(i, AwayNewLineup) = mInGame(1, i).PlayerID
                Next
                mTeam(1).LineupStat(1, AwayNewLineup) = 1
                mTeam(1).LineupStat(2, AwayNewLineup) += mWorking.LastTime - mWorking.HSeconds
                ' Own and opponent points are swapped relative to the home case, so for every
                ' lineup stat 3 is its own team's points and stat 4 the other team's.
                mTeam(1).LineupStat(3, AwayNewLineup) += mWorking.ScoreAway - mWorking.LastAway
                mTeam(1).LineupStat(4, AwayNewLineup) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(1).LineupStat(5, AwayNewLineup) += CurStats(1, 1) - mTeam(1).LastTmOrb
                mTeam(1).LineupStat(6, AwayNewLineup) += CurStats(1, 2) - mTeam(1).LastTmTo
                mTeam(1).LineupStat(7, AwayNewLineup) += CurStats(1, 3) - mTeam(1).LastTmFGA
                mTeam(1).LineupStat(8, AwayNewLineup) += CurStats(1, 4) - mTeam(1).LastTmFGM
                mTeam(1).LineupStat(9, AwayNewLineup) += CurStats(1, 5) - mTeam(1).LastTmFTA
                mTeam(1).LineupStat(10, AwayNewLineup) += CurStats(1, 6) - mTeam(1).LastTmFTM
                mTeam(1).LineupStat(11, AwayNewLineup) += CurStats(1, 7) - mTeam(1).LastTm3PA
                mTeam(1).LineupStat(12, AwayNewLineup) += CurStats(1, 8) - mTeam(1).LastTm3PM
                mTeam(1).LineupStat(21, AwayNewLineup) += CurStats(1, 9) - mTeam(1).LastTmDrb
                ' The opponent columns for away lineups draw on the home team's totals and
                ' snapshots.
                mTeam(1).LineupStat(13, AwayNewLineup) += CurStats(0, 1) - mTeam(0).LastTmOrb
                mTeam(1).LineupStat(14, AwayNewLineup) += CurStats(0, 2) - mTeam(0).LastTmTo
                mTeam(1).LineupStat(15, AwayNewLineup) += CurStats(0, 3) - mTeam(0).LastTmFGA
                mTeam(1).LineupStat(16, AwayNewLineup) += CurStats(0, 4) - mTeam(0).LastTmFGM
                mTeam(1).LineupStat(17, AwayNewLineup) += CurStats(0, 5) - mTeam(0).LastTmFTA
                mTeam(1).LineupStat(18, AwayNewLineup) += CurStats(0, 6) - mTeam(0).LastTmFTM
                mTeam(1).LineupStat(19, AwayNewLineup) += CurStats(0, 7) - mTeam(0).LastTm3PA
                mTeam(1).LineupStat(20, AwayNewLineup) += CurStats(0, 8) - mTeam(0).LastTm3PM
                mTeam(1).LineupStat(22, AwayNewLineup) += CurStats(0, 9) - mTeam(0).LastTmDrb
            ElseIf FOAway = True Then
                ' Found our current lineup at position FOAwayPos
                mTeam(1).LineupStat(1, FOAwayPos) = 1
                mTeam(1).LineupStat(2, FOAwayPos) += mWorking.LastTime - mWorking.HSeconds
                mTeam(1).LineupStat(3, FOAwayPos) += mWorking.ScoreAway - mWorking.LastAway
                mTeam(1).LineupStat(4, FOAwayPos) += mWorking.ScoreHome - mWorking.LastHome
                mTeam(1).LineupStat(5, FOAwayPos) += CurStats(1, 1) - mTeam(1).LastTmOrb
                mTeam(1).LineupStat(6, FOAwayPos) += CurStats(1, 2) - mTeam(1).LastTmTo
                mTeam(1).LineupStat(7, FOAwayPos) += CurStats(1, 3) - mTeam(1).LastTmFGA
                mTeam(1).LineupStat(8, FOAwayPos) += CurStats(1, 4) - mTeam(1).LastTmFGM
                mTeam(1).LineupStat(9, FOAwayPos) += CurStats(1, 5) - mTeam(1).LastTmFTA
                mTeam(1).LineupStat(10, FOAwayPos) += CurStats(1, 6) - mTeam(1).LastTmFTM
                mTeam(1).LineupStat(11, FOAwayPos) += CurStats(1, 7) - mTeam(1).LastTm3PA
                mTeam(1).LineupStat(12, FOAwayPos) += CurStats(1, 8) - mTeam(1).LastTm3PM
                mTeam(1).LineupStat(21, FOAwayPos) += CurStats(1, 9) - mTeam(1).LastTmDrb
                mTeam(1).LineupStat(13, FOAwayPos) += CurStats(0, 1) - mTeam(0).LastTmOrb
                mTeam(1).LineupStat(14, FOAwayPos) += CurStats(0, 2) - mTeam(0).LastTmTo
                mTeam(1).LineupStat(15, FOAwayPos) += CurStats(0, 3) - mTeam(0).LastTmFGA
                mTeam(1).LineupStat(16, FOAwayPos) += CurStats(0, 4) - mTeam(0).LastTmFGM
                mTeam(1).LineupStat(17, FOAwayPos) += CurStats(0, 5) - mTeam(0).LastTmFTA
                mTeam(1).LineupStat(18, FOAwayPos) += CurStats(0, 6) - mTeam(0).LastTmFTM
                mTeam(1).LineupStat(19, FOAwayPos) += CurStats(0, 7) - mTeam(0).LastTm3PA
                mTeam(1).LineupStat(20, FOAwayPos) += CurStats(0, 8) - mTeam(0).LastTm3PM
                mTeam(1).LineupStat(22, FOAwayPos) += CurStats(0, 9) - mTeam(0).LastTmDrb
            End If
            ' Scores and clock are saved only when crediting ran, so during skipped play types the
            ' next crediting pass absorbs the score change and elapsed time since the last pass.
            mWorking.LastHome = mWorking.ScoreHome
            mWorking.LastAway = mWorking.ScoreAway
            mWorking.LastTime = mWorking.HSeconds
        End If
        ' Make Last Current at end
        For i = 0 To 1
            ' Snapshots are always refreshed after the deltas above have been taken. Moving this
            ' ahead of the crediting would make every stat delta 0, and skipping it would count
            ' the same stats again on the next call.
            mTeam(i).LastTmOrb = CurStats(i, 1)
            mTeam(i).LastTmTo = CurStats(i, 2)
            mTeam(i).LastTmFGA = CurStats(i, 3)
            mTeam(i).LastTmFGM = CurStats(i, 4)
            mTeam(i).LastTmFTA = CurStats(i, 5)
            mTeam(i).LastTmFTM = CurStats(i, 6)
            mTeam(i).LastTm3PA = CurStats(i, 7)
            mTeam(i).LastTm3PM = CurStats(i, 8)
            mTeam(i).LastTmDrb = CurStats(i, 9)
        Next
    End Sub

End Class
