' Writes the finished season's player statistics into the game's SQLite database. A first pass
' scans schedule lists 121 to 125 and records, for each team that appears there, that it took part
' and under which tournament number. A second step fills SeasonStats and LastSeason, one row per
' rostered player, from CurrentStatsList. LastSeason is emptied just before this, so it holds only
' this run's rows. A last pass uses the recorded team flags to write those players'
' TourneyStatsList totals to TourneyStats, labelled with the tournament name. Every ratio is
' guarded so that a zero denominator stores 0.
Imports ElectricUI.Au.DataAccess

Partial Public Class CEndSeason
    ''' <summary>
    ''' Expects ScheduleList to have entries 121 to 125, and every TeamID to fall within 1 to 363.
    ''' PlayerList, TeamList, CurrentStatsList and TourneyStatsList are read with 1-based Item
    ''' access, so they must already be filled. Nothing is returned; all results go to the database
    ''' through g_gameDB.
    ''' </summary>
    Private Sub UpdateStats()
        Dim i As Integer
        Dim j As Integer
        ' Declared with upper bound 363, so the valid indexes are 0 to 363; slot 0 is never used.
        ' A team ID above 363 would raise an index-out-of-range error in both passes.
        Dim PlayersOnTeam(363) As Boolean
        ' Holds the TournamentNumber of a game the team was found in, indexed by team ID; 0 means
        ' the team did not appear in lists 121 to 125.
        Dim PlayerTeamTournsAssignment(363) As Integer
        ' Despite its name, this holds the shortened tournament name that is appended to the team
        ' label in the TourneyStats rows.
        Dim SchoolNm As String
        ' Reused as the parameter set for each insert; it is replaced with a new list before each
        ' player's row is built.
        Dim insertParams As New List(Of insertParameterSQLite)

        'This sub always assumes a completed season.

        'So, first, create a temporary array of enough size to hold one
        'element for every team in the league. All elements are set to false here in preparation to track
        'all teams that have players returning from THE SEASON IN QUESTION.
        'NOTE: PlayersOnTeam will be tweaked to be true if the team has players that return from the season
        'that just ended to the upcoming NEXT season.
        For i = 1 To 363
            ' Gives every team slot a known starting state before the schedule scan flags some of
            ' them.
            PlayersOnTeam(i) = False
            PlayerTeamTournsAssignment(i) = 0
        Next
        ' A team counts as having played here if it appears as home or visitor in any game of
        ' lists 121 to 125. When a team shows up in several games, later games overwrite its
        ' number, so the last one scanned wins. For example, a team with number 90 in list 121 and
        ' 92 in list 124 ends with 92.
        For i = 121 To 125
            ' Items are read from 1 to Count, so each schedule list is indexed from 1.
            For j = 1 To ScheduleList(i).Count
                PlayersOnTeam(ScheduleList(i).Item(j).Home) = True
                PlayersOnTeam(ScheduleList(i).Item(j).Visitor) = True
                ' Stores the game's tournament number for both teams; the second pass uses it to
                ' pick the tournament name.
                PlayerTeamTournsAssignment(ScheduleList(i).Item(j).Home) = ScheduleList(i).Item(j).TournamentNumber
                PlayerTeamTournsAssignment(ScheduleList(i).Item(j).Visitor) = ScheduleList(i).Item(j).TournamentNumber
            Next
        Next

        'we now will want to write the season stats to the SeasonStats and LastSeason tables.

        'clear out the lastSeason table
        g_gameDB.executeSQL("DELETE FROM LastSeason", Nothing)

        ' Every player with a team gets a row in both SeasonStats and LastSeason. LastSeason was
        ' just emptied, so afterwards it holds only these rows.
        For i = 1 To PlayerList.Count
            'Only copy records for players that had a team at the end of the season and are now
            'returning.
            If PlayerList.Item(i).TeamID > 0 Then
                ' A fresh list per player keeps the previous player's parameters from piling up,
                ' which would give duplicate @names in the insert.
                insertParams = New List(Of insertParameterSQLite)

                insertParams.Add(New insertParameterSQLite With {.name = "@SeasonID", .value = League.SeasonID})
                ' The stored PlayerID column takes UniquePID, while the in-memory stats lookups
                ' below use PlayerID as the index into the stats list. The two IDs serve different
                ' roles and must not be swapped.
                insertParams.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(i).UniquePID})
                ' Stored as first name, a single space, then last name.
                insertParams.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(i).GetFirstName & " " & PlayerList.Item(i).GetLastName})
                ' The team name is looked up by using the player's TeamID as an index into
                ' TeamList.
                insertParams.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(PlayerList.Item(i).TeamID).GetSchoolName})
                insertParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(i).TeamID})
                ' Season totals come from CurrentStatsList at the player's PlayerID position;
                ' every raw count below reads the same entry.
                insertParams.Add(New insertParameterSQLite With {.name = "@G", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).G})
                insertParams.Add(New insertParameterSQLite With {.name = "@GS", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).GS})
                insertParams.Add(New insertParameterSQLite With {.name = "@Minutes", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Minutes})
                insertParams.Add(New insertParameterSQLite With {.name = "@FGA", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FGA})
                insertParams.Add(New insertParameterSQLite With {.name = "@FGM", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FGM})
                insertParams.Add(New insertParameterSQLite With {.name = "@FTA", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FTA})
                insertParams.Add(New insertParameterSQLite With {.name = "@FTM", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FTM})
                insertParams.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FG3PA})
                insertParams.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FG3PM})
                insertParams.Add(New insertParameterSQLite With {.name = "@Points", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Points})
                insertParams.Add(New insertParameterSQLite With {.name = "@Assists", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Assists})
                insertParams.Add(New insertParameterSQLite With {.name = "@ORebs", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).ORebs})
                insertParams.Add(New insertParameterSQLite With {.name = "@DRebs", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).DRebs})
                insertParams.Add(New insertParameterSQLite With {.name = "@Steals", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Steals})
                insertParams.Add(New insertParameterSQLite With {.name = "@Blocks", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Blocks})
                insertParams.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Turnovers})
                insertParams.Add(New insertParameterSQLite With {.name = "@DQ", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).DQ})
                insertParams.Add(New insertParameterSQLite With {.name = "@DoubleDoubles", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).DoubleDoubles})
                insertParams.Add(New insertParameterSQLite With {.name = "@TripleDoubles", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).TripleDoubles})

                ' Shooting percentages are stored as fractions, not 0 to 100. The / operator does
                ' floating division, so 45 made of 100 attempts stores 0.45 rather than 0.
                If CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FGA > 0 Then
                    insertParams.Add(New insertParameterSQLite With {.name = "@FGPct", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FGM / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FGA})
                Else
                    ' With no attempts, 0 is stored instead of the result of a division by zero.
                    insertParams.Add(New insertParameterSQLite With {.name = "@FGPct", .value = 0})
                End If

                ' Same rule as field goals: for example, 30 made of 40 free throws stores 0.75.
                If CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FTA > 0 Then
                    insertParams.Add(New insertParameterSQLite With {.name = "@FTPct", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FTM / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FTA})
                Else
                    insertParams.Add(New insertParameterSQLite With {.name = "@FTPct", .value = 0})
                End If

                ' Three-point percentage follows the same guard, so a player who never attempted
                ' one gets 0.
                If CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FG3PA > 0 Then
                    insertParams.Add(New insertParameterSQLite With {.name = "@FG3PPct", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FG3PM / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).FG3PA})
                Else
                    insertParams.Add(New insertParameterSQLite With {.name = "@FG3PPct", .value = 0})
                End If

                ' Per-game averages divide each season total by games played. For example, 300
                ' points over 20 games stores 15.
                If CurrentStatsList.Item(PlayerList.Item(i).PlayerID).G > 0 Then
                    insertParams.Add(New insertParameterSQLite With {.name = "@MPG", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Minutes / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).G})
                    insertParams.Add(New insertParameterSQLite With {.name = "@PPG", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Points / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).G})
                    insertParams.Add(New insertParameterSQLite With {.name = "@APG", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Assists / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).G})
                    insertParams.Add(New insertParameterSQLite With {.name = "@ORPG", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).ORebs / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).G})
                    insertParams.Add(New insertParameterSQLite With {.name = "@DRPG", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).DRebs / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).G})
                    ' Total rebounds per game add offensive and defensive before dividing. For
                    ' example, 30 offensive plus 60 defensive over 30 games stores 3.
                    insertParams.Add(New insertParameterSQLite With {.name = "@RPG", .value = (CurrentStatsList.Item(PlayerList.Item(i).PlayerID).ORebs + CurrentStatsList.Item(PlayerList.Item(i).PlayerID).DRebs) / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).G})
                    insertParams.Add(New insertParameterSQLite With {.name = "@SPG", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Steals / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).G})
                    insertParams.Add(New insertParameterSQLite With {.name = "@BPG", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Blocks / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).G})
                    insertParams.Add(New insertParameterSQLite With {.name = "@TOPG", .value = CurrentStatsList.Item(PlayerList.Item(i).PlayerID).Turnovers / CurrentStatsList.Item(PlayerList.Item(i).PlayerID).G})
                Else
                    ' A player on a roster who played no games gets zero for every average, so the
                    ' row still has a value for each column.
                    insertParams.Add(New insertParameterSQLite With {.name = "@MPG", .value = 0})
                    insertParams.Add(New insertParameterSQLite With {.name = "@PPG", .value = 0})
                    insertParams.Add(New insertParameterSQLite With {.name = "@APG", .value = 0})
                    insertParams.Add(New insertParameterSQLite With {.name = "@ORPG", .value = 0})
                    insertParams.Add(New insertParameterSQLite With {.name = "@DRPG", .value = 0})
                    insertParams.Add(New insertParameterSQLite With {.name = "@RPG", .value = 0})
                    insertParams.Add(New insertParameterSQLite With {.name = "@SPG", .value = 0})
                    insertParams.Add(New insertParameterSQLite With {.name = "@BPG", .value = 0})
                    insertParams.Add(New insertParameterSQLite With {.name = "@TOPG", .value = 0})
                End If

                ' The VALUES list names each parameter and does not follow the order the
                ' parameters were added. Each @name in the text needs a matching entry in
                ' insertParams, and adding a column means adding both.
                Dim sql As String = "INSERT INTO SeasonStats (SeasonID, PlayerID, PlayerName, Team, TeamID, G, GS, Minutes, MPG, FGA, FGM, FGPct, FTA, FTM, FTPct, FG3PA, FG3PM, FG3PPct, Points, PPG, Assists, APG, ORebs, DRebs, ORPG, DRPG, RPG, Steals, SPG, Blocks, BPG, Turnovers, TOPG, DQ, DoubleDoubles, TripleDoubles) VALUES (@SeasonID, @PlayerID, @PlayerName, @Team, @TeamID, @G, @GS, @Minutes, @MPG, @FGA, @FGM, @FGPct, @FTA, @FTM, @FTPct, @FG3PA, @FG3PM, @FG3PPct, @Points, @PPG, @Assists, @APG, @ORebs, @DRebs, @ORPG, @DRPG, @RPG, @Steals, @SPG, @Blocks, @BPG, @Turnovers, @TOPG, @DQ, @DoubleDoubles, @TripleDoubles)"
                ' SeasonStats is not cleared here, so rows from earlier seasons stay; SeasonID
                ' tells them apart.
                g_gameDB.preparedInsert(sql, insertParams, Nothing)

                'We should also update the lastSeason table

                sql = "INSERT INTO LastSeason (SeasonID, PlayerID, PlayerName, Team, TeamID, G, GS, Minutes, MPG, FGA, FGM, FGPct, FTA, FTM, FTPct, FG3PA, FG3PM, FG3PPct, Points, PPG, Assists, APG, ORebs, DRebs, ORPG, DRPG, RPG, Steals, SPG, Blocks, BPG, Turnovers, TOPG, DQ, DoubleDoubles, TripleDoubles) VALUES (@SeasonID, @PlayerID, @PlayerName, @Team, @TeamID, @G, @GS, @Minutes, @MPG, @FGA, @FGM, @FGPct, @FTA, @FTM, @FTPct, @FG3PA, @FG3PM, @FG3PPct, @Points, @PPG, @Assists, @APG, @ORebs, @DRebs, @ORPG, @DRPG, @RPG, @Steals, @SPG, @Blocks, @BPG, @Turnovers, @TOPG, @DQ, @DoubleDoubles, @TripleDoubles)"
                ' Reuses the same parameter list, so the LastSeason row is identical to the
                ' SeasonStats row just written.
                g_gameDB.preparedInsert(sql, insertParams, Nothing)
            End If
        Next

        ' Second pass: tournament statistics, written only for players whose team was flagged
        ' during the schedule scan.
        For i = 1 To PlayerList.Count
            ' Clears the previous player's choice so that this player's stats list can only come
            ' from the branches below.
            DummyStatsList = Nothing
            If PlayerList.Item(i).TeamID > 0 Then
                ' Teams that never appeared in schedule lists 121 to 125 are skipped, and their
                ' players get no TourneyStats row.
                If PlayersOnTeam(PlayerList.Item(i).TeamID) Then
                    ' Tournament numbers 90 to 93 select the four tournament names from League.
                    ' Every branch reads the same TourneyStatsList; only the label differs.
                    If PlayerTeamTournsAssignment(PlayerList.Item(i).TeamID) = 90 Then
                        DummyStatsList = TourneyStatsList
                        SchoolNm = League.GetMainTourn()
                        ' Names longer than 17 characters keep their first 17, then Trim removes
                        ' any leading or trailing spaces. A 20-character name whose 17th character
                        ' is a space ends up 16 characters long.
                        If Len(SchoolNm) > 17 Then
                            SchoolNm = Trim(Mid(SchoolNm, 1, 17))
                        End If
                    ElseIf PlayerTeamTournsAssignment(PlayerList.Item(i).TeamID) = 91 Then
                        DummyStatsList = TourneyStatsList
                        SchoolNm = League.GetSecondTourn()
                        ' Same 17-character limit as the main tournament name.
                        If Len(SchoolNm) > 17 Then
                            SchoolNm = Trim(Mid(SchoolNm, 1, 17))
                        End If
                    ElseIf PlayerTeamTournsAssignment(PlayerList.Item(i).TeamID) = 92 Then
                        DummyStatsList = TourneyStatsList
                        SchoolNm = League.GetThirdTourn()
                        ' Same 17-character limit as the main tournament name.
                        If Len(SchoolNm) > 17 Then
                            SchoolNm = Trim(Mid(SchoolNm, 1, 17))
                        End If
                    ElseIf PlayerTeamTournsAssignment(PlayerList.Item(i).TeamID) = 93 Then
                        DummyStatsList = TourneyStatsList
                        SchoolNm = League.GetFourthTourn()
                        ' Same 17-character limit as the main tournament name.
                        If Len(SchoolNm) > 17 Then
                            SchoolNm = Trim(Mid(SchoolNm, 1, 17))
                        End If
                    End If

                    ' New list per player, for the same reason as in the season loop.
                    insertParams = New List(Of insertParameterSQLite)

                    insertParams.Add(New insertParameterSQLite With {.name = "@SeasonID", .value = League.SeasonID})
                    insertParams.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(i).UniquePID})
                    insertParams.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(i).GetFirstName & " " & PlayerList.Item(i).GetLastName})
                    ' The team label joins school and tournament, for example a school name
                    ' followed by a space and the tournament name in parentheses.
                    insertParams.Add(New insertParameterSQLite With {.name = "@Team", .value = TeamList.Item(PlayerList.Item(i).TeamID).GetSchoolName & " (" & SchoolNm & ")"})
                    insertParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(i).TeamID})
                    ' From here the counts come from the tournament stats list at the player's
                    ' PlayerID, not from the season totals.
                    insertParams.Add(New insertParameterSQLite With {.name = "@G", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).G})
                    insertParams.Add(New insertParameterSQLite With {.name = "@GS", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).GS})
                    insertParams.Add(New insertParameterSQLite With {.name = "@Minutes", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Minutes})
                    insertParams.Add(New insertParameterSQLite With {.name = "@FGA", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).FGA})
                    insertParams.Add(New insertParameterSQLite With {.name = "@FGM", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).FGM})
                    insertParams.Add(New insertParameterSQLite With {.name = "@FTA", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).FTA})
                    insertParams.Add(New insertParameterSQLite With {.name = "@FTM", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).FTM})
                    insertParams.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).FG3PA})
                    insertParams.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).FG3PM})
                    insertParams.Add(New insertParameterSQLite With {.name = "@Points", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Points})
                    insertParams.Add(New insertParameterSQLite With {.name = "@Assists", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Assists})
                    insertParams.Add(New insertParameterSQLite With {.name = "@ORebs", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).ORebs})
                    insertParams.Add(New insertParameterSQLite With {.name = "@DRebs", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).DRebs})
                    insertParams.Add(New insertParameterSQLite With {.name = "@Steals", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Steals})
                    insertParams.Add(New insertParameterSQLite With {.name = "@Blocks", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Blocks})
                    insertParams.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Turnovers})
                    insertParams.Add(New insertParameterSQLite With {.name = "@DQ", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).DQ})
                    insertParams.Add(New insertParameterSQLite With {.name = "@DoubleDoubles", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).DoubleDoubles})
                    insertParams.Add(New insertParameterSQLite With {.name = "@TripleDoubles", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).TripleDoubles})

                    ' Ratios and averages follow the same zero guards as the season rows, now
                    ' based on tournament games only.
                    If DummyStatsList.Item(PlayerList.Item(i).PlayerID).FGA > 0 Then
                        insertParams.Add(New insertParameterSQLite With {.name = "@FGPct", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).FGM / DummyStatsList.Item(PlayerList.Item(i).PlayerID).FGA})
                    Else
                        insertParams.Add(New insertParameterSQLite With {.name = "@FGPct", .value = 0})
                    End If

                    If DummyStatsList.Item(PlayerList.Item(i).PlayerID).FTA > 0 Then
                        insertParams.Add(New insertParameterSQLite With {.name = "@FTPct", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).FTM / DummyStatsList.Item(PlayerList.Item(i).PlayerID).FTA})
                    Else
                        insertParams.Add(New insertParameterSQLite With {.name = "@FTPct", .value = 0})
                    End If

                    If DummyStatsList.Item(PlayerList.Item(i).PlayerID).FG3PA > 0 Then
                        insertParams.Add(New insertParameterSQLite With {.name = "@FG3PPct", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).FG3PM / DummyStatsList.Item(PlayerList.Item(i).PlayerID).FG3PA})
                    Else
                        insertParams.Add(New insertParameterSQLite With {.name = "@FG3PPct", .value = 0})
                    End If

                    ' A player on a participating team who did not play in the tournament has G of
                    ' 0 and gets zero averages.
                    If DummyStatsList.Item(PlayerList.Item(i).PlayerID).G > 0 Then
                        insertParams.Add(New insertParameterSQLite With {.name = "@MPG", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Minutes / DummyStatsList.Item(PlayerList.Item(i).PlayerID).G})
                        insertParams.Add(New insertParameterSQLite With {.name = "@PPG", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Points / DummyStatsList.Item(PlayerList.Item(i).PlayerID).G})
                        insertParams.Add(New insertParameterSQLite With {.name = "@APG", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Assists / DummyStatsList.Item(PlayerList.Item(i).PlayerID).G})
                        insertParams.Add(New insertParameterSQLite With {.name = "@ORPG", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).ORebs / DummyStatsList.Item(PlayerList.Item(i).PlayerID).G})
                        insertParams.Add(New insertParameterSQLite With {.name = "@DRPG", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).DRebs / DummyStatsList.Item(PlayerList.Item(i).PlayerID).G})
                        insertParams.Add(New insertParameterSQLite With {.name = "@RPG", .value = (DummyStatsList.Item(PlayerList.Item(i).PlayerID).ORebs + DummyStatsList.Item(PlayerList.Item(i).PlayerID).DRebs) / DummyStatsList.Item(PlayerList.Item(i).PlayerID).G})
                        insertParams.Add(New insertParameterSQLite With {.name = "@SPG", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Steals / DummyStatsList.Item(PlayerList.Item(i).PlayerID).G})
                        insertParams.Add(New insertParameterSQLite With {.name = "@BPG", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Blocks / DummyStatsList.Item(PlayerList.Item(i).PlayerID).G})
                        insertParams.Add(New insertParameterSQLite With {.name = "@TOPG", .value = DummyStatsList.Item(PlayerList.Item(i).PlayerID).Turnovers / DummyStatsList.Item(PlayerList.Item(i).PlayerID).G})
                    Else
                        insertParams.Add(New insertParameterSQLite With {.name = "@MPG", .value = 0})
                        insertParams.Add(New insertParameterSQLite With {.name = "@PPG", .value = 0})
                        insertParams.Add(New insertParameterSQLite With {.name = "@APG", .value = 0})
                        insertParams.Add(New insertParameterSQLite With {.name = "@ORPG", .value = 0})
                        insertParams.Add(New insertParameterSQLite With {.name = "@DRPG", .value = 0})
                        insertParams.Add(New insertParameterSQLite With {.name = "@RPG", .value = 0})
                        insertParams.Add(New insertParameterSQLite With {.name = "@SPG", .value = 0})
                        insertParams.Add(New insertParameterSQLite With {.name = "@BPG", .value = 0})
                        insertParams.Add(New insertParameterSQLite With {.name = "@TOPG", .value = 0})
                    End If

                    ' Same columns and @names as the season inserts; rows are appended to
                    ' TourneyStats, which is not cleared here.
                    Dim sql As String = "INSERT INTO TourneyStats (SeasonID, PlayerID, PlayerName, Team, TeamID, G, GS, Minutes, MPG, FGA, FGM, FGPct, FTA, FTM, FTPct, FG3PA, FG3PM, FG3PPct, Points, PPG, Assists, APG, ORebs, DRebs, ORPG, DRPG, RPG, Steals, SPG, Blocks, BPG, Turnovers, TOPG, DQ, DoubleDoubles, TripleDoubles) VALUES (@SeasonID, @PlayerID, @PlayerName, @Team, @TeamID, @G, @GS, @Minutes, @MPG, @FGA, @FGM, @FGPct, @FTA, @FTM, @FTPct, @FG3PA, @FG3PM, @FG3PPct, @Points, @PPG, @Assists, @APG, @ORebs, @DRebs, @ORPG, @DRPG, @RPG, @Steals, @SPG, @Blocks, @BPG, @Turnovers, @TOPG, @DQ, @DoubleDoubles, @TripleDoubles)"
                    g_gameDB.preparedInsert(sql, insertParams, Nothing)
                End If
            End If
        Next

    End Sub

End Class
