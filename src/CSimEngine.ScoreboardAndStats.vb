Option Strict Off
Option Explicit On

Partial Public Class CSimEngine

    ''' <summary>
    ''' The Tournament branch only averages the ratings. The other branch also scales the away side
    ''' by how its offense compares with the home offense.
    ''' </summary>
    Private Sub UpdateScoreboard()

        ' Holds the running sum of five ratings. It is reset to 0 before each of the four sums, so
        ' one variable serves all of them.
        Dim intTemp As Integer
        Dim K As Integer

        ' A negative shot clock is raised to 0 before anything else runs. No other part of this
        ' method reads the shot clock.
        If mWorking.ShotClock < 0 Then mWorking.ShotClock = 0

        ' Both branches compute the four averages the same way. The only difference is the
        ' away-side adjustment after them.
        If Tournament Then

            'Home Team Defense
            intTemp = 0
            ' Slots 1 to 5 of mInGame are the five players on court. The first index is 0 for the
            ' home team and 1 for the away team.
            For K = 1 To 5
                intTemp = intTemp + mInGame(0, K).Rating_Defender
            Next K
            ' Int drops the fraction, so ratings summing to 372 give 74.
            mTeam(0).TeamDefense = Int(intTemp / 5)

            'Away Team Defense
            intTemp = 0
            For K = 1 To 5
                intTemp = intTemp + mInGame(1, K).Rating_Defender
            Next K
            ' Same truncating average as the home line. For example, defender ratings of 70, 71,
            ' 72, 73 and 74 sum to 360 and give exactly 72.
            mTeam(1).TeamDefense = Int(intTemp / 5)

            'Home Team Offense
            intTemp = 0
            For K = 1 To 5
                intTemp = intTemp + mInGame(0, K).Rating_Scoring
            Next K
            mTeam(0).TeamOffense = Int(intTemp / 5)

            'Away Team Offense
            intTemp = 0
            For K = 1 To 5
                intTemp = intTemp + mInGame(1, K).Rating_Scoring
            Next K
            mTeam(1).TeamOffense = Int(intTemp / 5)

        Else

            'Home Team Defense
            intTemp = 0
            ' These four sums repeat the Tournament branch. The ratio test below needs the plain
            ' averages in place before it runs.
            For K = 1 To 5
                intTemp = intTemp + mInGame(0, K).Rating_Defender
            Next K
            mTeam(0).TeamDefense = Int(intTemp / 5)

            'Away Team Defense
            intTemp = 0
            For K = 1 To 5
                intTemp = intTemp + mInGame(1, K).Rating_Defender
            Next K
            mTeam(1).TeamDefense = Int(intTemp / 5)

            'Home Team Offense
            intTemp = 0
            For K = 1 To 5
                intTemp = intTemp + mInGame(0, K).Rating_Scoring
            Next K
            mTeam(0).TeamOffense = Int(intTemp / 5)

            'Away Team Offense
            intTemp = 0
            For K = 1 To 5
                intTemp = intTemp + mInGame(1, K).Rating_Scoring
            Next K
            mTeam(1).TeamOffense = Int(intTemp / 5)

            ' The ratio uses the unscaled averages, and defense follows whatever branch offense
            ' picks. Example: away 80 against home 60 gives 1.33, so offense becomes Int(56) = 56
            ' and a defense of 70 becomes Int(59.5) = 59. Away 70 against home 65 gives 1.08, so
            ' both values are scaled by 0.9.
            If mTeam(1).TeamOffense / mTeam(0).TeamOffense >= 1.25 Then
                ' The 0.7 and 0.85 factors apply only when the away offense is at least a quarter
                ' higher than the home offense. For example, 75 against 60 gives exactly 1.25 and
                ' takes this branch.
                mTeam(1).TeamOffense = Int(mTeam(1).TeamOffense * 0.7)
                mTeam(1).TeamDefense = Int(mTeam(1).TeamDefense * 0.85)

            ElseIf mTeam(1).TeamOffense / mTeam(0).TeamOffense < 0.75 Then
                ' Multiplying by 1 and truncating keeps both values as averaged. For example, away
                ' 45 against home 70 gives a ratio of about 0.64, and offense stays 45.
                mTeam(1).TeamOffense = Int(mTeam(1).TeamOffense * 1)
                mTeam(1).TeamDefense = Int(mTeam(1).TeamDefense * 1)
            Else
                ' The middle band covers ratios from 0.75 up to but not including 1.25. For
                ' example, home 60 and away 45 give exactly 0.75, so the away values are scaled by
                ' 0.9.
                mTeam(1).TeamOffense = Int(mTeam(1).TeamOffense * 0.9)
                mTeam(1).TeamDefense = Int(mTeam(1).TeamDefense * 0.9)
            End If

        End If

    End Sub

    ''' <summary>
    ''' intPts is the number of points just scored by the team in possession.
    ''' </summary>
    Private Sub UpdateExtraTeamStats(ByVal intPts As Integer)

        ' Only two-point makes count as paint points. Free throws and threes are excluded even at
        ' position 12 or beyond.
        If mWorking.BallPosition >= 12 And intPts = 2 Then
            mTeam(mWorking.Possession).PointsInPaint = mTeam(mWorking.Possession).PointsInPaint + intPts
        End If

        ' Second-chance points take the whole intPts, unlike paint points. A three or free throws
        ' scored on a second chance are added in full.
        If mPossession.SecondChance Then
            mTeam(mWorking.Possession).SecondChancePoints = mTeam(mWorking.Possession).SecondChancePoints + intPts
        End If

        ' Possession 0 is home, and any other value is treated as away.
        If mWorking.Possession = 0 Then
            ' The lead-change test subtracts intPts to get the score before the basket. This means
            ' the scoreboard must already include the points when this method runs. Both checks
            ' run only if the scoring team leads afterwards.
            If mWorking.ScoreHome > mWorking.ScoreAway Then
                'Biggest Lead
                If mWorking.ScoreHome - mWorking.ScoreAway > mTeam(0).BiggestLead Then
                    ' BiggestLead only ever grows. For example, with a stored lead of 8, going
                    ' ahead 60 to 50 raises it to 10, and a later 55 to 50 lead leaves it at 10.
                    mTeam(0).BiggestLead = mWorking.ScoreHome - mWorking.ScoreAway
                End If
                'Lead Changes
                If mWorking.ScoreHome - intPts <= mWorking.ScoreAway Then
                    ' A basket that moves the team from level or behind into the lead counts once.
                    ' For example, home 49 after a 2 against away 48: 47 <= 48, so LeadChanges
                    ' rises. Coming from a tie, 47 to 47 followed by a 2 also counts.
                    mWorking.LeadChanges = mWorking.LeadChanges + 1
                End If
            End If
        Else
            ' Mirror of the home test with the scores swapped. The index into mTeam is fixed at 1,
            ' whatever non-zero value Possession holds.
            If mWorking.ScoreAway > mWorking.ScoreHome Then
                'Biggest Lead
                If mWorking.ScoreAway - mWorking.ScoreHome > mTeam(1).BiggestLead Then
                    mTeam(1).BiggestLead = mWorking.ScoreAway - mWorking.ScoreHome
                End If
                'Lead Changes
                If mWorking.ScoreAway - intPts <= mWorking.ScoreHome Then
                    mWorking.LeadChanges = mWorking.LeadChanges + 1
                End If
            End If
        End If

        'Ties
        If mWorking.ScoreHome = mWorking.ScoreAway Then
            ' Any call that leaves the scores equal adds one tie, whichever team scored. This
            ' includes a call where intPts is 0 and the game was already tied.
            mWorking.Ties = mWorking.Ties + 1
        End If

    End Sub

    ''' <summary>
    ''' TimeOutTeam is set before TimeOut runs so that call sees -1, the value used here for media
    ''' timeouts. The flag is cleared afterwards, so each set fires once.
    ''' </summary>
    Public Sub CheckForTimeOut()

        ' Nothing happens while the flag is off. TimeOut and the reset run only together, and
        ' TimeOutTeam is left at -1 afterwards.
        If mWorking.MediaTimeOut Then
            TimeOutTeam = -1
            TimeOut()
            mWorking.MediaTimeOut = False
        End If

    End Sub

    ''' <summary>
    ''' Credits everything since the previous call to the five players now in mInGame, so it has to
    ''' run before a substitution changes them.
    ''' </summary>
    Private Sub UpdateLineupStats()

        Dim I As Integer
        Dim K As Integer
        Dim J As Integer
        Dim blnCurrentGroup As Boolean
        ' The indexes run from 0 to 500, and slot 0 is never used. The arrays are local, so the
        ' markers start fresh on every call.
        Dim HomeLineup(500) As String
        Dim AwayLineup(500) As String
        ' These hold the first empty combo slot. A value of 501 means all 500 slots are filled.
        Dim lngBlankHome As Integer
        Dim lngBlankAway As Integer
        Dim blnTrueFalse As Boolean
        Dim lngTempNumber As Integer
        ' Teams 0 and 1 by columns 1 to 9, with column 0 unused. The array is zero-filled on each
        ' call, so the totals are rebuilt from scratch every time.
        Dim intTemp(1, 9) As Integer

        ' Raising LastTime to the current clock keeps LastTime - HSeconds from going negative, so
        ' a lineup is never charged negative time.
        If mWorking.LastTime < mWorking.HSeconds Then mWorking.LastTime = mWorking.HSeconds

        ' Builds running team totals. An on-court player's figures come from mInGameStats and
        ' everyone else's from mStats, so a player's current stint is read from the in-game slot
        ' and not the roster row. Columns 1 to 9 are ORebs, Turnovers, FGA, FGM, FTA, FTM, FGA3,
        ' FGM3, DRebs.
        For I = 0 To 1
            ' Loops over all 15 roster rows. Each row is added exactly once, from one source or
            ' the other, depending on whether its PlayerID is among the five on court.
            For K = 1 To 15
                'Players
                blnTrueFalse = False
                For J = 1 To 5
                    If mPlayers(I, K).PlayerID = mInGame(I, J).PlayerID Then
                        blnTrueFalse = True
                        intTemp(I, 1) = intTemp(I, 1) + mInGameStats(I, J).ORebs
                        intTemp(I, 2) = intTemp(I, 2) + mInGameStats(I, J).Turnovers
                        intTemp(I, 3) = intTemp(I, 3) + mInGameStats(I, J).FGA
                        intTemp(I, 4) = intTemp(I, 4) + mInGameStats(I, J).FGM
                        intTemp(I, 5) = intTemp(I, 5) + mInGameStats(I, J).FTA
                        intTemp(I, 6) = intTemp(I, 6) + mInGameStats(I, J).FTM
                        intTemp(I, 7) = intTemp(I, 7) + mInGameStats(I, J).FGA3
                        intTemp(I, 8) = intTemp(I, 8) + mInGameStats(I, J).FGM3
                        intTemp(I, 9) = intTemp(I, 9) + mInGameStats(I, J).DRebs
                    End If

                Next J
                ' A player not found on court adds their mStats figures. For example, a bench
                ' player whose mStats row holds 3 FGA adds 3 to column 3 of their team's total.
                If blnTrueFalse = False Then
                    intTemp(I, 1) = intTemp(I, 1) + mStats(I, K).ORebs
                    intTemp(I, 2) = intTemp(I, 2) + mStats(I, K).Turnovers
                    intTemp(I, 3) = intTemp(I, 3) + mStats(I, K).FGA
                    intTemp(I, 4) = intTemp(I, 4) + mStats(I, K).FGM
                    intTemp(I, 5) = intTemp(I, 5) + mStats(I, K).FTA
                    intTemp(I, 6) = intTemp(I, 6) + mStats(I, K).FTM
                    intTemp(I, 7) = intTemp(I, 7) + mStats(I, K).FGA3
                    intTemp(I, 8) = intTemp(I, 8) + mStats(I, K).FGM3
                    intTemp(I, 9) = intTemp(I, 9) + mStats(I, K).DRebs
                End If
            Next K
        Next I

        ' Game types 0, 7 and 100 skip lineup tracking entirely, and the Last snapshots below are
        ' not refreshed for them either.
        If GameType <> 0 And GameType <> 7 And GameType <> 100 Then

            ' Each stored combo gets a marker. "?" means unchecked, "Y" means every on-court
            ' player checked so far is in it, and "N" means one is not. Once a combo is "N", later
            ' players skip it, so "Y" after all five means the same unit in any order.
            For I = 1 To 500
                HomeLineup(I) = "?"
                AwayLineup(I) = "?"
            Next I

            ' Starts at the full-table sentinel. It is overwritten only if an empty slot turns up.
            lngBlankHome = 501
            For I = 1 To 500
                ' A slot whose first player ID is 0 marks the end of the stored combos. Combos
                ' stored after such a gap are never scanned.
                If mTeam(0).LineupCombo(1, I) = 0 Then
                    lngBlankHome = I
                    I = 500
                End If
            Next I

            ' Only combos before the first empty slot are compared.
            For I = 1 To lngBlankHome - 1
                For K = 1 To 5
                    ' Each on-court player is checked against the combo only while its marker is
                    ' still "?" or "Y".
                    If HomeLineup(I) = "?" Or HomeLineup(I) = "Y" Then
                        blnCurrentGroup = False
                        For J = 1 To 5
                            ' Compares one on-court player with all five stored IDs. A match
                            ' anywhere in the combo counts, so slot order does not matter.
                            If mInGame(0, K).PlayerID = mTeam(0).LineupCombo(J, I) Then
                                blnCurrentGroup = True
                            End If
                        Next J
                        If blnCurrentGroup Then
                            HomeLineup(I) = "Y"
                        Else
                            HomeLineup(I) = "N"
                        End If
                    End If
                Next K
            Next I

            ' The flag and the index are reset, because the roster loop above left blnTrueFalse
            ' set.
            blnTrueFalse = False
            lngTempNumber = 0

            ' If more than one stored combo reads "Y", the loop keeps the last one. That combo
            ' alone receives the credit.
            For I = 1 To lngBlankHome - 1
                If HomeLineup(I) = "Y" Then
                    blnTrueFalse = True
                    lngTempNumber = I
                End If
            Next I

            ' A unit with no stored combo is written into the first empty slot and then credited
            ' just like a match.
            If blnTrueFalse = False And lngBlankHome <= 500 Then
                ' The new combo stores the players in their current mInGame slot order. Later
                ' matching ignores order anyway.
                For I = 1 To 5
                    mTeam(0).LineupCombo(I, lngBlankHome) = mInGame(0, I).PlayerID
                Next I
                ' Row 1 marks the combo used, row 2 adds time since the last call, and rows 3 and
                ' 4 add points scored and allowed. Rows 5 to 12 and 21 hold the team's own counts,
                ' and rows 13 to 20 and 22 hold the opponent's. All are changes since the previous
                ' snapshot. Example: LastHome 40 and ScoreHome 45 add 5 to row 3.
                mTeam(0).LineupStat(1, lngBlankHome) = 1
                ' Time is charged as the drop in HSeconds. For example, LastTime 600 and HSeconds
                ' 540 add 60 to row 2.
                mTeam(0).LineupStat(2, lngBlankHome) = mTeam(0).LineupStat(2, lngBlankHome) + mWorking.LastTime - mWorking.HSeconds
                mTeam(0).LineupStat(3, lngBlankHome) = mTeam(0).LineupStat(3, lngBlankHome) + (mWorking.ScoreHome - mWorking.LastHome)
                mTeam(0).LineupStat(4, lngBlankHome) = mTeam(0).LineupStat(4, lngBlankHome) + (mWorking.ScoreAway - mWorking.LastAway)
                ' Own-team deltas come from this call's totals minus the stored snapshot. For
                ' example, 7 offensive rebounds now against a LastTmOrb of 5 add 2 to row 5.
                mTeam(0).LineupStat(5, lngBlankHome) = mTeam(0).LineupStat(5, lngBlankHome) + (intTemp(0, 1) - mTeam(0).LastTmOrb)
                mTeam(0).LineupStat(6, lngBlankHome) = mTeam(0).LineupStat(6, lngBlankHome) + (intTemp(0, 2) - mTeam(0).LastTmTo)
                mTeam(0).LineupStat(7, lngBlankHome) = mTeam(0).LineupStat(7, lngBlankHome) + (intTemp(0, 3) - mTeam(0).LastTmFGA)
                mTeam(0).LineupStat(8, lngBlankHome) = mTeam(0).LineupStat(8, lngBlankHome) + (intTemp(0, 4) - mTeam(0).LastTmFGM)
                mTeam(0).LineupStat(9, lngBlankHome) = mTeam(0).LineupStat(9, lngBlankHome) + (intTemp(0, 5) - mTeam(0).LastTmFTA)
                mTeam(0).LineupStat(10, lngBlankHome) = mTeam(0).LineupStat(10, lngBlankHome) + (intTemp(0, 6) - mTeam(0).LastTmFTM)
                mTeam(0).LineupStat(11, lngBlankHome) = mTeam(0).LineupStat(11, lngBlankHome) + (intTemp(0, 7) - mTeam(0).LastTm3PA)
                mTeam(0).LineupStat(12, lngBlankHome) = mTeam(0).LineupStat(12, lngBlankHome) + (intTemp(0, 8) - mTeam(0).LastTm3PM)
                mTeam(0).LineupStat(21, lngBlankHome) = mTeam(0).LineupStat(21, lngBlankHome) + (intTemp(0, 9) - mTeam(0).LastTmDrb)
                ' Opponent rows subtract the away team's own snapshot. They measure what the away
                ' side did while this home unit was on court.
                mTeam(0).LineupStat(13, lngBlankHome) = mTeam(0).LineupStat(13, lngBlankHome) + (intTemp(1, 1) - mTeam(1).LastTmOrb)
                mTeam(0).LineupStat(14, lngBlankHome) = mTeam(0).LineupStat(14, lngBlankHome) + (intTemp(1, 2) - mTeam(1).LastTmTo)
                mTeam(0).LineupStat(15, lngBlankHome) = mTeam(0).LineupStat(15, lngBlankHome) + (intTemp(1, 3) - mTeam(1).LastTmFGA)
                mTeam(0).LineupStat(16, lngBlankHome) = mTeam(0).LineupStat(16, lngBlankHome) + (intTemp(1, 4) - mTeam(1).LastTmFGM)
                mTeam(0).LineupStat(17, lngBlankHome) = mTeam(0).LineupStat(17, lngBlankHome) + (intTemp(1, 5) - mTeam(1).LastTmFTA)
                mTeam(0).LineupStat(18, lngBlankHome) = mTeam(0).LineupStat(18, lngBlankHome) + (intTemp(1, 6) - mTeam(1).LastTmFTM)
                mTeam(0).LineupStat(19, lngBlankHome) = mTeam(0).LineupStat(19, lngBlankHome) + (intTemp(1, 7) - mTeam(1).LastTm3PA)
                mTeam(0).LineupStat(20, lngBlankHome) = mTeam(0).LineupStat(20, lngBlankHome) + (intTemp(1, 8) - mTeam(1).LastTm3PM)
                mTeam(0).LineupStat(22, lngBlankHome) = mTeam(0).LineupStat(22, lngBlankHome) + (intTemp(1, 9) - mTeam(1).LastTmDrb)
            ElseIf blnTrueFalse = True Then
                ' A matched combo gets the same 22 updates as a new one, but its LineupCombo IDs
                ' are left untouched. Row 1 is simply set to 1 again.
                mTeam(0).LineupStat(1, lngTempNumber) = 1
                mTeam(0).LineupStat(2, lngTempNumber) = mTeam(0).LineupStat(2, lngTempNumber) + mWorking.LastTime - mWorking.HSeconds
                mTeam(0).LineupStat(3, lngTempNumber) = mTeam(0).LineupStat(3, lngTempNumber) + (mWorking.ScoreHome - mWorking.LastHome)
                mTeam(0).LineupStat(4, lngTempNumber) = mTeam(0).LineupStat(4, lngTempNumber) + (mWorking.ScoreAway - mWorking.LastAway)
                mTeam(0).LineupStat(5, lngTempNumber) = mTeam(0).LineupStat(5, lngTempNumber) + (intTemp(0, 1) - mTeam(0).LastTmOrb)
                mTeam(0).LineupStat(6, lngTempNumber) = mTeam(0).LineupStat(6, lngTempNumber) + (intTemp(0, 2) - mTeam(0).LastTmTo)
                mTeam(0).LineupStat(7, lngTempNumber) = mTeam(0).LineupStat(7, lngTempNumber) + (intTemp(0, 3) - mTeam(0).LastTmFGA)
                mTeam(0).LineupStat(8, lngTempNumber) = mTeam(0).LineupStat(8, lngTempNumber) + (intTemp(0, 4) - mTeam(0).LastTmFGM)
                mTeam(0).LineupStat(9, lngTempNumber) = mTeam(0).LineupStat(9, lngTempNumber) + (intTemp(0, 5) - mTeam(0).LastTmFTA)
                mTeam(0).LineupStat(10, lngTempNumber) = mTeam(0).LineupStat(10, lngTempNumber) + (intTemp(0, 6) - mTeam(0).LastTmFTM)
                mTeam(0).LineupStat(11, lngTempNumber) = mTeam(0).LineupStat(11, lngTempNumber) + (intTemp(0, 7) - mTeam(0).LastTm3PA)
                mTeam(0).LineupStat(12, lngTempNumber) = mTeam(0).LineupStat(12, lngTempNumber) + (intTemp(0, 8) - mTeam(0).LastTm3PM)
                mTeam(0).LineupStat(21, lngTempNumber) = mTeam(0).LineupStat(21, lngTempNumber) + (intTemp(0, 9) - mTeam(0).LastTmDrb)
                mTeam(0).LineupStat(13, lngTempNumber) = mTeam(0).LineupStat(13, lngTempNumber) + (intTemp(1, 1) - mTeam(1).LastTmOrb)
                mTeam(0).LineupStat(14, lngTempNumber) = mTeam(0).LineupStat(14, lngTempNumber) + (intTemp(1, 2) - mTeam(1).LastTmTo)
                mTeam(0).LineupStat(15, lngTempNumber) = mTeam(0).LineupStat(15, lngTempNumber) + (intTemp(1, 3) - mTeam(1).LastTmFGA)
                mTeam(0).LineupStat(16, lngTempNumber) = mTeam(0).LineupStat(16, lngTempNumber) + (intTemp(1, 4) - mTeam(1).LastTmFGM)
                mTeam(0).LineupStat(17, lngTempNumber) = mTeam(0).LineupStat(17, lngTempNumber) + (intTemp(1, 5) - mTeam(1).LastTmFTA)
                mTeam(0).LineupStat(18, lngTempNumber) = mTeam(0).LineupStat(18, lngTempNumber) + (intTemp(1, 6) - mTeam(1).LastTmFTM)
                mTeam(0).LineupStat(19, lngTempNumber) = mTeam(0).LineupStat(19, lngTempNumber) + (intTemp(1, 7) - mTeam(1).LastTm3PA)
                mTeam(0).LineupStat(20, lngTempNumber) = mTeam(0).LineupStat(20, lngTempNumber) + (intTemp(1, 8) - mTeam(1).LastTm3PM)
                mTeam(0).LineupStat(22, lngTempNumber) = mTeam(0).LineupStat(22, lngTempNumber) + (intTemp(1, 9) - mTeam(1).LastTmDrb)
            End If

            ' The away side repeats the home search on mTeam(1). AwayLineup still holds the "?"
            ' markers set at the start of this block.
            lngBlankAway = 501
            For I = 1 To 500
                If mTeam(1).LineupCombo(1, I) = 0 Then
                    lngBlankAway = I
                    I = 500
                End If
            Next I

            For I = 1 To lngBlankAway - 1
                For K = 1 To 5
                    If AwayLineup(I) = "?" Or AwayLineup(I) = "Y" Then
                        blnCurrentGroup = False
                        For J = 1 To 5
                            ' Compares away on-court players with away combos only. The home
                            ' markers never affect this result.
                            If mInGame(1, K).PlayerID = mTeam(1).LineupCombo(J, I) Then
                                blnCurrentGroup = True
                            End If
                        Next J
                        If blnCurrentGroup Then
                            AwayLineup(I) = "Y"
                        Else
                            AwayLineup(I) = "N"
                        End If
                    End If
                Next K
            Next I

            blnTrueFalse = False
            lngTempNumber = 0

            For I = 1 To lngBlankAway - 1
                If AwayLineup(I) = "Y" Then
                    blnTrueFalse = True
                    lngTempNumber = I
                End If
            Next I

            ' If the table is full and the unit is new, neither branch runs. The stint is then
            ' credited nowhere, yet the snapshots below still advance past it.
            If blnTrueFalse = False And lngBlankAway <= 500 Then
                For I = 1 To 5
                    mTeam(1).LineupCombo(I, lngBlankAway) = mInGame(1, I).PlayerID
                Next I
                mTeam(1).LineupStat(1, lngBlankAway) = 1
                mTeam(1).LineupStat(2, lngBlankAway) = mTeam(1).LineupStat(2, lngBlankAway) + mWorking.LastTime - mWorking.HSeconds
                ' For the away side row 3 takes away points and row 4 home points, the reverse of
                ' the home block.
                mTeam(1).LineupStat(3, lngBlankAway) = mTeam(1).LineupStat(3, lngBlankAway) + (mWorking.ScoreAway - mWorking.LastAway)
                mTeam(1).LineupStat(4, lngBlankAway) = mTeam(1).LineupStat(4, lngBlankAway) + (mWorking.ScoreHome - mWorking.LastHome)
                ' Away own-team rows use intTemp row 1 and mTeam(1) snapshots. The home block used
                ' these same values for its opponent rows.
                mTeam(1).LineupStat(5, lngBlankAway) = mTeam(1).LineupStat(5, lngBlankAway) + (intTemp(1, 1) - mTeam(1).LastTmOrb)
                mTeam(1).LineupStat(6, lngBlankAway) = mTeam(1).LineupStat(6, lngBlankAway) + (intTemp(1, 2) - mTeam(1).LastTmTo)
                mTeam(1).LineupStat(7, lngBlankAway) = mTeam(1).LineupStat(7, lngBlankAway) + (intTemp(1, 3) - mTeam(1).LastTmFGA)
                mTeam(1).LineupStat(8, lngBlankAway) = mTeam(1).LineupStat(8, lngBlankAway) + (intTemp(1, 4) - mTeam(1).LastTmFGM)
                mTeam(1).LineupStat(9, lngBlankAway) = mTeam(1).LineupStat(9, lngBlankAway) + (intTemp(1, 5) - mTeam(1).LastTmFTA)
                mTeam(1).LineupStat(10, lngBlankAway) = mTeam(1).LineupStat(10, lngBlankAway) + (intTemp(1, 6) - mTeam(1).LastTmFTM)
                mTeam(1).LineupStat(11, lngBlankAway) = mTeam(1).LineupStat(11, lngBlankAway) + (intTemp(1, 7) - mTeam(1).LastTm3PA)
                mTeam(1).LineupStat(12, lngBlankAway) = mTeam(1).LineupStat(12, lngBlankAway) + (intTemp(1, 8) - mTeam(1).LastTm3PM)
                mTeam(1).LineupStat(21, lngBlankAway) = mTeam(1).LineupStat(21, lngBlankAway) + (intTemp(1, 9) - mTeam(1).LastTmDrb)
                ' Opponent rows for the away unit take the home deltas, which mirror home rows 5
                ' to 12 and 21.
                mTeam(1).LineupStat(13, lngBlankAway) = mTeam(1).LineupStat(13, lngBlankAway) + (intTemp(0, 1) - mTeam(0).LastTmOrb)
                mTeam(1).LineupStat(14, lngBlankAway) = mTeam(1).LineupStat(14, lngBlankAway) + (intTemp(0, 2) - mTeam(0).LastTmTo)
                mTeam(1).LineupStat(15, lngBlankAway) = mTeam(1).LineupStat(15, lngBlankAway) + (intTemp(0, 3) - mTeam(0).LastTmFGA)
                mTeam(1).LineupStat(16, lngBlankAway) = mTeam(1).LineupStat(16, lngBlankAway) + (intTemp(0, 4) - mTeam(0).LastTmFGM)
                mTeam(1).LineupStat(17, lngBlankAway) = mTeam(1).LineupStat(17, lngBlankAway) + (intTemp(0, 5) - mTeam(0).LastTmFTA)
                mTeam(1).LineupStat(18, lngBlankAway) = mTeam(1).LineupStat(18, lngBlankAway) + (intTemp(0, 6) - mTeam(0).LastTmFTM)
                mTeam(1).LineupStat(19, lngBlankAway) = mTeam(1).LineupStat(19, lngBlankAway) + (intTemp(0, 7) - mTeam(0).LastTm3PA)
                mTeam(1).LineupStat(20, lngBlankAway) = mTeam(1).LineupStat(20, lngBlankAway) + (intTemp(0, 8) - mTeam(0).LastTm3PM)
                mTeam(1).LineupStat(22, lngBlankAway) = mTeam(1).LineupStat(22, lngBlankAway) + (intTemp(0, 9) - mTeam(0).LastTmDrb)
            ElseIf blnTrueFalse = True Then
                ' Matched away combos are credited exactly as new ones, with the combo IDs left
                ' unchanged.
                mTeam(1).LineupStat(1, lngTempNumber) = 1
                mTeam(1).LineupStat(2, lngTempNumber) = mTeam(1).LineupStat(2, lngTempNumber) + mWorking.LastTime - mWorking.HSeconds
                mTeam(1).LineupStat(3, lngTempNumber) = mTeam(1).LineupStat(3, lngTempNumber) + (mWorking.ScoreAway - mWorking.LastAway)
                mTeam(1).LineupStat(4, lngTempNumber) = mTeam(1).LineupStat(4, lngTempNumber) + (mWorking.ScoreHome - mWorking.LastHome)
                mTeam(1).LineupStat(5, lngTempNumber) = mTeam(1).LineupStat(5, lngTempNumber) + (intTemp(1, 1) - mTeam(1).LastTmOrb)
                mTeam(1).LineupStat(6, lngTempNumber) = mTeam(1).LineupStat(6, lngTempNumber) + (intTemp(1, 2) - mTeam(1).LastTmTo)
                mTeam(1).LineupStat(7, lngTempNumber) = mTeam(1).LineupStat(7, lngTempNumber) + (intTemp(1, 3) - mTeam(1).LastTmFGA)
                mTeam(1).LineupStat(8, lngTempNumber) = mTeam(1).LineupStat(8, lngTempNumber) + (intTemp(1, 4) - mTeam(1).LastTmFGM)
                mTeam(1).LineupStat(9, lngTempNumber) = mTeam(1).LineupStat(9, lngTempNumber) + (intTemp(1, 5) - mTeam(1).LastTmFTA)
                mTeam(1).LineupStat(10, lngTempNumber) = mTeam(1).LineupStat(10, lngTempNumber) + (intTemp(1, 6) - mTeam(1).LastTmFTM)
                mTeam(1).LineupStat(11, lngTempNumber) = mTeam(1).LineupStat(11, lngTempNumber) + (intTemp(1, 7) - mTeam(1).LastTm3PA)
                mTeam(1).LineupStat(12, lngTempNumber) = mTeam(1).LineupStat(12, lngTempNumber) + (intTemp(1, 8) - mTeam(1).LastTm3PM)
                mTeam(1).LineupStat(21, lngTempNumber) = mTeam(1).LineupStat(21, lngTempNumber) + (intTemp(1, 9) - mTeam(1).LastTmDrb)
                mTeam(1).LineupStat(13, lngTempNumber) = mTeam(1).LineupStat(13, lngTempNumber) + (intTemp(0, 1) - mTeam(0).LastTmOrb)
                mTeam(1).LineupStat(14, lngTempNumber) = mTeam(1).LineupStat(14, lngTempNumber) + (intTemp(0, 2) - mTeam(0).LastTmTo)
                mTeam(1).LineupStat(15, lngTempNumber) = mTeam(1).LineupStat(15, lngTempNumber) + (intTemp(0, 3) - mTeam(0).LastTmFGA)
                mTeam(1).LineupStat(16, lngTempNumber) = mTeam(1).LineupStat(16, lngTempNumber) + (intTemp(0, 4) - mTeam(0).LastTmFGM)
                mTeam(1).LineupStat(17, lngTempNumber) = mTeam(1).LineupStat(17, lngTempNumber) + (intTemp(0, 5) - mTeam(0).LastTmFTA)
                mTeam(1).LineupStat(18, lngTempNumber) = mTeam(1).LineupStat(18, lngTempNumber) + (intTemp(0, 6) - mTeam(0).LastTmFTM)
                mTeam(1).LineupStat(19, lngTempNumber) = mTeam(1).LineupStat(19, lngTempNumber) + (intTemp(0, 7) - mTeam(0).LastTm3PA)
                mTeam(1).LineupStat(20, lngTempNumber) = mTeam(1).LineupStat(20, lngTempNumber) + (intTemp(0, 8) - mTeam(0).LastTm3PM)
                mTeam(1).LineupStat(22, lngTempNumber) = mTeam(1).LineupStat(22, lngTempNumber) + (intTemp(0, 9) - mTeam(0).LastTmDrb)
            End If

            ' Snapshots are refreshed only after both teams' lineups are credited, because the
            ' away block reads the home team's LastTm values for its opponent columns. Moving this
            ' earlier would zero those opponent deltas.
            mWorking.LastHome = mWorking.ScoreHome
            ' Scores and the clock are snapshotted together. The next call then measures one stint
            ' from this point.
            mWorking.LastAway = mWorking.ScoreAway
            mWorking.LastTime = mWorking.HSeconds
            ' Each team's snapshot takes this call's fresh totals. The next call's deltas
            ' therefore cover only what happens after now. For game types 0, 7 and 100 this never
            ' runs, and only the clock guard at the top moves LastTime.
            For I = 0 To 1
                mTeam(I).LastTmOrb = intTemp(I, 1)
                mTeam(I).LastTmTo = intTemp(I, 2)
                mTeam(I).LastTmFGA = intTemp(I, 3)
                mTeam(I).LastTmFGM = intTemp(I, 4)
                mTeam(I).LastTmFTA = intTemp(I, 5)
                mTeam(I).LastTmFTM = intTemp(I, 6)
                mTeam(I).LastTm3PA = intTemp(I, 7)
                mTeam(I).LastTm3PM = intTemp(I, 8)
                mTeam(I).LastTmDrb = intTemp(I, 9)
            Next I
        End If

    End Sub

End Class
