' Post-game bookkeeping for a two-sided game: it records a champion row, folds the game's lineup
' and box-score numbers into season team totals, and decides and applies player injuries. Per-game
' data is read from mTeam, mStats and mPlayers, always indexed by side 0 or 1. Season state is
' changed in TeamStatsList and PlayerList. New rows go to the Champions and Transactions tables
' through g_gameDB.preparedInsert with named parameters. PostGameInjury only answers whether a
' player gets hurt and changes nothing; AssignInjury and AssignPostGameInjury pick the injury, set
' the player's injury fields and log the transaction.
Imports Steamworks
Imports System.Threading.Thread
Imports ElectricUI
Imports ElectricUI.Au

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground


    ''' <summary>
    ''' Writes one Champions row for a finished tournament game. intWinner and intLoser are used
    ''' directly as TeamList keys, so both must be valid keys there. The winner's school and mascot
    ''' are stored, but only the loser's school is.
    ''' </summary>
    Private Sub UpdateDB(ByVal intWinner As Integer, ByVal intLoser As Integer, ByVal intType As Integer, ByVal intWinScore As Integer, ByVal intLoseScore As Integer)
        Dim params As New List(Of DataAccess.insertParameterSQLite)
        params = New List(Of DataAccess.insertParameterSQLite)
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@SeasonID", .value = League.SeasonID})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@ChampID", .value = intWinner})
        ' The same intWinner value is stored as ChampID and is also used as the TeamList key for
        ' the name lookups, so the stored ID and the names always come from the same entry.
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@ChampSchool", .value = TeamList.Item(intWinner).GetSchoolName})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@ChampMascot", .value = TeamList.Item(intWinner).GetMascotName})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@Loser", .value = TeamList.Item(intLoser).GetSchoolName})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@ChampScore", .value = intWinScore})
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@LoserScore", .value = intLoseScore})
        ' intType is stored unchanged as TournID; nothing here checks its value.
        params.Add(New DataAccess.insertParameterSQLite With {.name = "@TournID", .value = intType})
        Dim strSQL As String = "INSERT INTO Champions (SeasonID, ChampID, ChampSchool, ChampMascot, Loser, ChampScore, LoserScore, TournID) VALUES (" & _
"@SeasonID, @ChampID, @ChampSchool, @ChampMascot, @Loser, @ChampScore, @LoserScore, @TournID)"
        g_gameDB.preparedInsert(strSQL, params, Nothing)
    End Sub

    ''' <summary>
    ''' Adds one game's results to the season entries of both teams in TeamStatsList, keyed by each
    ''' side's TeamID. It bumps the games count, merges lineup slots, and adds each side's player
    ''' totals to its own Team fields and to the other side's Opponent fields. Each call adds to the
    ''' totals, so calling it twice for the same game counts that game twice.
    ''' </summary>
    Private Sub UpdateTeamStats()
        Dim i As Integer
        Dim tSP As Long
        Dim tFGA As Long
        Dim tFGM As Long
        Dim tFTA As Long
        Dim tFTM As Long
        Dim tFG3A As Long
        Dim tFG3M As Long
        Dim tASTS As Long
        Dim tOREB As Long
        Dim tDREB As Long
        Dim tBLK As Long
        Dim tSTL As Long
        Dim tTO As Long
        Dim ii As Integer
        Dim iii As Integer

        ' The season entry's name is set again from the game data on every call, so it follows the
        ' current SchoolName.
        TeamStatsList.Item(mTeam(0).TeamID).SetTeamName(mTeam(0).SchoolName)
        TeamStatsList.Item(mTeam(1).TeamID).SetTeamName(mTeam(1).SchoolName)

        TeamStatsList.Item(mTeam(0).TeamID).TeamG += 1
        TeamStatsList.Item(mTeam(1).TeamID).TeamG += 1

        ' Lineup slots run from 1 to 500 and are treated as filled in order. A slot whose first
        ' player entry is 0 or less marks the end of the list. Game slot i is written into season
        ' slot i.
        For i = 1 To 500
            If mTeam(0).LineupCombo(1, i) > 0 Then
                For ii = 1 To 5
                    TeamStatsList.Item(mTeam(0).TeamID).SetLineupCombo(mTeam(0).LineupCombo(ii, i), ii, i)

                Next ii
                ' Stat row 1 of a slot goes up by exactly one for each game in which the slot is
                ' used. The game's own value in row 1 is ignored.
                TeamStatsList.Item(mTeam(0).TeamID).SetLineupStat(TeamStatsList.Item(mTeam(0).TeamID).GetLineupStat(1, i) + 1, 1, i)
                ' Rows 2 through 22 are added from the game's values. Because the five player
                ' entries above overwrite the slot, the season slot's combo is always the one from
                ' the latest game.
                For iii = 2 To 22
                    TeamStatsList.Item(mTeam(0).TeamID).SetLineupStat(TeamStatsList.Item(mTeam(0).TeamID).GetLineupStat(iii, i) + mTeam(0).LineupStat(iii, i), iii, i)
                Next
            Else
                ' Setting i to 500 ends the loop at the first empty slot, because Next then steps
                ' i to 501. For example, if slots 1 to 3 are filled and slot 4 is empty, only
                ' three slots are merged.
                i = 500
            End If
        Next i
        ' Same merge for side 1, with the same stop at the first empty slot.
        For i = 1 To 500
            If mTeam(1).LineupCombo(1, i) > 0 Then
                For ii = 1 To 5
                    TeamStatsList.Item(mTeam(1).TeamID).SetLineupCombo(mTeam(1).LineupCombo(ii, i), ii, i)
                Next ii
                TeamStatsList.Item(mTeam(1).TeamID).SetLineupStat(TeamStatsList.Item(mTeam(1).TeamID).GetLineupStat(1, i) + 1, 1, i)
                For iii = 2 To 22
                    TeamStatsList.Item(mTeam(1).TeamID).SetLineupStat(TeamStatsList.Item(mTeam(1).TeamID).GetLineupStat(iii, i) + mTeam(1).LineupStat(iii, i), iii, i)
                Next
            Else
                i = 500
            End If
        Next i

        ' The accumulators are Long and start from zero, so side 0's totals do not carry any
        ' earlier values.
        tSP = 0
        tFGA = 0
        tFGM = 0
        tFTA = 0
        tFTM = 0
        tFG3A = 0
        tFG3M = 0
        tASTS = 0
        tOREB = 0
        tDREB = 0
        tBLK = 0
        tSTL = 0
        tTO = 0

        ' Sums side 0's players 1 through NumPlayers. If NumPlayers is 0, every total stays 0 and
        ' adding it changes nothing.
        For i = 1 To mTeam(0).NumPlayers
            tSP += mStats(0, i).Points
            tFGA += mStats(0, i).FGA
            tFGM += mStats(0, i).FGM
            tFTA += mStats(0, i).FTA
            tFTM += mStats(0, i).FTM
            tFG3A += mStats(0, i).FGA3
            tFG3M += mStats(0, i).FGM3
            tASTS += mStats(0, i).Assists
            tOREB += mStats(0, i).ORebs
            tDREB += mStats(0, i).DRebs
            tBLK += mStats(0, i).Blocks
            tSTL += mStats(0, i).Steals
            tTO += mStats(0, i).Turnovers
        Next i
        TeamStatsList.Item(mTeam(0).TeamID).TeamPoints += tSP
        TeamStatsList.Item(mTeam(0).TeamID).TeamFGA += tFGA
        TeamStatsList.Item(mTeam(0).TeamID).TeamFGM += tFGM
        TeamStatsList.Item(mTeam(0).TeamID).TeamFTA += tFTA
        TeamStatsList.Item(mTeam(0).TeamID).TeamFTM += tFTM
        TeamStatsList.Item(mTeam(0).TeamID).TeamFG3PA += tFG3A
        TeamStatsList.Item(mTeam(0).TeamID).TeamFG3PM += tFG3M
        TeamStatsList.Item(mTeam(0).TeamID).TeamAssists += tASTS
        TeamStatsList.Item(mTeam(0).TeamID).TeamOffRebounds += tOREB
        TeamStatsList.Item(mTeam(0).TeamID).TeamDefRebounds += tDREB
        TeamStatsList.Item(mTeam(0).TeamID).TeamBlocks += tBLK
        TeamStatsList.Item(mTeam(0).TeamID).TeamSteals += tSTL
        TeamStatsList.Item(mTeam(0).TeamID).TeamTurnovers += tTO

        ' What side 0 produced is also counted against side 1. For example, if side 0 scores 72,
        ' side 1's OpponentPoints goes up by 72.
        TeamStatsList.Item(mTeam(1).TeamID).OpponentPoints += tSP
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFGA += tFGA
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFGM += tFGM
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFTA += tFTA
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFTM += tFTM
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFG3PA += tFG3A
        TeamStatsList.Item(mTeam(1).TeamID).OpponentFG3PM += tFG3M
        TeamStatsList.Item(mTeam(1).TeamID).OpponentAssists += tASTS
        TeamStatsList.Item(mTeam(1).TeamID).OpponentOffRebounds += tOREB
        TeamStatsList.Item(mTeam(1).TeamID).OpponentDefRebounds += tDREB
        TeamStatsList.Item(mTeam(1).TeamID).OpponentBlocks += tBLK
        TeamStatsList.Item(mTeam(1).TeamID).OpponentSteals += tSTL
        TeamStatsList.Item(mTeam(1).TeamID).OpponentTurnovers += tTO

        ' The accumulators must be reset here. Otherwise side 1's totals would include side 0's.
        tSP = 0
        tFGA = 0
        tFGM = 0
        tFTA = 0
        tFTM = 0
        tFG3A = 0
        tFG3M = 0
        tASTS = 0
        tOREB = 0
        tDREB = 0
        tBLK = 0
        tSTL = 0
        tTO = 0

        ' Mirror of the pass above: side 1's totals go to its own Team fields and to side 0's
        ' Opponent fields.
        For i = 1 To mTeam(1).NumPlayers
            tSP += mStats(1, i).Points
            tFGA += mStats(1, i).FGA
            tFGM += mStats(1, i).FGM
            tFTA += mStats(1, i).FTA
            tFTM += mStats(1, i).FTM
            tFG3A += mStats(1, i).FGA3
            tFG3M += mStats(1, i).FGM3
            tASTS += mStats(1, i).Assists
            tOREB += mStats(1, i).ORebs
            tDREB += mStats(1, i).DRebs
            tBLK += mStats(1, i).Blocks
            tSTL += mStats(1, i).Steals
            tTO += mStats(1, i).Turnovers
        Next i

        TeamStatsList.Item(mTeam(1).TeamID).TeamPoints += tSP
        TeamStatsList.Item(mTeam(1).TeamID).TeamFGA += tFGA
        TeamStatsList.Item(mTeam(1).TeamID).TeamFGM += tFGM
        TeamStatsList.Item(mTeam(1).TeamID).TeamFTA += tFTA
        TeamStatsList.Item(mTeam(1).TeamID).TeamFTM += tFTM
        TeamStatsList.Item(mTeam(1).TeamID).TeamFG3PA += tFG3A
        TeamStatsList.Item(mTeam(1).TeamID).TeamFG3PM += tFG3M
        TeamStatsList.Item(mTeam(1).TeamID).TeamAssists += tASTS
        TeamStatsList.Item(mTeam(1).TeamID).TeamOffRebounds += tOREB
        TeamStatsList.Item(mTeam(1).TeamID).TeamDefRebounds += tDREB
        TeamStatsList.Item(mTeam(1).TeamID).TeamBlocks += tBLK
        TeamStatsList.Item(mTeam(1).TeamID).TeamSteals += tSTL
        TeamStatsList.Item(mTeam(1).TeamID).TeamTurnovers += tTO

        TeamStatsList.Item(mTeam(0).TeamID).OpponentPoints += tSP
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFGA += tFGA
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFGM += tFGM
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFTA += tFTA
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFTM += tFTM
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFG3PA += tFG3A
        TeamStatsList.Item(mTeam(0).TeamID).OpponentFG3PM += tFG3M
        TeamStatsList.Item(mTeam(0).TeamID).OpponentAssists += tASTS
        TeamStatsList.Item(mTeam(0).TeamID).OpponentOffRebounds += tOREB
        TeamStatsList.Item(mTeam(0).TeamID).OpponentDefRebounds += tDREB
        TeamStatsList.Item(mTeam(0).TeamID).OpponentBlocks += tBLK
        TeamStatsList.Item(mTeam(0).TeamID).OpponentSteals += tSTL
        TeamStatsList.Item(mTeam(0).TeamID).OpponentTurnovers += tTO

    End Sub

    ''' <summary>
    ''' Applies an injury to a player in a game slot. A player with TimeInjured of 0 or less gets a
    ''' new injury drawn from IDs 21 to 54. A player who is already injured keeps the current
    ''' injury, and the remaining time can only grow.
    ''' </summary>
    Private Sub AssignInjury(ByVal InjuredTeam As Integer, ByVal InjuredPlayer As Integer)
        Dim tInjuryID As Integer

        Dim i As Integer
        Dim tLength As Integer
        Dim tModifier As Integer
        Dim params As New List(Of DataAccess.insertParameterSQLite)
        Dim strSQL As String

        ' TimeInjured of 0 or less means the player is healthy. Negative values also count as
        ' healthy.
        If PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured <= 0 Then
            i = RandomRange(1, 100)

            ' The 1-to-100 roll chooses a band of injury IDs. A roll of 90 or more gives 51 to 54,
            ' 40 to 89 gives 41 to 50, 5 to 39 gives 31 to 40, and a roll below 5 gives 21 to 30.
            ' The chosen ID must exist as a key in InjuryList.
            If i >= 90 Then
                tInjuryID = RandomRange(51, 54)
            ElseIf i >= 40 Then
                tInjuryID = RandomRange(41, 50)
            ElseIf i >= 5 Then
                tInjuryID = RandomRange(31, 40)
            Else
                tInjuryID = RandomRange(21, 30)
            End If

            Dim tCode As String = InjuryList.Item(tInjuryID).InjuryCode
            ' The modifier is half of MaxTime rounded down, plus one. The length is the modifier
            ' plus a RandomRange(1, modifier) draw. For example, MaxTime 10 gives a modifier of 6,
            ' so the length is 6 plus a draw of 1 to 6.
            tModifier = CInt(Int(InjuryList.Item(tInjuryID).MaxTime / 2) + 1)
            tLength = RandomRange(1, tModifier) + tModifier
            With PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID)
                ' TimeInjured and InjuryLength start equal, and DayInjured records the current
                ' game date.
                .TimeInjured = tLength
                .InjuryLength = tLength
                .DayInjured = League.GameDate
                .InjuryID = tInjuryID
                ' Only injury IDs above 10 are logged as transactions. Every band drawn in this
                ' branch starts at 21.
                If tInjuryID > 10 Then
                    params = New List(Of DataAccess.insertParameterSQLite)

                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Transaction", .value = "+ Injured with " & InjuryList.Item(tInjuryID).GetInjuryName & " (" & ConvertDate(League.GameDate) & ")"})
                    ' The transaction row is written with TeamID 0, not the player's team.
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = 0})

                    strSQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (" & _
                    "@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(strSQL, params, Nothing)

                End If
            End With
        Else
            ' An already injured player keeps the InjuryID they have. The new length is drawn from
            ' that injury's MaxTime with the same half-plus-one rule.
            tInjuryID = PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).InjuryID
            Dim tCode As String = InjuryList.Item(tInjuryID).InjuryCode
            tModifier = CInt(Int(InjuryList.Item(tInjuryID).MaxTime / 2) + 1)
            tLength = RandomRange(1, tModifier) + tModifier
            ' The remaining time is replaced only when the new draw is longer, so aggravation
            ' never shortens it. InjuryLength and DayInjured keep their original values.
            If tLength > PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured Then
                PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).TimeInjured = tLength
            End If
            ' The aggravation is logged based on the player's existing InjuryID. An injury with ID
            ' 10 or below stays out of the Transactions table.
            If PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).InjuryID > 10 Then
                params = New List(Of DataAccess.insertParameterSQLite)

                params.Add(New DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@Transaction", .value = "+ Aggravated injury (" & ConvertDate(League.GameDate) & ")"})
                params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = 0})

                strSQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (" & _
                "@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                g_gameDB.preparedInsert(strSQL, params, Nothing)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides whether a player is hurt after a game, without changing any state. Higher Durability
    ''' gives a larger roll range, and a hit needs a roll of 5 or less, so more durable players are
    ''' hurt less often.
    ''' </summary>
    Public Function PostGameInjury(ByVal InjuredTeam As Integer, ByVal InjuredPlayer As Integer) As Boolean
        Dim i As Integer
        Dim InjuryCheck As Integer

        ' The durability bands map to roll ranges: 80 and up gives 550, 60 to 79 gives 450, 40 to
        ' 59 gives 270, 20 to 39 gives 200, and anything lower, including negative values, gives
        ' 140.
        If mPlayers(InjuredTeam, InjuredPlayer).Durability >= 80 Then
            InjuryCheck = 550
        ElseIf mPlayers(InjuredTeam, InjuredPlayer).Durability >= 60 And mPlayers(InjuredTeam, InjuredPlayer).Durability < 80 Then
            InjuryCheck = 450
        ElseIf mPlayers(InjuredTeam, InjuredPlayer).Durability >= 40 And mPlayers(InjuredTeam, InjuredPlayer).Durability < 60 Then
            InjuryCheck = 270
        ElseIf mPlayers(InjuredTeam, InjuredPlayer).Durability >= 20 And mPlayers(InjuredTeam, InjuredPlayer).Durability < 40 Then
            InjuryCheck = 200
        Else
            InjuryCheck = 140
        End If

        ' An InjuryFactor of 0 or less turns post-game injuries off completely and returns False.
        If League.InjuryFactor > 0 Then
            ' The range is divided by the factor as a percentage, rounded down. A factor of 100
            ' leaves it unchanged, 200 halves it (450 becomes 225, so injuries happen about twice
            ' as often), and 50 doubles it to 900.
            InjuryCheck = CInt(Int(InjuryCheck / (League.InjuryFactor / 100)))

            i = RandomRange(1, InjuryCheck)

            ' Five roll values count as hits. For example, a range of 550 means roughly five
            ' chances in 550.
            If i <= 5 Then
                ' A hit counts only if the player was on the floor for more than 60 seconds.
                ' Anyone with 60 seconds or less is never hurt by this check.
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
    ''' Applies a post-game injury drawn from IDs 1 to 30. This is a lower range than AssignInjury
    ''' uses. For an already injured player, the new length is added to the remaining time instead
    ''' of being compared with it.
    ''' </summary>
    Private Sub AssignPostGameInjury(ByVal InjuredTeam As Integer, ByVal InjuredPlayer As Integer)
        Dim tInjuryID As Integer

        Dim i As Integer
        Dim tLength As Integer
        Dim tModifier As Integer
        Dim params As New List(Of DataAccess.insertParameterSQLite)
        Dim strSQL As String

        ' A roll above 65 gives IDs 21 to 30, 16 to 65 gives 11 to 20, and 15 or below gives 1 to
        ' 10.
        i = RandomRange(1, 100)

        If i > 65 Then
            tInjuryID = RandomRange(21, 30)
        ElseIf i > 15 Then
            tInjuryID = RandomRange(11, 20)
        Else
            tInjuryID = RandomRange(1, 10)
        End If


        Dim tCode As String = InjuryList.Item(tInjuryID).InjuryCode
        ' The length is worked out before the player's status is checked, with the same
        ' half-of-MaxTime-plus-one rule. An already injured player therefore gets extra time sized
        ' by the newly drawn injury.
        tModifier = CInt(Int(InjuryList.Item(tInjuryID).MaxTime / 2) + 1)
        tLength = RandomRange(1, tModifier) + tModifier
        With PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID)
            ' A healthy player (TimeInjured of 0 or less) takes on the new injury's ID, length and
            ' date in full.
            If .TimeInjured <= 0 Then
                .TimeInjured = tLength
                .InjuryLength = tLength
                .DayInjured = League.GameDate
                .InjuryID = tInjuryID
                ' Injuries with IDs 1 to 10 are applied to the player but never logged.
                If tInjuryID > 10 Then

                    Dim paramsA As New List(Of DataAccess.insertParameterSQLite)
                    paramsA.Add(New DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID})
                    paramsA.Add(New DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName})
                    paramsA.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    paramsA.Add(New DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    paramsA.Add(New DataAccess.insertParameterSQLite With {.name = "@Transaction", .value = "+ Injured with " & InjuryList.Item(tInjuryID).GetInjuryName & " (" & ConvertDate(League.GameDate) & ")"})
                    paramsA.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = 0})

                    strSQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (" & _
                    "@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(strSQL, paramsA, Nothing)

                End If

            Else
                ' The time is added on top of what remains, for example 3 days left plus a new
                ' length of 5 gives 8. InjuryID, InjuryLength and DayInjured keep the first
                ' injury's values.
                .TimeInjured += tLength
                ' Whether this is logged depends on the existing InjuryID, not the ID drawn above.
                If .InjuryID > 10 Then
                    params = New List(Of DataAccess.insertParameterSQLite)
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).UniquePID})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetFirstName & " " & PlayerList.Item(mPlayers(InjuredTeam, InjuredPlayer).PlayerID).GetLastName})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Transaction", .value = "+ Aggravated injury (" & ConvertDate(League.GameDate) & ")"})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = 0})

                    strSQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (" & _
                        "@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(strSQL, params, Nothing)


                End If
            End If
        End With

    End Sub
End Class
