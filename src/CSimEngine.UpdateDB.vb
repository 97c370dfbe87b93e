' Writes the outcome of a simulated game into the league's lasting state. UpdateDB adds a
' Champions row through g_gameDB. UpdateTeamStats folds the two-team game data held in mTeam and
' mStats (index 0 and 1) into the season totals in TeamStatsList. PostGameInjury only returns a
' yes/no decision from a player's durability and the league injury slider, and changes nothing.
' AssignInjury and AssignPostGameInjury pick an InjuryList entry, set the injury fields on the
' matching PlayerList entry, and for most injuries add a Transactions row stamped with
' League.GameDate and League.SeasonID.
Imports ElectricUI.Au.DataAccess

Partial Public Class CSimEngine


    'ALL VARAIBLES ARE FOR SHORT-TERM USE ONLY DURING GAME SIMULATION
    '-----------------------------------------------------------------
    'Update in permanent database similar to a league game taking place
    Private Sub UpdateDB(ByVal intWinner As Integer, ByVal intLoser As Integer, ByVal intType As Integer, ByVal intWinScore As Integer, ByVal intLoseScore As Integer)

        'Creates a list of parameters that items are added to
        Dim ListOfParams As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)


        'Insert champion into Champions table
        ListOfParams = New List(Of insertParameterSQLite)

        ' Each parameter is matched by name to a placeholder in the query below. intWinner and
        ' intLoser are indexes into TeamList. ChampID stores the winner's index itself, while the
        ' loser is kept only as a school name. intType is saved unchanged as TournID.
        ListOfParams.Add(New insertParameterSQLite With {
                         .name = "@SeasonID",
                         .value = League.SeasonID
                         })

        ListOfParams.Add(New insertParameterSQLite With {
                                         .name = "@ChampID",
                                         .value = intWinner
                                         })
        ListOfParams.Add(New insertParameterSQLite With {
                         .name = "@ChampSchool",
                         .value = TeamList(intWinner).GetSchoolName
                         })
        ListOfParams.Add(New insertParameterSQLite With {
                         .name = "@ChampMascot",
                         .value = TeamList(intWinner).GetMascotName
                         })
        ListOfParams.Add(New insertParameterSQLite With {
                         .name = "@Loser",
                         .value = TeamList(intLoser).GetSchoolName
                         })
        ListOfParams.Add(New insertParameterSQLite With {
                         .name = "@ChampScore",
                         .value = intWinScore
                         })
        ListOfParams.Add(New insertParameterSQLite With {
                         .name = "@LoserScore",
                         .value = intLoseScore
                         })
        ListOfParams.Add(New insertParameterSQLite With {
                        .name = "@TournID",
                        .value = intType
                        })

        ' The column list and the placeholder list must stay in the same order and use the same
        ' names as the parameters added above. Values are bound as parameters and never joined
        ' into the SQL text.
        Dim strQuery As String = "INSERT INTO Champions (SeasonID, ChampID, ChampSchool, ChampMascot, Loser, ChampScore, LoserScore, " &
                "TournID) VALUES (@SeasonID, @ChampID, @ChampSchool, @ChampMascot, @Loser, @ChampScore, @LoserScore, @TournID)"

        'New way, using list of parameters and only 1 function Insert()
        g_gameDB.preparedInsert(strQuery, ListOfParams, Nothing)

    End Sub

    ''' <summary>
    ''' Adds one game's figures to both teams' season records in TeamStatsList, found through each
    ''' team's TeamID. Each team's box-score totals go into its own Team fields and into the other
    ''' team's Opponent fields, so the two records stay mirror images. Nothing here is guarded, so
    ''' calling it twice for one game counts that game twice.
    ''' </summary>
    Private Sub UpdateTeamStats()

        ' intCounter walks lineup slots and player rows; intCounter2 walks the five lineup
        ' positions or the stat rows of one slot.
        Dim intCounter As Integer
        Dim intCounter2 As Integer
        ' The thirteen accumulators are Long so season-long sums have room. Each holds one
        ' category: x points, y FGA, z FGM, aa FTA, bb FTM, cc three-point attempts, dd
        ' three-point makes, ee assists, ff offensive rebounds, gg defensive rebounds, hh blocks,
        ' ii steals, jj turnovers.
        Dim x As Long
        Dim y As Long
        Dim z As Long
        Dim aa As Long
        Dim bb As Long
        Dim cc As Long
        Dim dd As Long
        Dim ee As Long
        Dim ff As Long
        Dim gg As Long
        Dim hh As Long
        Dim ii As Long
        Dim jj As Long


        ' The stored team name is refreshed from the game data each time this runs.
        TeamStatsList(mTeam(0).TeamID).SetTeamName(mTeam(0).SchoolName)
        TeamStatsList(mTeam(1).TeamID).SetTeamName(mTeam(1).SchoolName)

        ' Each call adds exactly one game played per team.
        TeamStatsList(mTeam(0).TeamID).TeamG += 1
        TeamStatsList(mTeam(1).TeamID).TeamG += 1

        'Update lineup stats
        For intCounter = 1 To 500
            ' A slot is in use when its first player entry is above zero. The season slot is
            ' picked by position and not by matching the five players, so slot intCounter in
            ' TeamStatsList takes this game's combo and then adds this game's numbers to whatever
            ' that slot held before.
            If mTeam(0).LineupCombo(1, intCounter) > 0 Then
                For intCounter2 = 1 To 5
                    TeamStatsList(mTeam(0).TeamID).SetLineupCombo(mTeam(0).LineupCombo(intCounter2, intCounter), intCounter2, intCounter)
                Next intCounter2
                ' Stat row 1 of a slot counts games: it rises by one for each game in which the
                ' slot is used. Rows 2 to 22 then add this game's values row by row.
                TeamStatsList(mTeam(0).TeamID).SetLineupStat(TeamStatsList(mTeam(0).TeamID).GetLineupStat(1, intCounter) + 1, 1, intCounter)
                For intCounter2 = 2 To 22
                    TeamStatsList(mTeam(0).TeamID).SetLineupStat(TeamStatsList(mTeam(0).TeamID).GetLineupStat(intCounter2, intCounter) + mTeam(0).LineupStat(intCounter2, intCounter), intCounter2, intCounter)
                Next
            Else
                ' The first empty slot ends the scan. Setting the counter to 500 makes Next raise
                ' it to 501, which leaves the loop, so slots after a gap are never read.
                intCounter = 500
            End If
        Next

        ' Same lineup merge for the second team, with the same stop-at-first-empty-slot rule.
        For intCounter = 1 To 500
            If mTeam(1).LineupCombo(1, intCounter) > 0 Then
                For intCounter2 = 1 To 5
                    TeamStatsList(mTeam(1).TeamID).SetLineupCombo(mTeam(1).LineupCombo(intCounter2, intCounter), intCounter2, intCounter)
                Next intCounter2
                TeamStatsList(mTeam(1).TeamID).SetLineupStat(TeamStatsList(mTeam(1).TeamID).GetLineupStat(1, intCounter) + 1, 1, intCounter)
                For intCounter2 = 2 To 22
                    TeamStatsList(mTeam(1).TeamID).SetLineupStat(TeamStatsList(mTeam(1).TeamID).GetLineupStat(intCounter2, intCounter) + mTeam(1).LineupStat(intCounter2, intCounter), intCounter2, intCounter)
                Next
            Else
                intCounter = 500
            End If
        Next

        ' The accumulators are zeroed before summing the first team's players.
        x = 0
        y = 0
        z = 0
        aa = 0
        bb = 0
        cc = 0
        dd = 0
        ee = 0
        ff = 0
        gg = 0
        hh = 0
        ii = 0
        jj = 0

        ' Sums rows 1 to NumPlayers of the first team's box score. If NumPlayers is 0, the loop
        ' does not run and zeros are added. For example, three players with 10, 8 and 4 points
        ' give x = 22, which goes into this team's TeamPoints and the other team's OpponentPoints.
        For intCounter = 1 To mTeam(0).NumPlayers
            x += mStats(0, intCounter).Points
            y += mStats(0, intCounter).FGA
            z += mStats(0, intCounter).FGM
            aa += mStats(0, intCounter).FTA
            bb += mStats(0, intCounter).FTM
            cc += mStats(0, intCounter).FGA3
            dd += mStats(0, intCounter).FGM3
            ee += mStats(0, intCounter).Assists
            ff += mStats(0, intCounter).ORebs
            gg += mStats(0, intCounter).DRebs
            hh += mStats(0, intCounter).Blocks
            ii += mStats(0, intCounter).Steals
            jj += mStats(0, intCounter).Turnovers
        Next

        TeamStatsList(mTeam(0).TeamID).TeamPoints += x
        TeamStatsList(mTeam(0).TeamID).TeamFGA += y
        TeamStatsList(mTeam(0).TeamID).TeamFGM += z
        TeamStatsList(mTeam(0).TeamID).TeamFTA += aa
        TeamStatsList(mTeam(0).TeamID).TeamFTM += bb
        TeamStatsList(mTeam(0).TeamID).TeamFG3PA += cc
        TeamStatsList(mTeam(0).TeamID).TeamFG3PM += dd
        TeamStatsList(mTeam(0).TeamID).TeamAssists += ee
        TeamStatsList(mTeam(0).TeamID).TeamOffRebounds += ff
        TeamStatsList(mTeam(0).TeamID).TeamDefRebounds += gg
        TeamStatsList(mTeam(0).TeamID).TeamBlocks += hh
        TeamStatsList(mTeam(0).TeamID).TeamSteals += ii
        TeamStatsList(mTeam(0).TeamID).TeamTurnovers += jj

        ' The first team's totals are also what the second team allowed.
        TeamStatsList(mTeam(1).TeamID).OpponentPoints += x
        TeamStatsList(mTeam(1).TeamID).OpponentFGA += y
        TeamStatsList(mTeam(1).TeamID).OpponentFGM += z
        TeamStatsList(mTeam(1).TeamID).OpponentFTA += aa
        TeamStatsList(mTeam(1).TeamID).OpponentFTM += bb
        TeamStatsList(mTeam(1).TeamID).OpponentFG3PA += cc
        TeamStatsList(mTeam(1).TeamID).OpponentFG3PM += dd
        TeamStatsList(mTeam(1).TeamID).OpponentAssists += ee
        TeamStatsList(mTeam(1).TeamID).OpponentOffRebounds += ff
        TeamStatsList(mTeam(1).TeamID).OpponentDefRebounds += gg
        TeamStatsList(mTeam(1).TeamID).OpponentBlocks += hh
        TeamStatsList(mTeam(1).TeamID).OpponentSteals += ii
        TeamStatsList(mTeam(1).TeamID).OpponentTurnovers += jj

        ' The second reset is needed because the same variables are reused. Without it, the second
        ' team's totals would include the first team's.
        x = 0
        y = 0
        z = 0
        aa = 0
        bb = 0
        cc = 0
        dd = 0
        ee = 0
        ff = 0
        gg = 0
        hh = 0
        ii = 0
        jj = 0

        ' Sums the second team's box score the same way, using index 1 of mStats.
        For intCounter = 1 To mTeam(1).NumPlayers
            x += mStats(1, intCounter).Points
            y += mStats(1, intCounter).FGA
            z += mStats(1, intCounter).FGM
            aa += mStats(1, intCounter).FTA
            bb += mStats(1, intCounter).FTM
            cc += mStats(1, intCounter).FGA3
            dd += mStats(1, intCounter).FGM3
            ee += mStats(1, intCounter).Assists
            ff += mStats(1, intCounter).ORebs
            gg += mStats(1, intCounter).DRebs
            hh += mStats(1, intCounter).Blocks
            ii += mStats(1, intCounter).Steals
            jj += mStats(1, intCounter).Turnovers
        Next

        TeamStatsList(mTeam(1).TeamID).TeamPoints += x
        TeamStatsList(mTeam(1).TeamID).TeamFGA += y
        TeamStatsList(mTeam(1).TeamID).TeamFGM += z
        TeamStatsList(mTeam(1).TeamID).TeamFTA += aa
        TeamStatsList(mTeam(1).TeamID).TeamFTM += bb
        TeamStatsList(mTeam(1).TeamID).TeamFG3PA += cc
        TeamStatsList(mTeam(1).TeamID).TeamFG3PM += dd
        TeamStatsList(mTeam(1).TeamID).TeamAssists += ee
        TeamStatsList(mTeam(1).TeamID).TeamOffRebounds += ff
        TeamStatsList(mTeam(1).TeamID).TeamDefRebounds += gg
        TeamStatsList(mTeam(1).TeamID).TeamBlocks += hh
        TeamStatsList(mTeam(1).TeamID).TeamSteals += ii
        TeamStatsList(mTeam(1).TeamID).TeamTurnovers += jj

        ' The second team's totals also count as allowed by the first team, which completes the
        ' mirror.
        TeamStatsList(mTeam(0).TeamID).OpponentPoints += x
        TeamStatsList(mTeam(0).TeamID).OpponentFGA += y
        TeamStatsList(mTeam(0).TeamID).OpponentFGM += z
        TeamStatsList(mTeam(0).TeamID).OpponentFTA += aa
        TeamStatsList(mTeam(0).TeamID).OpponentFTM += bb
        TeamStatsList(mTeam(0).TeamID).OpponentFG3PA += cc
        TeamStatsList(mTeam(0).TeamID).OpponentFG3PM += dd
        TeamStatsList(mTeam(0).TeamID).OpponentAssists += ee
        TeamStatsList(mTeam(0).TeamID).OpponentOffRebounds += ff
        TeamStatsList(mTeam(0).TeamID).OpponentDefRebounds += gg
        TeamStatsList(mTeam(0).TeamID).OpponentBlocks += hh
        TeamStatsList(mTeam(0).TeamID).OpponentSteals += ii
        TeamStatsList(mTeam(0).TeamID).OpponentTurnovers += jj

    End Sub

    ''' <summary>
    ''' Handles an injury during play. A healthy player (TimeInjured at or below zero) gets a new
    ''' injury drawn from InjuryList entries 21 to 54. A player who is already hurt gets an
    ''' aggravation of the stored InjuryID instead.
    ''' </summary>
    Private Sub AssignInjury(ByVal InjuredTeam As Integer, ByVal InjuredPlayer As Integer)

        Dim intInjuryPtr As Integer
        Dim intInjuryRnd As Integer
        Dim intInjuryLength As Integer
        Dim intMaxTime As Integer
        Dim strInjuryType As String


        Dim ListOfParams As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)

        If PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured <= 0 Then
            ' A roll of 90 or more picks from 51 to 54, 40 to 89 picks from 41 to 50, 5 to 39
            ' picks from 31 to 40, and below 5 picks from 21 to 30. The pointer therefore always
            ' lands at 21 or higher in this branch.
            intInjuryRnd = RandomRange(1, 100)

            If intInjuryRnd >= 90 Then
                intInjuryPtr = RandomRange(51, 54)  'Tough Injuries
            ElseIf intInjuryRnd >= 40 Then
                intInjuryPtr = RandomRange(41, 50)  'Normal Injuries
            ElseIf intInjuryRnd >= 5 Then
                intInjuryPtr = RandomRange(31, 40)  'Insignificant Injuries
            Else
                intInjuryPtr = RandomRange(21, 30)   'Sit Out Injuries
            End If

            strInjuryType = InjuryList(intInjuryPtr).InjuryCode
            ' The length is based on half the entry's MaxTime, rounded down by Int, plus one, and
            ' the roll is then added to that base. For example, MaxTime 10 gives a base of
            ' Int(5)+1 = 6, and RandomRange(1, 6) + 6 lands between 7 and 12 if both ends are
            ' included. MaxTime 7 gives Int(3.5)+1 = 4 and a length of 5 to 8.
            intMaxTime = CInt(Int(InjuryList(intInjuryPtr).MaxTime / 2) + 1)
            intInjuryLength = RandomRange(1, intMaxTime) + intMaxTime

            ' TimeInjured and InjuryLength start equal. InjuryID is kept so that a later
            ' aggravation can re-roll from the same InjuryList entry.
            With PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID)
                .TimeInjured = intInjuryLength
                .InjuryLength = intInjuryLength
                .DayInjured = League.GameDate
                .InjuryID = intInjuryPtr
            End With

            ' Because this branch only draws pointers of 21 or more, every new in-play injury here
            ' is written to Transactions. The row uses TeamID 0 and joins first and last name with
            ' one space.
            If intInjuryPtr > 10 Then
                ListOfParams = New List(Of insertParameterSQLite)

                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@PlayerID",
                                 .value = PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID
                                 })

                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@PlayerName",
                                 .value = PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName
                                 })
                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@Day",
                                 .value = League.GameDate
                                 })
                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@Season",
                                 .value = League.SeasonID
                                 })
                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@Transaction",
                                 .value = "+ Injured with " & InjuryList(intInjuryPtr).GetInjuryName() & " (" & ConvertDate(League.GameDate) & ")"
                                 })
                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@TeamID",
                                 .value = 0
                                 })

                ' Transaction is bracketed because it is an SQL keyword and would otherwise not
                ' parse as a column name.
                Dim strQuery As String = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], " &
                        "TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"

                'New way, using list of parameters and only 1 function Insert()
                g_gameDB.preparedInsert(strQuery, ListOfParams, Nothing)

            End If

        Else
            ' For an aggravation, the length is re-rolled from the player's existing injury entry
            ' with the same formula. TimeInjured only grows, to the new length if that is larger,
            ' and is never added to. InjuryLength, DayInjured and InjuryID stay as they were.
            intInjuryPtr = PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).InjuryID
            strInjuryType = InjuryList(intInjuryPtr).InjuryCode
            intMaxTime = CInt(Int(InjuryList(intInjuryPtr).MaxTime / 2) + 1)
            intInjuryLength = RandomRange(1, intMaxTime) + intMaxTime
            If intInjuryLength > PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured Then PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured = intInjuryLength
            ' The log check uses the stored InjuryID. IDs 1 to 10, which only AssignPostGameInjury
            ' hands out, are aggravated silently with no Transactions row.
            If PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).InjuryID > 10 Then
                ListOfParams = New List(Of insertParameterSQLite)

                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@PlayerID",
                                 .value = PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID
                                 })

                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@PlayerName",
                                 .value = PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName
                                 })
                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@Day",
                                 .value = League.GameDate
                                 })
                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@Season",
                                 .value = League.SeasonID
                                 })
                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@Transaction",
                                 .value = "+ Aggravated injury (" & ConvertDate(League.GameDate) & ")"
                                 })
                ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@TeamID",
                                 .value = 0
                                 })

                Dim strQuery As String = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], " &
                        "TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"

                'New way, using list of parameters and only 1 function Insert()
                g_gameDB.preparedInsert(strQuery, ListOfParams, Nothing)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True when a player gets hurt after the game. Higher Durability gives a larger ratio
    ''' and so a smaller chance, from 550 at 80 or more down to 140 below 20. The result is returned
    ''' by assigning to the function name.
    ''' </summary>
    Public Function PostGameInjury(InjuredTeam As Integer, InjuredPlayer As Integer) As Boolean

        Dim intInjuryRatio As Integer
        Dim intInjuryFactor As Integer

        If mPlayers(InjuredTeam, InjuredPlayer).Durability >= 80 Then
            intInjuryRatio = 550
        ElseIf mPlayers(InjuredTeam, InjuredPlayer).Durability >= 60 And mPlayers(InjuredTeam, InjuredPlayer).Durability < 80 Then
            intInjuryRatio = 450
        ElseIf mPlayers(InjuredTeam, InjuredPlayer).Durability >= 40 And mPlayers(InjuredTeam, InjuredPlayer).Durability < 60 Then
            intInjuryRatio = 270
        ElseIf mPlayers(InjuredTeam, InjuredPlayer).Durability >= 20 And mPlayers(InjuredTeam, InjuredPlayer).Durability < 40 Then
            intInjuryRatio = 200
        Else
            intInjuryRatio = 140
        End If

        'Adjust injury ratio according to injury slider
        If League.InjuryFactor > 0 Then
            ' The slider is read as a percentage that divides the ratio. Ratio 550 at slider 100
            ' stays 550, a draw of 5 or less in 1 to 550. At slider 200 it becomes 275, roughly
            ' doubling the chance. A slider of 0 or below skips the draw and always returns False.
            intInjuryFactor = CInt(Int(intInjuryRatio / (League.InjuryFactor / 100)))
            If RandomRange(1, intInjuryFactor) <= 5 Then
                ' Even on a hit, a player with 60 seconds or less played is never injured.
                If mStats(InjuredTeam, InjuredPlayer).SecondsPlayed > 60 Then
                    PostGameInjury = True
                Else
                    PostGameInjury = False
                End If
            Else
                PostGameInjury = False
            End If
        Else
            PostGameInjury = False
        End If

    End Function

    ''' <summary>
    ''' Applies an injury after the game, drawing from InjuryList entries 1 to 30. Unlike
    ''' AssignInjury, it rolls the injury before checking whether the player is already hurt.
    ''' </summary>
    Private Sub AssignPostGameInjury(ByVal InjuredTeam As Integer, ByVal InjuredPlayer As Integer)

        Dim intInjuryPtr As Integer
        Dim intInjuryRnd As Integer
        Dim intInjuryLength As Integer
        Dim intMaxTime As Integer
        Dim strInjuryType As String
        Dim ListOfParams As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)

        ' A roll above 65 picks from 21 to 30, 16 to 65 picks from 11 to 20, and 15 or below picks
        ' from 1 to 10.
        intInjuryRnd = RandomRange(1, 100)
        If intInjuryRnd > 65 Then
            intInjuryPtr = RandomRange(21, 30)  'Sit Out Injuries
        ElseIf intInjuryRnd > 15 Then
            intInjuryPtr = RandomRange(11, 20)  'Minor Injuries
        Else
            intInjuryPtr = RandomRange(1, 10)   'Major Injuries
        End If

        strInjuryType = InjuryList(intInjuryPtr).InjuryCode
        ' Same length formula as AssignInjury: a base of Int(MaxTime / 2) + 1 plus a roll from 1
        ' to that base.
        intMaxTime = CInt(Int(InjuryList(intInjuryPtr).MaxTime / 2) + 1)
        intInjuryLength = RandomRange(1, intMaxTime) + intMaxTime

        With PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID)
            ' A healthy player takes the freshly rolled injury in full. Pointers 1 to 10 are
            ' recorded on the player but are not written to Transactions.
            If .TimeInjured <= 0 Then
                .TimeInjured = intInjuryLength
                .InjuryLength = intInjuryLength
                .DayInjured = League.GameDate
                .InjuryID = intInjuryPtr
                If intInjuryPtr > 10 Then
                    ListOfParams = New List(Of insertParameterSQLite)

                    ListOfParams.Add(New insertParameterSQLite With {
                                 .name = "@PlayerID",
                                 .value = PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID
                                 })

                    ListOfParams.Add(New insertParameterSQLite With {
                                     .name = "@PlayerName",
                                     .value = PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName
                                     })
                    ListOfParams.Add(New insertParameterSQLite With {
                                     .name = "@Day",
                                     .value = League.GameDate
                                     })
                    ListOfParams.Add(New insertParameterSQLite With {
                                     .name = "@Season",
                                     .value = League.SeasonID
                                     })
                    ListOfParams.Add(New insertParameterSQLite With {
                                     .name = "@Transaction",
                                     .value = "+ Injured with " & InjuryList(intInjuryPtr).GetInjuryName() & " (" & ConvertDate(League.GameDate) & ")"
                                     })
                    ListOfParams.Add(New insertParameterSQLite With {
                                     .name = "@TeamID",
                                     .value = 0
                                     })

                    Dim strQuery As String = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], " &
                            "TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"

                    'New way, using list of parameters and only 1 function Insert()
                    g_gameDB.preparedInsert(strQuery, ListOfParams, Nothing)

                End If
            Else
                ' For a player who is already hurt, the new length is added to the remaining time
                ' rather than compared with it. For example, 4 days left and a roll of 9 gives 13.
                ' InjuryID is left unchanged.
                PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured = PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured + intInjuryLength
                ' Whether this is logged depends on the existing InjuryID, not on the newly rolled
                ' pointer, which is otherwise discarded in this branch.
                If PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).InjuryID > 10 Then
                    ListOfParams = New List(Of insertParameterSQLite)

                    ListOfParams.Add(New insertParameterSQLite With {
                                     .name = "@PlayerID",
                                     .value = PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID
                                     })
                    ListOfParams.Add(New insertParameterSQLite With {
                                     .name = "@PlayerName",
                                     .value = PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName
                                     })
                    ListOfParams.Add(New insertParameterSQLite With {
                                     .name = "@Day",
                                     .value = League.GameDate
                                     })
                    ListOfParams.Add(New insertParameterSQLite With {
                                     .name = "@Season",
                                     .value = League.SeasonID
                                     })
                    ListOfParams.Add(New insertParameterSQLite With {
                                     .name = "@Transaction",
                                     .value = "+ Aggravated injury (" & ConvertDate(League.GameDate) & ")"
                                     })
                    ListOfParams.Add(New insertParameterSQLite With {
                                     .name = "@TeamID",
                                     .value = 0
                                     })

                    ' Same Transactions insert as the other branches; only the transaction text
                    ' differs.
                    Dim strQuery As String = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], " &
                        "TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"

                    'New way, using list of parameters and only 1 function Insert()
                    g_gameDB.preparedInsert(strQuery, ListOfParams, Nothing)
                End If
            End If
        End With

    End Sub


End Class
