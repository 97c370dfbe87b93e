' Keeps running totals for each five-player combination both teams put on the floor, comparing the
' players currently on court with lineup combinations stored per team. UpdateLineupStats first
' sums each team's current totals of nine counting stats from on-court and bench figures. Unless
' the game play type is 0, 7 or 100, it then finds or creates the stored combination matching each
' side's five on-court players and adds the time, points and stat changes since the previous call.
' Those changes are measured against baselines in shared state: LastTime, LastHome and LastAway on
' mWorking and the LastTm fields on each mTeam entry. The LastTm baselines always move to the
' current totals at the end, so the next call starts counting from there; team 0 is scored with
' the home score and team 1 with the away score.
Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

#Region "GameScreen Global Variables"

#End Region
#Region "Form Control"
    ''' <summary>
    ''' Works in three phases: total the stats per team, credit the changes since the last call to
    ''' each side's matching lineup slot, then move the baselines forward. With no time, score or
    ''' stat change since the last call, a matched slot gains zero in every counter, though its flag
    ''' in row 1 is still set to 1.
    ''' </summary>
    Private Sub UpdateLineupStats()
        ' purpose: update starting lineups (used for game rotations and statistics
        '          tied to lineups

        Dim intT As Integer
        Dim intP As Integer
        Dim intK As Integer
        Dim blnFound As Boolean

        ' Per-slot match state for the stored combinations: "?" means not yet checked, "Y" means
        ' every on-court player checked so far appears in that slot, and "N" means at least one is
        ' missing. Index 0 is never used.
        Dim strLineupTeamOne(500) As String
        Dim strLineupTeamTwo(500) As String

        ' Index of the first empty slot in each team's LineupCombo. A value of 501 means all 500
        ' slots are taken.
        Dim intFreeSpot As Integer
        Dim intFreeSpotTwo As Integer
        Dim blnPlayerFound As Boolean
        ' Shared by both teams' searches, and reset to 0 before each one.
        Dim intLineupFound As Integer

        '2014-01-27 updated to include three point statistics by lineup
        '2015-12-29 updated to include defensive rebounds

        Dim intLineups(1, 9) As Integer

        ' HSeconds counts down between calls, so LastTime - HSeconds is the elapsed time. If the
        ' clock reads higher than the saved time, for example saved 10 and now 720, the saved
        ' value is raised so that this interval adds 0 rather than -710. With saved 300 and now
        ' 240, it adds 60.
        If mWorking.LastTime < mWorking.HSeconds Then
            mWorking.LastTime = mWorking.HSeconds
        End If

        ' Builds current team totals in intLineups(team, 1..9): offensive rebounds, turnovers,
        ' FGA, FGM, FTA, FTM, three-point attempts, three-point makes and defensive rebounds.
        ' Column 0 is unused.
        For intT = 0 To 1

            For intP = 1 To 15

                blnPlayerFound = False

                For intK = 1 To 5

                    ' A roster player found in one of the five court slots takes the figures from
                    ' mInGameStats for that court slot rather than from mStats. Court slots whose
                    ' player ID matches none of roster slots 1 to 15 add nothing.
                    If mPlayers(intT, intP).PlayerID = mInGame(intT, intK).PlayerID Then
                        blnPlayerFound = True

                        intLineups(intT, 1) = intLineups(intT, 1) + mInGameStats(intT, intK).ORebs
                        intLineups(intT, 2) = intLineups(intT, 2) + mInGameStats(intT, intK).Turnovers
                        intLineups(intT, 3) = intLineups(intT, 3) + mInGameStats(intT, intK).FGA
                        intLineups(intT, 4) = intLineups(intT, 4) + mInGameStats(intT, intK).FGM
                        intLineups(intT, 5) = intLineups(intT, 5) + mInGameStats(intT, intK).FTA
                        intLineups(intT, 6) = intLineups(intT, 6) + mInGameStats(intT, intK).FTM
                        intLineups(intT, 7) = intLineups(intT, 7) + mInGameStats(intT, intK).FGA3
                        intLineups(intT, 8) = intLineups(intT, 8) + mInGameStats(intT, intK).FGM3
                        intLineups(intT, 9) = intLineups(intT, 9) + mInGameStats(intT, intK).DRebs
                    End If
                Next intK

                ' Players not on the floor add their mStats figures, so the sum covers all 15
                ' roster slots.
                If blnPlayerFound = False Then
                    intLineups(intT, 1) = intLineups(intT, 1) + mStats(intT, intP).ORebs
                    intLineups(intT, 2) = intLineups(intT, 2) + mStats(intT, intP).Turnovers
                    intLineups(intT, 3) = intLineups(intT, 3) + mStats(intT, intP).FGA
                    intLineups(intT, 4) = intLineups(intT, 4) + mStats(intT, intP).FGM
                    intLineups(intT, 5) = intLineups(intT, 5) + mStats(intT, intP).FTA
                    intLineups(intT, 6) = intLineups(intT, 6) + mStats(intT, intP).FTM
                    intLineups(intT, 7) = intLineups(intT, 7) + mStats(intT, intP).FGA3
                    intLineups(intT, 8) = intLineups(intT, 8) + mStats(intT, intP).FGM3
                    intLineups(intT, 9) = intLineups(intT, 9) + mStats(intT, intP).DRebs

                End If
            Next intP

        Next intT

        ' For these three play types, no lineup slot is touched. The LastTm stat baselines are
        ' still reset below, so stat changes during such calls are dropped. LastHome, LastAway and
        ' LastTime keep their old values, so their changes carry into the next tracked call.
        If ModGlobals.GamePlayType = 0 Or _
        ModGlobals.GamePlayType = 7 Or _
        ModGlobals.GamePlayType = 100 Then

        Else

            ' Every slot starts as unchecked before the elimination pass below.
            For intT = 1 To 500
                strLineupTeamOne(intT) = "?"
                strLineupTeamTwo(intT) = "?"
            Next intT

            'find a free spot for a new lineup combination
            intFreeSpot = 501
            ' A first player ID of 0 marks an empty slot. Setting intT to 500 ends the loop at the
            ' next Next. For example, if slots 1 to 3 are filled and slot 4 holds 0, then
            ' intFreeSpot is 4 and only slots 1 to 3 are searched.
            For intT = 1 To 500
                If mTeam(0).LineupCombo(1, intT) = 0 Then
                    intFreeSpot = intT
                    intT = 500
                End If
            Next intT

            For intT = 1 To intFreeSpot - 1

                ' Elimination pass: each on-court player is looked up in the slot's five stored
                ' IDs, and once a slot is marked "N" it is not checked again. On court
                ' 11,12,13,14,15 against stored 11,12,13,14,20 stays "Y" through the fourth player
                ' and turns "N" at the fifth.
                For intK = 1 To 5
                    If strLineupTeamOne(intT) = "?" Or strLineupTeamOne(intT) = "Y" Then
                        blnFound = False
                        'look for a player being i the lineup
                        For intP = 1 To 5
                            ' The position within the stored combination does not matter; any of
                            ' its five IDs can match.
                            If mInGame(0, intK).PlayerID = mTeam(0).LineupCombo(intP, intT) Then
                                blnFound = True
                            End If
                        Next intP

                        If blnFound Then
                            strLineupTeamOne(intT) = "Y"
                        Else
                            strLineupTeamOne(intT) = "N"
                        End If
                    End If

                Next intK

            Next intT

            ' look for a perfect match
            blnFound = False
            intLineupFound = 0
            ' If more than one slot ends as "Y", the loop keeps the highest index.
            For intT = 1 To intFreeSpot - 1
                If strLineupTeamOne(intT) = "Y" Then
                    blnFound = True
                    intLineupFound = intT
                End If
            Next intT

            ' if the lineup isn't found, set up a new one
            If blnFound = False And intFreeSpot <= 500 Then
                ' set up a new lineup and populate with the 5 active players
                For intT = 1 To 5
                    ' A slot is created only while one is free. If all 500 are used and nothing
                    ' matches, neither branch runs and this interval's time, points and stats go
                    ' to no lineup for team 0, because the baselines still advance below. The five
                    ' on-court IDs are stored in court-slot order.
                    mTeam(0).LineupCombo(intT, intFreeSpot) = mInGame(0, intT).PlayerID
                Next intT

                ' update stat counters for the 5 players on the floor
                mTeam(0).LineupStat(1, intFreeSpot) = 1
                ' Row 1 is set to 1 rather than added to, so it works as a used flag. Row 2 adds
                ' elapsed time, for example 300 - 240 adds 60.
                mTeam(0).LineupStat(2, intFreeSpot) = mTeam(0).LineupStat(2, intFreeSpot) + mWorking.LastTime - mWorking.HSeconds
                ' For team 0, its own points (row 3) come from the home score, and the opponent's
                ' points (row 4) from the away score.
                mTeam(0).LineupStat(3, intFreeSpot) = mTeam(0).LineupStat(3, intFreeSpot) + (mWorking.ScoreHome - mWorking.LastHome)
                mTeam(0).LineupStat(4, intFreeSpot) = mTeam(0).LineupStat(4, intFreeSpot) + (mWorking.ScoreAway - mWorking.LastAway)
                ' Rows 5 to 12 and 21 take team 0's own stat changes as current total minus
                ' baseline. For example, an offensive rebound total of 7 against a LastTmOrb of 5
                ' adds 2.
                mTeam(0).LineupStat(5, intFreeSpot) = mTeam(0).LineupStat(5, intFreeSpot) + (intLineups(0, 1) - mTeam(0).LastTmOrb)
                mTeam(0).LineupStat(6, intFreeSpot) = mTeam(0).LineupStat(6, intFreeSpot) + (intLineups(0, 2) - mTeam(0).LastTmTo)
                mTeam(0).LineupStat(7, intFreeSpot) = mTeam(0).LineupStat(7, intFreeSpot) + (intLineups(0, 3) - mTeam(0).LastTmFGA)
                mTeam(0).LineupStat(8, intFreeSpot) = mTeam(0).LineupStat(8, intFreeSpot) + (intLineups(0, 4) - mTeam(0).LastTmFGM)
                mTeam(0).LineupStat(9, intFreeSpot) = mTeam(0).LineupStat(9, intFreeSpot) + (intLineups(0, 5) - mTeam(0).LastTmFTA)
                mTeam(0).LineupStat(10, intFreeSpot) = mTeam(0).LineupStat(10, intFreeSpot) + (intLineups(0, 6) - mTeam(0).LastTmFTM)
                mTeam(0).LineupStat(11, intFreeSpot) = mTeam(0).LineupStat(11, intFreeSpot) + (intLineups(0, 7) - mTeam(0).LastTm3PA)
                mTeam(0).LineupStat(12, intFreeSpot) = mTeam(0).LineupStat(12, intFreeSpot) + (intLineups(0, 8) - mTeam(0).LastTm3PM)
                mTeam(0).LineupStat(21, intFreeSpot) = mTeam(0).LineupStat(21, intFreeSpot) + (intLineups(0, 9) - mTeam(0).LastTmDrb)

                ' Rows 13 to 20 and 22 take the opponent's changes using team 1's baselines. Those
                ' baselines must still hold the previous call's values here, which is why all
                ' baselines are reset only after both teams are credited.
                mTeam(0).LineupStat(13, intFreeSpot) = mTeam(0).LineupStat(13, intFreeSpot) + (intLineups(1, 1) - mTeam(1).LastTmOrb)
                mTeam(0).LineupStat(14, intFreeSpot) = mTeam(0).LineupStat(14, intFreeSpot) + (intLineups(1, 2) - mTeam(1).LastTmTo)
                mTeam(0).LineupStat(15, intFreeSpot) = mTeam(0).LineupStat(15, intFreeSpot) + (intLineups(1, 3) - mTeam(1).LastTmFGA)
                mTeam(0).LineupStat(16, intFreeSpot) = mTeam(0).LineupStat(16, intFreeSpot) + (intLineups(1, 4) - mTeam(1).LastTmFGM)
                mTeam(0).LineupStat(17, intFreeSpot) = mTeam(0).LineupStat(17, intFreeSpot) + (intLineups(1, 5) - mTeam(1).LastTmFTA)
                mTeam(0).LineupStat(18, intFreeSpot) = mTeam(0).LineupStat(18, intFreeSpot) + (intLineups(1, 6) - mTeam(1).LastTmFTM)
                mTeam(0).LineupStat(19, intFreeSpot) = mTeam(0).LineupStat(19, intFreeSpot) + (intLineups(1, 7) - mTeam(1).LastTm3PA)
                mTeam(0).LineupStat(20, intFreeSpot) = mTeam(0).LineupStat(20, intFreeSpot) + (intLineups(1, 8) - mTeam(1).LastTm3PM)
                mTeam(0).LineupStat(22, intFreeSpot) = mTeam(0).LineupStat(22, intFreeSpot) + (intLineups(1, 9) - mTeam(1).LastTmDrb)

            ElseIf blnFound = True Then
                ' Same row layout as the new-slot branch, applied to the matched slot.
                mTeam(0).LineupStat(1, intLineupFound) = 1
                mTeam(0).LineupStat(2, intLineupFound) = mTeam(0).LineupStat(2, intLineupFound) + mWorking.LastTime - mWorking.HSeconds
                mTeam(0).LineupStat(3, intLineupFound) = mTeam(0).LineupStat(3, intLineupFound) + (mWorking.ScoreHome - mWorking.LastHome)
                mTeam(0).LineupStat(4, intLineupFound) = mTeam(0).LineupStat(4, intLineupFound) + (mWorking.ScoreAway - mWorking.LastAway)
                mTeam(0).LineupStat(5, intLineupFound) = mTeam(0).LineupStat(5, intLineupFound) + (intLineups(0, 1) - mTeam(0).LastTmOrb)
                mTeam(0).LineupStat(6, intLineupFound) = mTeam(0).LineupStat(6, intLineupFound) + (intLineups(0, 2) - mTeam(0).LastTmTo)
                mTeam(0).LineupStat(7, intLineupFound) = mTeam(0).LineupStat(7, intLineupFound) + (intLineups(0, 3) - mTeam(0).LastTmFGA)
                mTeam(0).LineupStat(8, intLineupFound) = mTeam(0).LineupStat(8, intLineupFound) + (intLineups(0, 4) - mTeam(0).LastTmFGM)
                mTeam(0).LineupStat(9, intLineupFound) = mTeam(0).LineupStat(9, intLineupFound) + (intLineups(0, 5) - mTeam(0).LastTmFTA)
                mTeam(0).LineupStat(10, intLineupFound) = mTeam(0).LineupStat(10, intLineupFound) + (intLineups(0, 6) - mTeam(0).LastTmFTM)
                mTeam(0).LineupStat(11, intLineupFound) = mTeam(0).LineupStat(11, intLineupFound) + (intLineups(0, 7) - mTeam(0).LastTm3PA)
                mTeam(0).LineupStat(12, intLineupFound) = mTeam(0).LineupStat(12, intLineupFound) + (intLineups(0, 8) - mTeam(0).LastTm3PM)
                mTeam(0).LineupStat(21, intLineupFound) = mTeam(0).LineupStat(21, intLineupFound) + (intLineups(0, 9) - mTeam(0).LastTmDrb)

                mTeam(0).LineupStat(13, intLineupFound) = mTeam(0).LineupStat(13, intLineupFound) + (intLineups(1, 1) - mTeam(1).LastTmOrb)
                mTeam(0).LineupStat(14, intLineupFound) = mTeam(0).LineupStat(14, intLineupFound) + (intLineups(1, 2) - mTeam(1).LastTmTo)
                mTeam(0).LineupStat(15, intLineupFound) = mTeam(0).LineupStat(15, intLineupFound) + (intLineups(1, 3) - mTeam(1).LastTmFGA)
                mTeam(0).LineupStat(16, intLineupFound) = mTeam(0).LineupStat(16, intLineupFound) + (intLineups(1, 4) - mTeam(1).LastTmFGM)
                mTeam(0).LineupStat(17, intLineupFound) = mTeam(0).LineupStat(17, intLineupFound) + (intLineups(1, 5) - mTeam(1).LastTmFTA)
                mTeam(0).LineupStat(18, intLineupFound) = mTeam(0).LineupStat(18, intLineupFound) + (intLineups(1, 6) - mTeam(1).LastTmFTM)
                mTeam(0).LineupStat(19, intLineupFound) = mTeam(0).LineupStat(19, intLineupFound) + (intLineups(1, 7) - mTeam(1).LastTm3PA)
                mTeam(0).LineupStat(20, intLineupFound) = mTeam(0).LineupStat(20, intLineupFound) + (intLineups(1, 8) - mTeam(1).LastTm3PM)
                mTeam(0).LineupStat(22, intLineupFound) = mTeam(0).LineupStat(22, intLineupFound) + (intLineups(1, 9) - mTeam(1).LastTmDrb)


            End If

            'find a free spot for a new lineup combination
            intFreeSpotTwo = 501
            ' Team 1 repeats the same search with its own LineupCombo and status array, so both
            ' teams' slot numbers are independent.
            For intT = 1 To 500
                If mTeam(1).LineupCombo(1, intT) = 0 Then
                    intFreeSpotTwo = intT
                    intT = 500
                End If
            Next intT

            ' The same elimination pass as for team 0, using team 1's on-court players.
            For intT = 1 To intFreeSpotTwo - 1

                For intK = 1 To 5
                    If strLineupTeamTwo(intT) = "?" Or strLineupTeamTwo(intT) = "Y" Then
                        blnFound = False
                        'look for a player being i the lineup
                        For intP = 1 To 5
                            If mInGame(1, intK).PlayerID = mTeam(1).LineupCombo(intP, intT) Then
                                blnFound = True
                            End If
                        Next intP

                        If blnFound Then
                            strLineupTeamTwo(intT) = "Y"
                        Else
                            strLineupTeamTwo(intT) = "N"
                        End If
                    End If

                Next intK

            Next intT

            ' look for a perfect match
            blnFound = False
            ' intLineupFound is cleared so team 0's match cannot carry into team 1's result.
            intLineupFound = 0
            For intT = 1 To intFreeSpotTwo - 1
                If strLineupTeamTwo(intT) = "Y" Then
                    blnFound = True
                    intLineupFound = intT
                End If
            Next intT

            ' if the lineup isn't found, set up a new one
            If blnFound = False And intFreeSpotTwo <= 500 Then
                ' set up a new lineup and populate with the 5 active players
                For intT = 1 To 5
                    ' The same capacity rule applies: with 500 used slots and no match, team 1's
                    ' interval is not credited anywhere.
                    mTeam(1).LineupCombo(intT, intFreeSpotTwo) = mInGame(1, intT).PlayerID
                Next intT

                ' update stat counters for the 5 players on the floor
                mTeam(1).LineupStat(1, intFreeSpotTwo) = 1
                mTeam(1).LineupStat(2, intFreeSpotTwo) = mTeam(1).LineupStat(2, intFreeSpotTwo) + mWorking.LastTime - mWorking.HSeconds
                ' For team 1, the sides are swapped: the away score is its own points (row 3) and
                ' the home score is the opponent's points (row 4).
                mTeam(1).LineupStat(3, intFreeSpotTwo) = mTeam(1).LineupStat(3, intFreeSpotTwo) + (mWorking.ScoreAway - mWorking.LastAway)
                mTeam(1).LineupStat(4, intFreeSpotTwo) = mTeam(1).LineupStat(4, intFreeSpotTwo) + (mWorking.ScoreHome - mWorking.LastHome)
                mTeam(1).LineupStat(5, intFreeSpotTwo) = mTeam(1).LineupStat(5, intFreeSpotTwo) + (intLineups(1, 1) - mTeam(1).LastTmOrb)
                mTeam(1).LineupStat(6, intFreeSpotTwo) = mTeam(1).LineupStat(6, intFreeSpotTwo) + (intLineups(1, 2) - mTeam(1).LastTmTo)
                mTeam(1).LineupStat(7, intFreeSpotTwo) = mTeam(1).LineupStat(7, intFreeSpotTwo) + (intLineups(1, 3) - mTeam(1).LastTmFGA)
                mTeam(1).LineupStat(8, intFreeSpotTwo) = mTeam(1).LineupStat(8, intFreeSpotTwo) + (intLineups(1, 4) - mTeam(1).LastTmFGM)
                mTeam(1).LineupStat(9, intFreeSpotTwo) = mTeam(1).LineupStat(9, intFreeSpotTwo) + (intLineups(1, 5) - mTeam(1).LastTmFTA)
                mTeam(1).LineupStat(10, intFreeSpotTwo) = mTeam(1).LineupStat(10, intFreeSpotTwo) + (intLineups(1, 6) - mTeam(1).LastTmFTM)
                mTeam(1).LineupStat(11, intFreeSpotTwo) = mTeam(1).LineupStat(11, intFreeSpotTwo) + (intLineups(1, 7) - mTeam(1).LastTm3PA)
                mTeam(1).LineupStat(12, intFreeSpotTwo) = mTeam(1).LineupStat(12, intFreeSpotTwo) + (intLineups(1, 8) - mTeam(1).LastTm3PM)
                mTeam(1).LineupStat(21, intFreeSpotTwo) = mTeam(1).LineupStat(21, intFreeSpotTwo) + (intLineups(1, 9) - mTeam(1).LastTmDrb)

                ' Opponent rows 13 to 20 and 22 for team 1 use team 0's totals and baselines.
                ' Those baselines are still unchanged at this point, because team 0's update above
                ' only read them.
                mTeam(1).LineupStat(13, intFreeSpotTwo) = mTeam(1).LineupStat(13, intFreeSpotTwo) + (intLineups(0, 1) - mTeam(0).LastTmOrb)
                mTeam(1).LineupStat(14, intFreeSpotTwo) = mTeam(1).LineupStat(14, intFreeSpotTwo) + (intLineups(0, 2) - mTeam(0).LastTmTo)
                mTeam(1).LineupStat(15, intFreeSpotTwo) = mTeam(1).LineupStat(15, intFreeSpotTwo) + (intLineups(0, 3) - mTeam(0).LastTmFGA)
                mTeam(1).LineupStat(16, intFreeSpotTwo) = mTeam(1).LineupStat(16, intFreeSpotTwo) + (intLineups(0, 4) - mTeam(0).LastTmFGM)
                mTeam(1).LineupStat(17, intFreeSpotTwo) = mTeam(1).LineupStat(17, intFreeSpotTwo) + (intLineups(0, 5) - mTeam(0).LastTmFTA)
                mTeam(1).LineupStat(18, intFreeSpotTwo) = mTeam(1).LineupStat(18, intFreeSpotTwo) + (intLineups(0, 6) - mTeam(0).LastTmFTM)
                mTeam(1).LineupStat(19, intFreeSpotTwo) = mTeam(1).LineupStat(19, intFreeSpotTwo) + (intLineups(0, 7) - mTeam(0).LastTm3PA)
                mTeam(1).LineupStat(20, intFreeSpotTwo) = mTeam(1).LineupStat(20, intFreeSpotTwo) + (intLineups(0, 8) - mTeam(0).LastTm3PM)
                mTeam(1).LineupStat(22, intFreeSpotTwo) = mTeam(1).LineupStat(22, intFreeSpotTwo) + (intLineups(0, 9) - mTeam(0).LastTmDrb)

            ElseIf blnFound = True Then
                ' Matched-slot update for team 1, with the same swapped score and opponent sources
                ' as the new-slot branch.
                mTeam(1).LineupStat(1, intLineupFound) = 1
                mTeam(1).LineupStat(2, intLineupFound) = mTeam(1).LineupStat(2, intLineupFound) + mWorking.LastTime - mWorking.HSeconds
                mTeam(1).LineupStat(3, intLineupFound) = mTeam(1).LineupStat(3, intLineupFound) + (mWorking.ScoreAway - mWorking.LastAway)
                mTeam(1).LineupStat(4, intLineupFound) = mTeam(1).LineupStat(4, intLineupFound) + (mWorking.ScoreHome - mWorking.LastHome)
                mTeam(1).LineupStat(5, intLineupFound) = mTeam(1).LineupStat(5, intLineupFound) + (intLineups(1, 1) - mTeam(1).LastTmOrb)
                mTeam(1).LineupStat(6, intLineupFound) = mTeam(1).LineupStat(6, intLineupFound) + (intLineups(1, 2) - mTeam(1).LastTmTo)
                mTeam(1).LineupStat(7, intLineupFound) = mTeam(1).LineupStat(7, intLineupFound) + (intLineups(1, 3) - mTeam(1).LastTmFGA)
                mTeam(1).LineupStat(8, intLineupFound) = mTeam(1).LineupStat(8, intLineupFound) + (intLineups(1, 4) - mTeam(1).LastTmFGM)
                mTeam(1).LineupStat(9, intLineupFound) = mTeam(1).LineupStat(9, intLineupFound) + (intLineups(1, 5) - mTeam(1).LastTmFTA)
                mTeam(1).LineupStat(10, intLineupFound) = mTeam(1).LineupStat(10, intLineupFound) + (intLineups(1, 6) - mTeam(1).LastTmFTM)
                mTeam(1).LineupStat(11, intLineupFound) = mTeam(1).LineupStat(11, intLineupFound) + (intLineups(1, 7) - mTeam(1).LastTm3PA)
                mTeam(1).LineupStat(12, intLineupFound) = mTeam(1).LineupStat(12, intLineupFound) + (intLineups(1, 8) - mTeam(1).LastTm3PM)
                mTeam(1).LineupStat(21, intLineupFound) = mTeam(1).LineupStat(21, intLineupFound) + (intLineups(1, 9) - mTeam(1).LastTmDrb)

                mTeam(1).LineupStat(13, intLineupFound) = mTeam(1).LineupStat(13, intLineupFound) + (intLineups(0, 1) - mTeam(0).LastTmOrb)
                mTeam(1).LineupStat(14, intLineupFound) = mTeam(1).LineupStat(14, intLineupFound) + (intLineups(0, 2) - mTeam(0).LastTmTo)
                mTeam(1).LineupStat(15, intLineupFound) = mTeam(1).LineupStat(15, intLineupFound) + (intLineups(0, 3) - mTeam(0).LastTmFGA)
                mTeam(1).LineupStat(16, intLineupFound) = mTeam(1).LineupStat(16, intLineupFound) + (intLineups(0, 4) - mTeam(0).LastTmFGM)
                mTeam(1).LineupStat(17, intLineupFound) = mTeam(1).LineupStat(17, intLineupFound) + (intLineups(0, 5) - mTeam(0).LastTmFTA)
                mTeam(1).LineupStat(18, intLineupFound) = mTeam(1).LineupStat(18, intLineupFound) + (intLineups(0, 6) - mTeam(0).LastTmFTM)
                mTeam(1).LineupStat(19, intLineupFound) = mTeam(1).LineupStat(19, intLineupFound) + (intLineups(0, 7) - mTeam(0).LastTm3PA)
                mTeam(1).LineupStat(20, intLineupFound) = mTeam(1).LineupStat(20, intLineupFound) + (intLineups(0, 8) - mTeam(0).LastTm3PM)
                mTeam(1).LineupStat(22, intLineupFound) = mTeam(1).LineupStat(22, intLineupFound) + (intLineups(0, 9) - mTeam(0).LastTmDrb)

            End If

            ' Score and time baselines move only when lineups were tracked. Moving them here makes
            ' the next call credit only points and time from now on.
            mWorking.LastHome = mWorking.ScoreHome
            mWorking.LastAway = mWorking.ScoreAway
            mWorking.LastTime = mWorking.HSeconds
        End If

        ' reset last team statistics
        For intT = 0 To 1
            ' Runs for every play type and for both teams after all slot updates. The current
            ' totals become the baseline the next call subtracts, so each stat change is counted
            ' once.
            mTeam(intT).LastTmOrb = intLineups(intT, 1)
            mTeam(intT).LastTmTo = intLineups(intT, 2)
            mTeam(intT).LastTmFGA = intLineups(intT, 3)
            mTeam(intT).LastTmFGM = intLineups(intT, 4)
            mTeam(intT).LastTmFTA = intLineups(intT, 5)
            mTeam(intT).LastTmFTM = intLineups(intT, 6)
            mTeam(intT).LastTm3PA = intLineups(intT, 7)
            mTeam(intT).LastTm3PM = intLineups(intT, 8)
            mTeam(intT).LastTmDrb = intLineups(intT, 9)
        Next intT

    End Sub

#End Region


End Class
