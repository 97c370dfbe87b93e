' End-of-season routines for the shared team, player, conference and stats lists. StartNewSeason
' resets every team's roster setup, refreshes rankings, then rebuilds each conference's prestige
' from its members' combined team prestige, rates players and ranks classes. CheckGrades applies a
' random GPA change to every rostered player, weighted by school academics and work ethic. Players
' who end at or below 1.99 are flagged with injury code 55, logged as a transaction and, on human
' teams, reported to each human coach by email. CheckForRecords compares each player's season
' totals against team, conference and league season records and calls UpdateTeamRecord whenever
' one is beaten.
Imports ElectricUI.Au.DataAccess


Partial Public Class CEndSeason


    ''' <summary>
    ''' Roster setup and UpdateRankings run before the prestige loop, so the team prestige values
    ''' read below are the ones left after those calls.
    ''' </summary>
    Private Sub StartNewSeason()

        ' A single CRosterSetup instance is reused for every team; Initialize is called once per
        ' TeamID with True.
        Dim cr As New CRosterSetup
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Prestige As Integer
        ' Slots 1 to 18 hold one combined prestige per conference member; slot 0 is never used.
        Dim Temp(18) As Integer

        For i = 1 To TeamList.Count
            cr.Initialize(TeamList(i).TeamID, True)
        Next i
        UpdateRankings()
        For i = 1 To ConferenceList.Count
            ' The independent group gets prestige 0 and skips the weighted calculation entirely.
            If ConferenceList(i).GetConfAbbrev = "Ind" Then
                ConferenceList(i).Prestige = 0
            Else
                ' All 18 slots are cleared for each conference, so values from the previous
                ' conference do not carry over. With fewer than five members, the empty slots add
                ' 0 to the top-five sum.
                For j = 1 To 18
                    Temp(j) = 0
                Next j
                ' Each member's value is CurrentPrestige plus HistoricalPrestige, looked up
                ' through the conference's team index list.
                For j = 1 To ConferenceList(i).NumTeams
                    Temp(j) = TeamList(ConferenceList(i).GetTeams(j)).CurrentPrestige + TeamList(ConferenceList(i).GetTeams(j)).HistoricalPrestige
                Next j
                ' Bubble sort into descending order: NumTeams passes of adjacent swaps, with
                ' Prestige used as the temporary swap variable.
                For j = 1 To ConferenceList(i).NumTeams
                    For k = 1 To ConferenceList(i).NumTeams - 1
                        If Temp(k) < Temp(k + 1) Then
                            Prestige = Temp(k)
                            Temp(k) = Temp(k + 1)
                            Temp(k + 1) = Prestige
                        End If
                    Next k
                Next j
                ' The top five members count for 80 percent of the score. For example, 90, 85, 80,
                ' 75 and 70 sum to 400, and 400 / 5 / 100 * 80 = 64. Int truncates any fraction.
                Prestige = 0
                For j = 1 To 5
                    Prestige = Prestige + Temp(j)
                Next j
                Prestige = CInt(Int(Prestige / 5 / 100 * 80))
                ConferenceList(i).Prestige = Prestige
                ' The remaining members count for 20 percent. For example, 60 and 50 give 110 / 2
                ' / 100 * 20 = 11.
                Prestige = 0
                For j = 6 To ConferenceList(i).NumTeams
                    Prestige = Prestige + Temp(j)
                Next j
                ' With five or fewer members, the loop above does not run and this guard skips the
                ' division by zero. Prestige stays 0, so only the top-five part counts.
                If ConferenceList(i).NumTeams > 5 Then Prestige = CInt(Int((Prestige / (ConferenceList(i).NumTeams - 5)) / 100 * 20))
                ConferenceList(i).Prestige = ConferenceList(i).Prestige + Prestige
                ' A final 10 percent boost, truncated. In the example, 64 + 11 = 75, and 75 * 1.1
                ' = 82.5 becomes 82.
                ConferenceList(i).Prestige = CInt(Int(ConferenceList(i).Prestige * 1.1))
            End If
        Next i

        ' In a non-multiplayer league only human-owned teams have their players rated; in a
        ' multiplayer league every team does. RatePlayers receives the same TeamID for both
        ' arguments.
        If Not League.IsMPLeague Then
            For i = 1 To TeamList.Count
                If TeamList(i).HumanOwned Then
                    RatePlayers(TeamList(i).TeamID, TeamList(i).TeamID)
                End If
            Next i
        Else
            For i = 1 To TeamList.Count
                RatePlayers(TeamList(i).TeamID, TeamList(i).TeamID)
            Next i
        End If

        ' Class ranking runs last, after prestige and player ratings have been updated.
        RankClasses()

    End Sub

    ''' <summary>
    ''' Each player's GPA moves up or down by a random number of tenths. The direction is decided by
    ''' a percentage roll, and the size of the step depends on the school's academic tier and the
    ''' player's seniority.
    ''' </summary>
    Private Sub CheckGrades()

        Dim lstImp As New List(Of insertParameterSQLite)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Adjust As Integer
        Dim highBound As Integer
        Dim lowBound As Integer
        Dim workEthic As Integer
        Dim severity As Integer
        Dim adjInjury As Integer
        Dim sSQL As String
        Dim msg As String

        For i = 1 To TeamList.Count

            ' The academic tier sets three values: the maximum rise, the maximum drop, and a bonus
            ' added to the chance of rising. Lower Academics gives a larger bonus (5 up to 65) and
            ' a smaller possible drop (4 down to 1). The maximum rise is 2 only for Academics of
            ' 10 or more and 3 otherwise.
            If TeamList(i).Academics >= 10 Then
                highBound = 2
                lowBound = 4
                workEthic = 5
            ElseIf TeamList(i).Academics >= 7 Then
                highBound = 3
                lowBound = 4
                workEthic = 15
            ElseIf TeamList(i).Academics >= 4 Then
                highBound = 3
                lowBound = 3
                workEthic = 25
            ElseIf TeamList(i).Academics >= 2 Then
                highBound = 3
                lowBound = 2
                workEthic = 40
            Else
                highBound = 3
                lowBound = 1
                workEthic = 65
            End If

            For j = 1 To TeamList(i).NumPlayers

                With PlayerList(TeamList(i).GetCurrentPlayers(j))

                    ' A player still carrying code 55 from an earlier check is cleared here. They
                    ' then get adjInjury 10, which adds 10 to the rise chance and 1 to the rise
                    ' size (10 / 10). If the GPA is still too low further down, the flag is set
                    ' again.
                    If .InjuryID = 55 Then
                        adjInjury = 10
                        .InjuryID = 0
                        .TimeInjured = 0
                        .InjuryLength = 0
                        .DayInjured = 0
                    Else
                        adjInjury = 0
                    End If

                    ' k counts a used redshirt as an extra year. When k is above 2, both bounds
                    ' are halved with Int before adding 1. For example, a maximum rise of 3
                    ' becomes Int(1.5) + 1 = 2.
                    k = .Experience
                    If .RedshirtUsed Then k = k + 1

                    ' The chance of a non-negative change is the player's WorkEthic plus the tier
                    ' bonus plus adjInjury, out of 100. For example, WorkEthic 50 at Academics 5
                    ' gives 50 + 25 = 75 percent. A sum of 100 or more always succeeds.
                    If RandomRange(1, 100) <= .WorkEthic + workEthic + adjInjury Then
                        If k > 2 Then
                            Adjust = Int(highBound / 2) + 1 + adjInjury / 10
                        Else
                            ' A player with k of 2 or less at a tier with a maximum rise of 3 gets
                            ' Adjust 4. With the code 55 bonus it becomes 5.
                            Adjust = highBound + 1 + adjInjury / 10
                        End If
                    Else
                        If k > 2 Then
                            Adjust = Int(lowBound / 2) + 1
                        Else
                            Adjust = lowBound + 1
                        End If
                        ' A failed roll turns the drop bound negative. For example, a maximum drop
                        ' of 3 with k of 2 or less becomes -4.
                        Adjust = Adjust * -1
                    End If

                    ' RandomRange is given the lower value first in both branches. A negative
                    ' Adjust picks a value between Adjust and 0; a positive one picks between 0
                    ' and Adjust.
                    If Adjust < 0 Then Adjust = RandomRange(Adjust, 0) Else Adjust = RandomRange(0, Adjust)
                    ' Adjust is in tenths of a grade point, and the result is clamped to the 1.5
                    ' to 4.0 range. For example, 2.3 with Adjust -4 becomes 1.9.
                    .GPA = .GPA + (Adjust / 10)
                    If .GPA < 1.5 Then
                        .GPA = 1.5
                    ElseIf .GPA > 4 Then
                        .GPA = 4.0
                    End If
                    ' At 1.99 or below the player is flagged with code 55 and fixed time values.
                    ' This is the same code the start of this loop clears on the next pass.
                    If .GPA <= 1.99 Then
                        .InjuryID = 55
                        .TimeInjured = 238
                        .InjuryLength = 238
                        .DayInjured = 365
                        ' A new parameter list is built for each insert. The transaction row is
                        ' written to the game database with TeamID 0.
                        lstImp = New List(Of insertParameterSQLite)
                        ' Inside the With block, the player fields are read through the full
                        ' PlayerList lookup; it resolves to the same player as the With target.
                        lstImp.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList(TeamList(i).GetCurrentPlayers(j)).UniquePID})
                        lstImp.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList(TeamList(i).GetCurrentPlayers(j)).GetFirstName & " " & PlayerList(TeamList(i).GetCurrentPlayers(j)).GetLastName})
                        lstImp.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                        lstImp.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                        lstImp.Add(New insertParameterSQLite With {.name = "@Transaction", .value = "Declared academically ineligible on " & ConvertDate(League.GameDate)})
                        lstImp.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
                        sSQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                        g_gameDB.preparedInsert(sSQL, lstImp)

                        ' Emails go only to human-owned teams and only for players whose Declaring
                        ' flag is not set. Each of the team's four coach slots that holds a human
                        ' coach gets its own copy.
                        If TeamList(i).HumanOwned And Not .Declaring Then
                            ' k is reused as the coach slot counter. This does not disturb the
                            ' grade logic, because k is reassigned from Experience for every
                            ' player.
                            For k = 1 To 4
                                If CoachList(TeamList(i).GetCoachID(k)).IsHuman Then
                                    msg = "Coach - I'm sorry to inform you that " & .GetFirstName & " " & .GetLastName & " has failed to maintain a 2.0 GPA and will be academically ineligible for the start of next season. Players can regain eligibility after December 24th.<br><br><br>Athletic Director<br>" & TeamList(i).GetSchoolName
                                    lstImp = New List(Of insertParameterSQLite)
                                    lstImp.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                                    lstImp.Add(New insertParameterSQLite With {.name = "@Subject", .value = PlayerList(TeamList(i).GetCurrentPlayers(j)).GetFirstName & " " & PlayerList(TeamList(i).GetCurrentPlayers(j)).GetLastName})
                                    lstImp.Add(New insertParameterSQLite With {.name = "@Message", .value = msg})
                                    lstImp.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                    lstImp.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList(TeamList(i).GetCoachID(k)).CoachID})
                                    lstImp.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                    lstImp.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                    lstImp.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                    lstImp.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                    lstImp.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(i).GetCoachID(k)).TeamID})
                                    lstImp.Add(New insertParameterSQLite With {.name = "@Type", .value = "ineligble"})
                                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                    ' Each email is written to the owner database selected by that
                                    ' coach's CoachID, not to the game database.
                                    g_ownerDB(CoachList(TeamList(i).GetCoachID(k)).CoachID).preparedInsert(sSQL, lstImp)
                                End If
                            Next k
                        End If

                    End If

                End With

            Next j

        Next i

    End Sub

    ''' <summary>
    ''' For each rostered player, this reads the season totals from CurrentStatsList, using the same
    ''' index used for PlayerList. Each total is compared with entry 10 of the team, conference and
    ''' league season record lists. Only a strictly greater value triggers UpdateTeamRecord, so a
    ''' tie does not count.
    ''' </summary>
    Private Sub CheckForRecords()

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim tVal As Double

        For i = 1 To TeamList.Count

            For j = 1 To TeamList(i).NumPlayers

                ' k is the player's list index. It is passed to UpdateTeamRecord together with the
                ' scope ID and the value.
                k = TeamList(i).GetCurrentPlayers(j)

                With CurrentStatsList(k)

                    tVal = .FGM
                    ' Each statistic is checked at three scopes. Team records are looked up by
                    ' TeamID, conference records by ConferenceID, and league records use ID 0.
                    ' Each scope string passed along is "team", "conf" or "league", always with
                    ' "season".
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("FGM") Then
                        UpdateTeamRecord("FGM", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("FGM") Then
                        UpdateTeamRecord("FGM", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("FGM") Then
                        UpdateTeamRecord("FGM", k, 0, tVal, "season", "league")
                    End If

                    tVal = .FGA
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("FGA") Then
                        UpdateTeamRecord("FGA", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("FGA") Then
                        UpdateTeamRecord("FGA", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("FGA") Then
                        UpdateTeamRecord("FGA", k, 0, tVal, "season", "league")
                    End If

                    tVal = .FTM
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("FTM") Then
                        UpdateTeamRecord("FTM", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("FTM") Then
                        UpdateTeamRecord("FTM", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("FTM") Then
                        UpdateTeamRecord("FTM", k, 0, tVal, "season", "league")
                    End If

                    tVal = .FTA
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("FTA") Then
                        UpdateTeamRecord("FTA", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("FTA") Then
                        UpdateTeamRecord("FTA", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("FTA") Then
                        UpdateTeamRecord("FTA", k, 0, tVal, "season", "league")
                    End If

                    ' The record key "3PM" differs from the field name FG3PM, so keys must match
                    ' the names stored in the record lists rather than the stat fields.
                    tVal = .FG3PM
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("3PM") Then
                        UpdateTeamRecord("3PM", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("3PM") Then
                        UpdateTeamRecord("3PM", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("3PM") Then
                        UpdateTeamRecord("3PM", k, 0, tVal, "season", "league")
                    End If

                    tVal = .FG3PA
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("3PA") Then
                        UpdateTeamRecord("3PA", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("3PA") Then
                        UpdateTeamRecord("3PA", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("3PA") Then
                        UpdateTeamRecord("3PA", k, 0, tVal, "season", "league")
                    End If

                    ' Field goal percentage counts only with more than 225 attempts; otherwise it
                    ' is 0, which cannot beat a record and also avoids dividing by zero. For
                    ' example, 120 of 240 gives 0.5.
                    If .FGA > 225 Then
                        tVal = .FGM / .FGA
                    Else
                        tVal = 0
                    End If
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("FG%") Then
                        UpdateTeamRecord("FG%", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("FG%") Then
                        UpdateTeamRecord("FG%", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("FG%") Then
                        UpdateTeamRecord("FG%", k, 0, tVal, "season", "league")
                    End If

                    ' Free throw percentage needs more than 110 attempts, using the same zero
                    ' fallback as field goals.
                    If .FTA > 110 Then
                        tVal = .FTM / .FTA
                    Else
                        tVal = 0
                    End If
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("FT%") Then
                        UpdateTeamRecord("FT%", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("FT%") Then
                        UpdateTeamRecord("FT%", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("FT%") Then
                        UpdateTeamRecord("FT%", k, 0, tVal, "season", "league")
                    End If

                    ' Three-point percentage also needs more than 110 attempts. Below that, 0 is
                    ' used and no record can be set.
                    If .FG3PA > 110 Then
                        tVal = .FG3PM / .FG3PA
                    Else
                        tVal = 0
                    End If
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("3P%") Then
                        UpdateTeamRecord("3P%", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("3P%") Then
                        UpdateTeamRecord("3P%", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("3P%") Then
                        UpdateTeamRecord("3P%", k, 0, tVal, "season", "league")
                    End If

                    tVal = .Points
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("Points") Then
                        UpdateTeamRecord("Points", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("Points") Then
                        UpdateTeamRecord("Points", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("Points") Then
                        UpdateTeamRecord("Points", k, 0, tVal, "season", "league")
                    End If

                    tVal = .Assists
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("Assists") Then
                        UpdateTeamRecord("Assists", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("Assists") Then
                        UpdateTeamRecord("Assists", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("Assists") Then
                        UpdateTeamRecord("Assists", k, 0, tVal, "season", "league")
                    End If

                    ' Rebounds are the sum of defensive and offensive rebounds, so the record
                    ' compares the combined total.
                    tVal = .DRebs + .ORebs
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("Rebounds") Then
                        UpdateTeamRecord("Rebounds", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("Rebounds") Then
                        UpdateTeamRecord("Rebounds", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("Rebounds") Then
                        UpdateTeamRecord("Rebounds", k, 0, tVal, "season", "league")
                    End If

                    tVal = .Steals
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("Steals") Then
                        UpdateTeamRecord("Steals", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("Steals") Then
                        UpdateTeamRecord("Steals", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("Steals") Then
                        UpdateTeamRecord("Steals", k, 0, tVal, "season", "league")
                    End If

                    tVal = .Blocks
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("Blocks") Then
                        UpdateTeamRecord("Blocks", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("Blocks") Then
                        UpdateTeamRecord("Blocks", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("Blocks") Then
                        UpdateTeamRecord("Blocks", k, 0, tVal, "season", "league")
                    End If

                    ' Double-doubles and triple-doubles are season counts and are compared as
                    ' plain totals, with no minimum threshold.
                    tVal = .DoubleDoubles
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("DoubleDoubles") Then
                        UpdateTeamRecord("DoubleDoubles", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("DoubleDoubles") Then
                        UpdateTeamRecord("DoubleDoubles", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("DoubleDoubles") Then
                        UpdateTeamRecord("DoubleDoubles", k, 0, tVal, "season", "league")
                    End If

                    tVal = .TripleDoubles
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("TripleDoubles") Then
                        UpdateTeamRecord("TripleDoubles", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("TripleDoubles") Then
                        UpdateTeamRecord("TripleDoubles", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("TripleDoubles") Then
                        UpdateTeamRecord("TripleDoubles", k, 0, tVal, "season", "league")
                    End If

                    ' Games played uses the G field. The same three-scope comparison applies, so a
                    ' player who appears in more games than the stored entry sets a games record.
                    tVal = .G
                    If tVal > TeamSeasonRecordList(TeamList(i).TeamID)(10).GetRecordValue("Games") Then
                        UpdateTeamRecord("Games", k, TeamList(i).TeamID, tVal, "season", "team")
                    End If
                    If tVal > ConfSeasonRecordList(TeamList(i).ConferenceID)(10).GetRecordValue("Games") Then
                        UpdateTeamRecord("Games", k, TeamList(i).ConferenceID, tVal, "season", "conf")
                    End If
                    If tVal > LeagueSeasonRecord(10).GetRecordValue("Games") Then
                        UpdateTeamRecord("Games", k, 0, tVal, "season", "league")
                    End If

                End With

            Next j

        Next i

    End Sub

End Class
