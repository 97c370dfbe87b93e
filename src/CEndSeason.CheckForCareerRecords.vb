' Sums a player's rows from the SeasonStats table into career totals and compares each total
' against three stored record holders: one for the player's team, one for its conference and one
' for the league. The player is looked up in PlayerList by iPlayer, and the team and conference
' ids come from the TeamList entry picked by iTeam. Each total that is strictly greater than the
' held value is handed to UpdateTeamRecord with the "career" category and a scope of "team",
' "conf" or "league". Nothing is checked when the team index is not positive or the summed games
' count is zero.
Imports Microsoft.VisualBasic.Logging
Imports System.Math

Partial Public Class CEndSeason

    ''' <summary>
    ''' iPlayer is an index into PlayerList and is passed unchanged to UpdateTeamRecord; iTeam is an
    ''' index into TeamList, not a team id, and the ids are read from the entry it selects.
    ''' </summary>
    Private Sub CheckForCareerRecords(ByVal iPlayer As Integer, ByVal iTeam As Integer)
        Dim sSQL As String
        Dim dr As Dictionary(Of String, Object)
        Dim drc As List(Of Dictionary(Of String, Object))

        Dim lGames As Integer
        Dim lPoints As Integer
        Dim lAssists As Integer
        Dim lRebounds As Integer
        Dim lBlocks As Integer
        Dim lSteals As Integer
        Dim l2X As Integer
        Dim l3X As Integer
        Dim lFGA As Integer
        Dim lFGM As Integer
        Dim lFTA As Integer
        Dim lFTM As Integer
        Dim l3PA As Integer
        Dim l3PM As Integer
        Dim dValue As Double


        drc = New List(Of Dictionary(Of String, Object))

        ' A team index of zero or below ends the sub before any query runs, so no totals are read
        ' and no record is touched.
        If iTeam <= 0 Then Exit Sub


        ' Every accumulator starts at zero, so a player with no SeasonStats rows keeps a games
        ' total of 0 and skips all comparisons below.
        lGames = 0
        lPoints = 0
        lAssists = 0
        lRebounds = 0
        lBlocks = 0
        lSteals = 0
        l2X = 0
        l3X = 0
        lFGA = 0
        lFGM = 0
        lFTA = 0
        lFTM = 0
        l3PA = 0
        l3PM = 0


        ' The player's UniquePID is matched, not the list index; an embedded single quote is
        ' doubled so the value stays inside the quoted SQL literal.
        sSQL = "SELECT * FROM SeasonStats" & " WHERE PlayerID = '" & Replace(CStr(PlayerList.Item(iPlayer).UniquePID), "'", "''") & "'"
        ' Each returned row is a dictionary keyed by column name, and the loop adds its Object
        ' values to Integer totals through late-bound conversion.
        drc = g_gameDB.loadDataListSQL(sSQL)

        ' Every row for the player is summed with no filter on team or season, so the totals cover
        ' all rows stored for that PlayerID, and the team-level checks below credit the full total
        ' to the team chosen by iTeam.
        For Each dr In drc
            lGames = lGames + dr("G")
            lPoints = lPoints + dr("Points")
            lAssists = lAssists + dr("Assists")
            ' Rebounds have no single column: offensive and defensive rebounds are added together,
            ' e.g. a row with 120 ORebs and 300 DRebs adds 420.
            lRebounds = lRebounds + dr("ORebs") + dr("DRebs")
            lBlocks = lBlocks + dr("Blocks")
            lSteals = lSteals + dr("Steals")
            l2X = l2X + dr("DoubleDoubles")
            l3X = l3X + dr("TripleDoubles")
            lFGA = lFGA + dr("FGA")
            lFGM = lFGM + dr("FGM")
            lFTA = lFTA + dr("FTA")
            lFTM = lFTM + dr("FTM")
            ' The three-point columns are FG3PA and FG3PM, while the record keys used below are
            ' "3PA" and "3PM"; likewise the G column feeds the "Games" key.
            l3PA = l3PA + dr("FG3PA")
            l3PM = l3PM + dr("FG3PM")
        Next dr


        'set team records..if stats exist...
        If lGames > 0 Then


            'FGM
            dValue = lFGM
            ' Each stat gets the same three checks in this order: the team career record list
            ' keyed by TeamID, the conference list keyed by ConferenceID and the league record,
            ' each read at entry 30 with GetRecordValue and the stat's key. The comparison is
            ' strict, so equalling a held value does not replace it. The three checks are
            ' independent, so one total can set records at all three levels.
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("FGM") Then
                Call UpdateTeamRecord("FGM", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            ' The conference id is passed in place of the team id, so UpdateTeamRecord receives
            ' the id that matches the "conf" scope.
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("FGM") Then
                Call UpdateTeamRecord("FGM", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("FGM") Then
                ' The league scope has no id of its own, so 0 is passed in its place.
                Call UpdateTeamRecord("FGM", iPlayer, 0, dValue, "career", "league")

            End If

            'FGA
            dValue = lFGA
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("FGA") Then
                Call UpdateTeamRecord("FGA", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")

            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("FGA") Then
                Call UpdateTeamRecord("FGA", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("FGA") Then
                Call UpdateTeamRecord("FGA", iPlayer, 0, dValue, "career", "league")
            End If

            'FTM
            dValue = lFTM
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("FTM") Then
                Call UpdateTeamRecord("FTM", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("FTM") Then
                Call UpdateTeamRecord("FTM", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("FTM") Then
                Call UpdateTeamRecord("FTM", iPlayer, 0, dValue, "career", "league")
            End If

            'FTA
            dValue = lFTA
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("FTA") Then
                Call UpdateTeamRecord("FTA", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")

            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("FTA") Then
                Call UpdateTeamRecord("FTA", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("FTA") Then
                Call UpdateTeamRecord("FTA", iPlayer, 0, dValue, "career", "league")
            End If

            '3PM
            dValue = l3PM
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("3PM") Then
                Call UpdateTeamRecord("3PM", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")

            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("3PM") Then
                Call UpdateTeamRecord("3PM", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("3PM") Then
                Call UpdateTeamRecord("3PM", iPlayer, 0, dValue, "career", "league")
            End If

            '3PA
            dValue = l3PA
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("3PA") Then
                Call UpdateTeamRecord("3PA", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")

            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("3PA") Then
                Call UpdateTeamRecord("3PA", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("3PA") Then
                Call UpdateTeamRecord("3PA", iPlayer, 0, dValue, "career", "league")
            End If


            'FG%
            If lFGA / lGames >= 8 Then dValue = lFGM / lFGA Else dValue = 0
            ' FG% is made over attempted field goals as a fraction, not multiplied by 100, and it
            ' only counts when attempts average at least 8 per game. Example: 40 games with 350
            ' FGA averages 8.75, so 175 FGM gives 0.5; 300 FGA averages 7.5 and gives 0. Because
            ' lGames is above zero and a passing player averages at least 8 attempts, neither
            ' division is by zero. A value of 0 only passes a comparison against a held value
            ' below zero.
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("FG%") Then
                Call UpdateTeamRecord("FG%", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("FG%") Then
                Call UpdateTeamRecord("FG%", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("FG%") Then
                Call UpdateTeamRecord("FG%", iPlayer, 0, dValue, "career", "league")
            End If

            'FT%
            If lFTA / lGames >= 4 Then dValue = lFTM / lFTA Else dValue = 0
            ' FT% uses a lower threshold of 4 free throw attempts per game. Example: 30 games with
            ' 110 FTA averages about 3.67, so the value is 0 whatever the makes; 150 FTA with 120
            ' FTM gives 0.8.
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("FT%") Then
                Call UpdateTeamRecord("FT%", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("FT%") Then
                Call UpdateTeamRecord("FT%", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("FT%") Then
                Call UpdateTeamRecord("FT%", iPlayer, 0, dValue, "career", "league")
            End If


            '3P%
            If l3PA / lGames >= 4 Then dValue = l3PM / l3PA Else dValue = 0
            ' 3P% uses the same threshold of 4 attempts per game as FT%, and the result is again a
            ' fraction from 0 to 1, e.g. 200 3PA and 80 3PM over 45 games gives 0.4.
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("3P%") Then
                Call UpdateTeamRecord("3P%", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("3P%") Then
                Call UpdateTeamRecord("3P%", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("3P%") Then
                Call UpdateTeamRecord("3P%", iPlayer, 0, dValue, "career", "league")
            End If


            'Points
            dValue = lPoints
            ' From here on, the counting stats are compared as plain totals with no per-game
            ' minimum, so any player with at least one game can set them.
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("Points") Then
                Call UpdateTeamRecord("Points", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("Points") Then
                Call UpdateTeamRecord("Points", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("Points") Then
                Call UpdateTeamRecord("Points", iPlayer, 0, dValue, "career", "league")
            End If

            'Assists
            dValue = lAssists
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("Assists") Then
                Call UpdateTeamRecord("Assists", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("Assists") Then
                Call UpdateTeamRecord("Assists", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("Assists") Then
                Call UpdateTeamRecord("Assists", iPlayer, 0, dValue, "career", "league")
            End If

            'Rebounds
            dValue = lRebounds
            ' The "Rebounds" record is compared against the combined offensive and defensive total
            ' built in the loop.
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("Rebounds") Then
                Call UpdateTeamRecord("Rebounds", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("Rebounds") Then
                Call UpdateTeamRecord("Rebounds", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("Rebounds") Then
                Call UpdateTeamRecord("Rebounds", iPlayer, 0, dValue, "career", "league")
            End If

            'Steals
            dValue = lSteals
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("Steals") Then
                Call UpdateTeamRecord("Steals", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("Steals") Then
                Call UpdateTeamRecord("Steals", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("Steals") Then
                Call UpdateTeamRecord("Steals", iPlayer, 0, dValue, "career", "league")
            End If


            'Blocks
            dValue = lBlocks
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("Blocks") Then
                Call UpdateTeamRecord("Blocks", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("Blocks") Then
                Call UpdateTeamRecord("Blocks", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("Blocks") Then
                Call UpdateTeamRecord("Blocks", iPlayer, 0, dValue, "career", "league")
            End If

            '2X
            dValue = l2X
            ' Double doubles and triple doubles are read from their own columns and summed like
            ' the other counts; here the record keys match the column names.
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("DoubleDoubles") Then
                Call UpdateTeamRecord("DoubleDoubles", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("DoubleDoubles") Then
                Call UpdateTeamRecord("DoubleDoubles", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("DoubleDoubles") Then
                Call UpdateTeamRecord("DoubleDoubles", iPlayer, 0, dValue, "career", "league")
            End If

            '3X
            dValue = l3X
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("TripleDoubles") Then
                Call UpdateTeamRecord("TripleDoubles", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("TripleDoubles") Then
                Call UpdateTeamRecord("TripleDoubles", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("TripleDoubles") Then
                Call UpdateTeamRecord("TripleDoubles", iPlayer, 0, dValue, "career", "league")
            End If


            'Games
            dValue = lGames
            ' The games count is itself a record and is compared last; it is at least 1 here
            ' because the whole block is skipped when it is 0.
            If dValue > TeamCareerRecordList.Item(TeamList.Item(iTeam).TeamID).Item(30).GetRecordValue("Games") Then
                Call UpdateTeamRecord("Games", iPlayer, TeamList.Item(iTeam).TeamID, dValue, "career", "team")
            End If
            If dValue > ConfSeasonRecordList.Item(TeamList.Item(iTeam).ConferenceID).Item(30).GetRecordValue("Games") Then
                Call UpdateTeamRecord("Games", iPlayer, TeamList.Item(iTeam).ConferenceID, dValue, "career", "conf")
            End If
            If dValue > LeagueSeasonRecord.Item(30).GetRecordValue("Games") Then
                Call UpdateTeamRecord("Games", iPlayer, 0, dValue, "career", "league")
            End If
        End If


    End Sub

End Class
