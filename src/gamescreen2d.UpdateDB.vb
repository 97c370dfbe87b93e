' Records a finished game's results and applies player injuries for the game screen, using the
' shared PlayerList, InjuryList, TeamList, TeamStatsList and League state. UpdateDB writes one
' Champions row through g_gameDB.preparedInsert. UpdateTeamStats adds the game's lineup data from
' mTeam and its box score from mStats into the season TeamStatsList. Each side's totals are
' credited both to its own Team fields and to the other side's Opponent fields. PostGameInjury
' only decides, from durability and League.InjuryFactor, whether a player is hurt and changes
' nothing; AssignPostGameInjury and AssignInjury then set the injury, and each can log a
' Transactions row.
Imports ElectricUI.Animations

Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Inserts one Champions row for the current season. intWinner and intLoser index TeamList to
    ''' fetch names, so both must be valid team indexes. The winner is stored by ID, school and
    ''' mascot, but the loser only by school name. intType is stored as TournID.
    ''' </summary>
    Private Sub UpdateDB(ByVal intWinner As Integer, ByVal intLoser As Integer, ByVal intType As Integer, ByVal intWinScore As Integer, ByVal intLoseScore As Integer)
        Dim parameters As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim insertSQL As String

        'make insert command
        parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
            .name = "@SeasonID",
            .value = (League.SeasonID)
        })

        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
            .name = "@ChampID",
            .value = (intWinner)
        })

        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
            .name = "@ChampSchool",
            .value = (TeamList.Item(intWinner).GetSchoolName)
        })

        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
            .name = "@ChampMascot",
            .value = (TeamList.Item(intWinner).GetMascotName)
        })

        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
            .name = "@Loser",
            .value = (TeamList.Item(intLoser).GetSchoolName)
        })

        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
            .name = "@ChampScore",
            .value = (intWinScore)
        })

        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
            .name = "@LoserScore",
            .value = (intLoseScore)
        })

        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
            .name = "@TournID",
            .value = (intType)
        })

        ' Values are bound by the @ names, so each placeholder here must match one of the
        ' parameter names added above; the order in which parameters were added does not matter.
        insertSQL = "INSERT INTO Champions (SeasonID, ChampID, ChampSchool, ChampMascot, Loser, ChampScore, LoserScore, TournID) VALUES (@SeasonID, @ChampID, @ChampSchool, @ChampMascot, @Loser, @ChampScore, @LoserScore, @TournID)"
        g_gameDB.preparedInsert(insertSQL, parameters, Nothing)
    End Sub

    ''' <summary>
    ''' Adds one game's results to both teams' season records in TeamStatsList, which is indexed by
    ''' each mTeam entry's TeamID. Nothing here guards against a repeat call, so each call counts as
    ''' one more game played and adds the box score again.
    ''' </summary>
    Private Sub UpdateTeamStats()
        Dim i As Integer
        Dim p As Integer

        Dim TotalPts As Long
        Dim TotalFGA As Long
        Dim TotalFGM As Long
        Dim TotalFTA As Long
        Dim TotalFTM As Long
        Dim TotalFGA3 As Long
        Dim TotalFGM3 As Long
        Dim TotalAssists As Long
        Dim TotalORebs As Long
        Dim TotalDRebs As Long
        Dim TotalBlocks As Long
        Dim TotalSteals As Long
        Dim TotalTOvers As Long

        'score totals
        TeamStatsList.Item(mTeam(0).TeamID).SetTeamName(mTeam(0).SchoolName)
        TeamStatsList.Item(mTeam(1).TeamID).SetTeamName(mTeam(1).SchoolName)

        ' Games played goes up by exactly one per call for each side.
        TeamStatsList.Item(mTeam(0).TeamID).TeamG += 1
        TeamStatsList.Item(mTeam(1).TeamID).TeamG += 1

        'lineup stats
        For i = 1 To 500
            ' Lineup slots are read from slot 1 upward, and the first slot whose first player
            ' entry is 0 ends the scan. Setting i to 500 lets Next move it to 501 and leave the
            ' loop. This means used slots must be packed from slot 1; a filled slot after an empty
            ' one is never read. For example, with slots 1 to 3 filled, slot 4 stops the scan.
            If mTeam(0).LineupCombo(1, i) > 0 Then
                'assign lineup stats
                For p = 1 To 5
                    ' The season slot i gets this game's slot i players. Stats are added by slot
                    ' number, so slot i must stand for the same five-player unit in the game data
                    ' and in the season record.
                    TeamStatsList.Item(mTeam(0).TeamID).SetLineupCombo(mTeam(0).LineupCombo(p, i), p, i)
                Next

                ' Stat 1 of a slot goes up by one per game the slot is used rather than taking the
                ' game value. Stats 2 to 22 are then summed from the game's LineupStat.
                TeamStatsList.Item(mTeam(0).TeamID).SetLineupStat((TeamStatsList.Item(mTeam(0).TeamID).GetLineupStat(1, i) + 1), 1, i)
                For p = 2 To 22
                    TeamStatsList.Item(mTeam(0).TeamID).SetLineupStat((TeamStatsList.Item(mTeam(0).TeamID).GetLineupStat(p, i) + mTeam(0).LineupStat(p, i)), p, i)
                Next
            Else
                'skip
                i = 500
            End If
        Next
        ' Same slot scan and accumulation for the second team, with the same packed-from-slot-1
        ' rule.
        For i = 1 To 500
            If mTeam(1).LineupCombo(1, i) > 0 Then
                'assign lineup stats
                For p = 1 To 5
                    TeamStatsList.Item(mTeam(1).TeamID).SetLineupCombo(mTeam(1).LineupCombo(p, i), p, i)
                Next

                TeamStatsList.Item(mTeam(1).TeamID).SetLineupStat((TeamStatsList.Item(mTeam(1).TeamID).GetLineupStat(1, i) + 1), 1, i)
                For p = 2 To 22
                    TeamStatsList.Item(mTeam(1).TeamID).SetLineupStat((TeamStatsList.Item(mTeam(1).TeamID).GetLineupStat(p, i) + mTeam(1).LineupStat(p, i)), p, i)
                Next
            Else
                'skip
                i = 500
            End If
        Next

        'stat totals
        TotalPts = 0
        TotalFGA = 0
        TotalFGM = 0
        TotalFTA = 0
        TotalFTM = 0
        TotalFGA3 = 0
        TotalFGM3 = 0
        TotalAssists = 0
        TotalORebs = 0
        TotalDRebs = 0
        TotalBlocks = 0
        TotalSteals = 0
        TotalTOvers = 0
        ' Sums team 0's box score over players 1 to NumPlayers. Index 0 of mStats is never read.
        ' Long totals are used so sums of the per-player values cannot overflow an Integer.
        For i = 1 To mTeam(0).NumPlayers
            TotalPts += mStats(0, i).Points
            TotalFGA += mStats(0, i).FGA
            TotalFGM += mStats(0, i).FGM
            TotalFTA += mStats(0, i).FTA
            TotalFTM += mStats(0, i).FTM
            TotalFGA3 += mStats(0, i).FGA3
            TotalFGM3 += mStats(0, i).FGM3
            TotalAssists += mStats(0, i).Assists
            TotalORebs += mStats(0, i).ORebs
            TotalDRebs += mStats(0, i).DRebs
            TotalBlocks += mStats(0, i).Blocks
            TotalSteals += mStats(0, i).Steals
            TotalTOvers += mStats(0, i).Turnovers
        Next
        ' Team 0's own totals go into its Team fields.
        TeamStatsList.Item(mTeam(0).TeamID).TeamPoints += TotalPts
        TeamStatsList.Item(mTeam(0).TeamID).TeamFGA += TotalFGA
        TeamStatsList.Item(mTeam(0).TeamID).TeamFGM += TotalFGM
        TeamStatsList.Item(mTeam(0).TeamID).TeamFTA += TotalFTA
        TeamStatsList.Item(mTeam(0).TeamID).TeamFTM += TotalFTM
        TeamStatsList.Item(mTeam(0).TeamID).TeamFG3PA += TotalFGA3
        TeamStatsList.Item(mTeam(0).TeamID).TeamFG3PM += TotalFGM3
        TeamStatsList.Item(mTeam(0).TeamID).TeamAssists += TotalAssists
        TeamStatsList.Item(mTeam(0).TeamID).TeamOffRebounds += TotalORebs
        TeamStatsList.Item(mTeam(0).TeamID).TeamDefRebounds += TotalDRebs
        TeamStatsList.Item(mTeam(0).TeamID).TeamBlocks += TotalBlocks
        TeamStatsList.Item(mTeam(0).TeamID).TeamSteals += TotalSteals
        TeamStatsList.Item(mTeam(0).TeamID).TeamTurnovers += TotalTOvers

        ' The same sums go into team 1's Opponent fields, so one team's allowed stats mirror the
        ' other's. For example, if team 0 scores 72, team 0 TeamPoints and team 1 OpponentPoints
        ' both rise by 72.
        TeamStatsList.Item(mTeam(1).TeamID).OpponentPoints += TotalPts
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFGA += TotalFGA
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFGM += TotalFGM
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFTA += TotalFTA
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFTM += TotalFTM
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFG3PA += TotalFGA3
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFG3PM += TotalFGM3
        TeamStatsList.Item(mTeam(1).TeamID).OpponentAssists += TotalAssists
        TeamStatsList.Item(mTeam(1).TeamID).OpponentOffRebounds += TotalORebs
        TeamStatsList.Item(mTeam(1).TeamID).OpponentDefRebounds += TotalDRebs
        TeamStatsList.Item(mTeam(1).TeamID).OpponentBlocks += TotalBlocks
        TeamStatsList.Item(mTeam(1).TeamID).OpponentSteals += TotalSteals
        TeamStatsList.Item(mTeam(1).TeamID).OpponentTurnovers += TotalTOvers

        ' The reset is needed before team 1's pass; without it, team 1's totals and team 0's
        ' Opponent fields would also include team 0's numbers.
        TotalPts = 0
        TotalFGA = 0
        TotalFGM = 0
        TotalFTA = 0
        TotalFTM = 0
        TotalFGA3 = 0
        TotalFGM3 = 0
        TotalAssists = 0
        TotalORebs = 0
        TotalDRebs = 0
        TotalBlocks = 0
        TotalSteals = 0
        TotalTOvers = 0
        For i = 1 To mTeam(1).NumPlayers
            TotalPts += mStats(1, i).Points
            TotalFGA += mStats(1, i).FGA
            TotalFGM += mStats(1, i).FGM
            TotalFTA += mStats(1, i).FTA
            TotalFTM += mStats(1, i).FTM
            TotalFGA3 += mStats(1, i).FGA3
            TotalFGM3 += mStats(1, i).FGM3
            TotalAssists += mStats(1, i).Assists
            TotalORebs += mStats(1, i).ORebs
            TotalDRebs += mStats(1, i).DRebs
            TotalBlocks += mStats(1, i).Blocks
            TotalSteals += mStats(1, i).Steals
            TotalTOvers += mStats(1, i).Turnovers
        Next
        TeamStatsList.Item(mTeam(1).TeamID).TeamPoints += TotalPts
        TeamStatsList.Item(mTeam(1).TeamID).TeamFGA += TotalFGA
        TeamStatsList.Item(mTeam(1).TeamID).TeamFGM += TotalFGM
        TeamStatsList.Item(mTeam(1).TeamID).TeamFTA += TotalFTA
        TeamStatsList.Item(mTeam(1).TeamID).TeamFTM += TotalFTM
        TeamStatsList.Item(mTeam(1).TeamID).TeamFG3PA += TotalFGA3
        TeamStatsList.Item(mTeam(1).TeamID).TeamFG3PM += TotalFGM3
        TeamStatsList.Item(mTeam(1).TeamID).TeamAssists += TotalAssists
        TeamStatsList.Item(mTeam(1).TeamID).TeamOffRebounds += TotalORebs
        TeamStatsList.Item(mTeam(1).TeamID).TeamDefRebounds += TotalDRebs
        TeamStatsList.Item(mTeam(1).TeamID).TeamBlocks += TotalBlocks
        TeamStatsList.Item(mTeam(1).TeamID).TeamSteals += TotalSteals
        TeamStatsList.Item(mTeam(1).TeamID).TeamTurnovers += TotalTOvers

        TeamStatsList.Item(mTeam(0).TeamID).OpponentPoints += TotalPts
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFGA += TotalFGA
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFGM += TotalFGM
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFTA += TotalFTA
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFTM += TotalFTM
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFG3PA += TotalFGA3
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFG3PM += TotalFGM3
        TeamStatsList.Item(mTeam(0).TeamID).OpponentAssists += TotalAssists
        TeamStatsList.Item(mTeam(0).TeamID).OpponentOffRebounds += TotalORebs
        TeamStatsList.Item(mTeam(0).TeamID).OpponentDefRebounds += TotalDRebs
        TeamStatsList.Item(mTeam(0).TeamID).OpponentBlocks += TotalBlocks
        TeamStatsList.Item(mTeam(0).TeamID).OpponentSteals += TotalSteals
        TeamStatsList.Item(mTeam(0).TeamID).OpponentTurnovers += TotalTOvers
    End Sub

    ''' <summary>
    ''' Gives a player a new injury from ids 21 to 54, or worsens an existing one. The player is
    ''' found through mPlayers(InjuredTeam, InjuredPlayer).PlayerID into PlayerList. A TimeInjured
    ''' of 0 or less counts as healthy.
    ''' </summary>
    Private Sub AssignInjury(ByVal InjuredTeam As Integer, ByVal InjuredPlayer As Integer)
        'randomly assign injury
        Dim IntPlayerInjury As Integer
        Dim intInjuryCode As Integer
        Dim intReverse As Integer
        Dim intTime As Integer
        Dim injuryinsertsql As String

        Dim parameters As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        If PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured <= 0 Then
            ' Weighted pick of the injury id. A roll of 90 or more picks 51 to 54, 40 to 89 picks
            ' 41 to 50, 5 to 39 picks 31 to 40, and anything lower picks 21 to 30, so higher rolls
            ' give higher ids.
            intReverse = RandomRange(1, 100)
            If intReverse >= 90 Then
                IntPlayerInjury = RandomRange(51, 54)
            ElseIf intReverse >= 40 Then
                IntPlayerInjury = RandomRange(41, 50)
            ElseIf intReverse >= 5 Then
                IntPlayerInjury = RandomRange(31, 40)
            Else
                IntPlayerInjury = RandomRange(21, 30)
            End If
            intInjuryCode = InjuryList.Item(IntPlayerInjury).InjuryCode

            'figure out length of injury
            intTime = Int(InjuryList.Item(IntPlayerInjury).MaxTime / 2) + 1
            ' The length is a base of half of MaxTime, rounded down, plus one, and then a random
            ' amount from 1 to that base is added. With MaxTime 10 the base is Int(5)+1 = 6, and a
            ' roll of 4 gives 10. With MaxTime 7 the base is Int(3.5)+1 = 4.
            intTime = (RandomRange(1, intTime) + intTime)

            'assign injury
            With PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID)
                ' For a new injury, the remaining time and the stored full length start equal, and
                ' DayInjured takes the current game date.
                .TimeInjured = intTime
                .InjuryLength = intTime
                .DayInjured = League.GameDate
                .InjuryID = IntPlayerInjury
            End With
            ' Only ids above 10 write a transaction. Every id drawn in this method is 21 or
            ' higher, so a new injury here always writes one.
            If IntPlayerInjury > 10 Then
                'add transaction
                parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                   .name = "@PlayerID",
                   .value = (PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID)
               })

                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                    .name = "@PlayerName",
                    .value = (PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName)
                })

                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                    .name = "@Day",
                    .value = (League.GameDate)
                })

                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                    .name = "@Season",
                    .value = (League.SeasonID)
                })

                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                    .name = "@Transaction",
                    .value = ("+ Injured with " & InjuryList.Item(IntPlayerInjury).GetInjuryName & " (" & ConvertDate(League.GameDate) & ")")
                })

                ' These injury rows are stored with TeamID 0.
                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                    .name = "@TeamID",
                    .value = (0)
                })

                ' Transaction is bracketed because it is a reserved word in SQLite.
                injuryinsertsql = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                g_gameDB.preparedInsert(injuryinsertsql, parameters, Nothing)
            End If
        Else
            'aggravated old injury, update time
            IntPlayerInjury = PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).InjuryID
            intInjuryCode = InjuryList.Item(IntPlayerInjury).InjuryCode

            'figure out length of injury
            intTime = Int(InjuryList.Item(IntPlayerInjury).MaxTime / 2) + 1
            intTime = (RandomRange(1, intTime) + intTime)
            ' An aggravation keeps the old InjuryID and rolls a fresh length from that injury's
            ' MaxTime. The remaining time is only raised, never cut. For example, with 8 days
            ' left, a roll of 6 leaves 8 and a roll of 11 sets 11. InjuryLength and DayInjured
            ' stay as they were.
            If intTime > PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured Then
                PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured = intTime
            End If

            ' This check uses the stored InjuryID. If the earlier injury had an id of 10 or less,
            ' as AssignPostGameInjury can give, no aggravation row is written.
            If PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).InjuryID > 10 Then
                parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                   .name = "@PlayerID",
                   .value = (PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID)
               })

                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                    .name = "@PlayerName",
                    .value = (PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName)
                })

                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                    .name = "@Day",
                    .value = (League.GameDate)
                })

                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                    .name = "@Season",
                    .value = (League.SeasonID)
                })

                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                    .name = "@Transaction",
                    .value = ("+ Aggravated injury (" & ConvertDate(League.GameDate) & ")")
                })

                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                    .name = "@TeamID",
                    .value = (0)
                })

                injuryinsertsql = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                g_gameDB.preparedInsert(injuryinsertsql, parameters, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when a post-game injury should be applied and changes no state. A more durable
    ''' player gets a larger range for a single roll, and a roll of 5 or less means an injury. The
    ''' bands are: 80 and up gives 550, 60 to 79 gives 450, 40 to 59 gives 270, 20 to 39 gives 200,
    ''' and below 20 gives 140.
    ''' </summary>
    Public Function PostGameInjury(ByVal InjuredTeam As Integer, ByVal InjuredPlayer As Integer) As Boolean
        Dim blnAssignInjury As Boolean
        Dim intReverse As Integer

        'determine injury probability
        If mPlayers(InjuredTeam, InjuredPlayer).Durability >= 80 Then
            intReverse = 550
        ElseIf mPlayers(InjuredTeam, InjuredPlayer).Durability >= 60 And mPlayers(InjuredTeam, InjuredPlayer).Durability < 80 Then
            intReverse = 450
        ElseIf mPlayers(InjuredTeam, InjuredPlayer).Durability >= 40 And mPlayers(InjuredTeam, InjuredPlayer).Durability < 60 Then
            intReverse = 270
        ElseIf mPlayers(InjuredTeam, InjuredPlayer).Durability >= 20 And mPlayers(InjuredTeam, InjuredPlayer).Durability < 40 Then
            intReverse = 200
        Else
            intReverse = 140
        End If

        'adjust injury probability by user setting
        If League.InjuryFactor > 0 Then
            ' The factor is read as a percentage, with Int truncating the result. For example,
            ' with durability 65 and factor 150, 450 / 1.5 = 300, so a roll from 1 to 300 must
            ' land on 5 or less. A factor of 200 halves the range and makes injuries twice as
            ' likely.
            intReverse = Int(intReverse / (League.InjuryFactor / 100))
            If RandomRange(1, intReverse) <= 5 Then
                ' Even after a hit, the player must have played more than 60 seconds this game to
                ' be injured.
                If mStats(InjuredTeam, InjuredPlayer).SecondsPlayed > 60 Then
                    blnAssignInjury = True
                Else
                    'old stat line from last BS update, reset
                    blnAssignInjury = False
                End If
            Else
                blnAssignInjury = False
            End If
        Else
            blnAssignInjury = False
        End If

        PostGameInjury = blnAssignInjury
    End Function

    ''' <summary>
    ''' Applies a post-game injury from the lower ids 1 to 30. A roll above 65 picks 21 to 30, 16 to
    ''' 65 picks 11 to 20, and 15 or below picks 1 to 10. The length uses the same half-of-MaxTime
    ''' formula as AssignInjury, but it is rolled before the player's current state is checked.
    ''' </summary>
    Private Sub AssignPostGameInjury(ByVal InjuredTeam As Integer, ByVal InjuredPlayer As Integer)
        'randomly assign injury
        Dim IntPlayerInjury As Integer
        Dim intInjuryCode As Integer
        Dim intReverse As Integer
        Dim intTime As Integer
        Dim injuryinsertsql As String

        Dim parameters As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        intReverse = RandomRange(1, 100)
        If intReverse > 65 Then
            IntPlayerInjury = RandomRange(21, 30)
        ElseIf intReverse > 15 Then
            IntPlayerInjury = RandomRange(11, 20)
        Else
            IntPlayerInjury = RandomRange(1, 10)
        End If
        intInjuryCode = InjuryList.Item(IntPlayerInjury).InjuryCode

        'figure out length of injury
        intTime = Int(InjuryList.Item(IntPlayerInjury).MaxTime / 2) + 1
        intTime = (RandomRange(1, intTime) + intTime)

        With PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID)
            ' A healthy player takes the new injury id, the length and the game date. An injured
            ' player keeps the old id and only has time added.
            If .TimeInjured <= 0 Then
                'assign injury
                .TimeInjured = intTime
                .InjuryLength = intTime
                .DayInjured = League.GameDate
                .InjuryID = IntPlayerInjury
                ' Injuries with ids 1 to 10 update the player but write no transaction row.
                If IntPlayerInjury > 10 Then
                    'add transaction
                    parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@PlayerID",
                        .value = (PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID)
                    })

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@PlayerName",
                        .value = (PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName)
                    })

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@Day",
                        .value = (League.GameDate)
                    })

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@Season",
                        .value = (League.SeasonID)
                    })

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@Transaction",
                        .value = ("+ Injured with " & InjuryList.Item(IntPlayerInjury).GetInjuryName & " (" & ConvertDate(League.GameDate) & ")")
                    })

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@TeamID",
                        .value = (0)
                    })

                    injuryinsertsql = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(injuryinsertsql, parameters, Nothing)
                End If
            Else
                'already injured, add on injury
                PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured += intTime
                ' Here the new length is added to the time left instead of replacing it, unlike
                ' the aggravation path in AssignInjury. For example, 5 days left plus a new length
                ' of 8 gives 13. The newly drawn id is not kept, and the log check uses the stored
                ' InjuryID.
                If PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).InjuryID > 10 Then
                    parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@PlayerID",
                        .value = (PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID)
                    })

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@PlayerName",
                        .value = (PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName)
                    })

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@Day",
                        .value = (League.GameDate)
                    })

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@Season",
                        .value = (League.SeasonID)
                    })

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@Transaction",
                        .value = ("+ Aggravated injury (" & ConvertDate(League.GameDate) & ")")
                    })

                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {
                        .name = "@TeamID",
                        .value = (0)
                    })

                    injuryinsertsql = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(injuryinsertsql, parameters, Nothing)
                End If
            End If
        End With
    End Sub
End Class
