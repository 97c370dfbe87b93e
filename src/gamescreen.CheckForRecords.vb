' After a game, this code scans every player's line for both sides and compares fourteen
' single-game stats with slot 30 of three record tables: the player's team, that team's
' conference, and the league. Any value that beats slot 30 goes to UpdateTeamRecord with a scope
' string. UpdateTeamRecord finds the first slot the value beats and writes the player's name, both
' team IDs, the value and the season into slot 0 of the matching table. It then passes that slot
' number to CascadeRecords. mTeam, mStats, mPlayers, PlayerList and League must already hold the
' finished game before CheckForRecords runs.
Imports EVVITO.ModGlobals

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground


    ''' <summary>
    ''' Each stat is tested against the team, conference and league tables in turn, so one
    ''' performance can set up to three records. Slot 30 is the entry a value must beat to be passed
    ''' on.
    ''' </summary>
    Private Sub CheckForRecords()

        ' k is a Double so the three shooting percentages keep their fractions; the counting stats
        ' are widened into it unchanged.
        Dim i As Integer, j As Integer, k As Double
        ' The two sides of the game sit at mTeam indices 0 and 1, with matching first indices in
        ' mStats and mPlayers.
        For i = 0 To 1
            ' Players are indexed from 1, so a side with NumPlayers of 0 is skipped without error.
            For j = 1 To mTeam(i).NumPlayers
                k = mStats(i, j).FGM
                ' The comparison is strict, so a value that only ties slot 30 is not passed on.
                ' For example, if slot 30 holds 12 FGM, a player with 12 is ignored and one with
                ' 13 is sent to UpdateTeamRecord.
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("FGM") Then UpdateTeamRecord("FGM", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                ' The conference table is chosen by the team's ConferenceID, and that ID, not the
                ' team ID, is passed in UpdateTeamRecord's iTeam parameter.
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("FGM") Then UpdateTeamRecord("FGM", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                ' There is a single league table, so 0 is passed as the ID; the league branch of
                ' UpdateTeamRecord looks the team up from the player instead.
                If k > LeagueGameRecord(30).GetRecordValue("FGM") Then UpdateTeamRecord("FGM", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                k = mStats(i, j).FGA
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("FGA") Then UpdateTeamRecord("FGA", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("FGA") Then UpdateTeamRecord("FGA", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("FGA") Then UpdateTeamRecord("FGA", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                k = mStats(i, j).FTM
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("FTM") Then UpdateTeamRecord("FTM", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("FTM") Then UpdateTeamRecord("FTM", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("FTM") Then UpdateTeamRecord("FTM", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                k = mStats(i, j).FTA
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("FTA") Then UpdateTeamRecord("FTA", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("FTA") Then UpdateTeamRecord("FTA", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("FTA") Then UpdateTeamRecord("FTA", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                k = mStats(i, j).FGM3
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("3PM") Then UpdateTeamRecord("3PM", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("3PM") Then UpdateTeamRecord("3PM", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("3PM") Then UpdateTeamRecord("3PM", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                k = mStats(i, j).FGA3
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("3PA") Then UpdateTeamRecord("3PA", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("3PA") Then UpdateTeamRecord("3PA", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("3PA") Then UpdateTeamRecord("3PA", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                ' The percentage only counts when FGA is above 8; otherwise k becomes 0. For
                ' example, 7 of 9 gives about 0.778 and is tested, but 8 of 8 is forced to 0. This
                ' check also keeps the division from ever running with FGA of 0.
                If mStats(i, j).FGA > 8 Then k = mStats(i, j).FGM / mStats(i, j).FGA Else k = 0
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("FG%") Then UpdateTeamRecord("FG%", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("FG%") Then UpdateTeamRecord("FG%", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("FG%") Then UpdateTeamRecord("FG%", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                ' Free throws and, below, three-pointers need more than 4 attempts, so 5 of 5
                ' gives 1.0 while 4 of 4 gives 0.
                If mStats(i, j).FTA > 4 Then k = mStats(i, j).FTM / mStats(i, j).FTA Else k = 0
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("FT%") Then UpdateTeamRecord("FT%", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("FT%") Then UpdateTeamRecord("FT%", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("FT%") Then UpdateTeamRecord("FT%", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                If mStats(i, j).FGA3 > 4 Then k = mStats(i, j).FGM3 / mStats(i, j).FGA3 Else k = 0
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("3P%") Then UpdateTeamRecord("3P%", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("3P%") Then UpdateTeamRecord("3P%", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("3P%") Then UpdateTeamRecord("3P%", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                k = mStats(i, j).Points
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("Points") Then UpdateTeamRecord("Points", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("Points") Then UpdateTeamRecord("Points", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("Points") Then UpdateTeamRecord("Points", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                k = mStats(i, j).Assists
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("Assists") Then UpdateTeamRecord("Assists", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("Assists") Then UpdateTeamRecord("Assists", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("Assists") Then UpdateTeamRecord("Assists", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                ' Rebounds have no field of their own here; they are the sum of defensive and
                ' offensive rebounds.
                k = mStats(i, j).DRebs + mStats(i, j).ORebs
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("Rebounds") Then UpdateTeamRecord("Rebounds", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("Rebounds") Then UpdateTeamRecord("Rebounds", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("Rebounds") Then UpdateTeamRecord("Rebounds", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                k = mStats(i, j).Steals
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("Steals") Then UpdateTeamRecord("Steals", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("Steals") Then UpdateTeamRecord("Steals", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("Steals") Then UpdateTeamRecord("Steals", mPlayers(i, j).PlayerID, 0, k, "game", "league")
                k = mStats(i, j).Blocks
                If k > TeamGameRecordList(mTeam(i).TeamID)(30).GetRecordValue("Blocks") Then UpdateTeamRecord("Blocks", mPlayers(i, j).PlayerID, mTeam(i).TeamID, k, "game", "team")
                If k > ConfGameRecordList(TeamList(mTeam(i).TeamID).ConferenceID)(30).GetRecordValue("Blocks") Then UpdateTeamRecord("Blocks", mPlayers(i, j).PlayerID, TeamList(mTeam(i).TeamID).ConferenceID, k, "game", "conf")
                If k > LeagueGameRecord(30).GetRecordValue("Blocks") Then UpdateTeamRecord("Blocks", mPlayers(i, j).PlayerID, 0, k, "game", "league")
            Next j
        Next i

        Exit Sub
    End Sub

    ''' <summary>
    ''' sMain selects the table ("team", "conf" or "league"), and iTeam is a team ID, a conference
    ''' ID or unused, according to that scope. dValue is the new value and lPid is the player's key
    ''' in PlayerList.
    ''' </summary>
    Private Sub UpdateTeamRecord(ByVal sRecord As String, ByVal lPid As Integer, ByVal iTeam As Integer, ByVal dValue As Double, sType As String, sMain As String)

        Dim lyear As Integer, laction As Integer, iLoop As Integer, i As Integer, j As Integer
        Dim lValue As Double

        ' The search loops compare against this copy, while the setters below still receive
        ' dValue.
        lValue = dValue

        If sMain = "team" Then
            ' Only the "game" type is handled in every scope; any other sType leaves all tables
            ' unchanged.
            If sType = "game" Then
                laction = 0
                ' laction becomes the first slot, counting from 1, whose value is lower than the
                ' new one. For example, with slots 1 to 3 holding 40, 35 and 30, a value of 36
                ' gives laction 2. A value of 35 gives 3, because an equal value does not stop the
                ' loop.
                For iLoop = 1 To 30
                    If TeamGameRecordList(iTeam)(iLoop).GetRecordValue(sRecord) < lValue Then
                        laction = iLoop
                        Exit For
                    End If
                Next iLoop

                ' j ends up as the side whose ID equals iTeam and i as the other side. If iTeam
                ' matches neither side, j takes mTeam(1) and i takes mTeam(0).
                If mTeam(0).TeamID = iTeam Then
                    i = mTeam(1).TeamID
                    j = mTeam(0).TeamID
                Else
                    i = mTeam(0).TeamID
                    j = mTeam(1).TeamID
                End If
                With PlayerList.Item(CStr(lPid))
                    ' Slot 0 is overwritten each time, so whatever it held for this stat is lost
                    ' before CascadeRecords runs.
                    TeamGameRecordList(iTeam)(0).SetRecordFirstName(sRecord, .GetFirstName)
                    TeamGameRecordList(iTeam)(0).SetRecordLastName(sRecord, .GetLastName)
                    TeamGameRecordList(iTeam)(0).SetRecordHome(sRecord, j)
                    TeamGameRecordList(iTeam)(0).SetRecordOpp(sRecord, i)
                    TeamGameRecordList(iTeam)(0).SetRecordTeam(sRecord, iTeam)
                    TeamGameRecordList(iTeam)(0).SetRecordValue(sRecord, dValue)
                End With
                TeamGameRecordList(iTeam)(0).SetRecordYear(sRecord, League.SeasonID)
                ' When called from CheckForRecords, slot 30 is already below the value, so laction
                ' always falls between 1 and 30. With laction at 0, slot 0 is filled but
                ' CascadeRecords is never called.
                If laction > 0 Then
                    TeamGameRecordList(iTeam).CascadeRecords(sRecord, laction)
                End If
            End If
        ElseIf sMain = "conf" Then
            If sType = "game" Then
                laction = 0
                For iLoop = 1 To 30
                    If ConfGameRecordList(iTeam)(iLoop).GetRecordValue(sRecord) < lValue Then
                        laction = iLoop
                        Exit For
                    End If
                Next iLoop

                ' Here iTeam holds a conference ID, so the sides are decided by comparing the
                ' player's TeamID with mTeam(0).
                If mTeam(0).TeamID = PlayerList.Item(lPid).TeamID Then
                    i = mTeam(1).TeamID
                    j = mTeam(0).TeamID
                Else
                    i = mTeam(0).TeamID
                    j = mTeam(1).TeamID
                End If
                With PlayerList.Item(CStr(lPid))
                    ConfGameRecordList(iTeam)(0).SetRecordFirstName(sRecord, .GetFirstName)
                    ConfGameRecordList(iTeam)(0).SetRecordLastName(sRecord, .GetLastName)
                    ConfGameRecordList(iTeam)(0).SetRecordHome(sRecord, j)
                    ConfGameRecordList(iTeam)(0).SetRecordOpp(sRecord, i)
                    ' The conference entry stores the player's team rather than iTeam, which is
                    ' the conference ID.
                    ConfGameRecordList(iTeam)(0).SetRecordTeam(sRecord, PlayerList.Item(lPid).TeamID)
                    ConfGameRecordList(iTeam)(0).SetRecordValue(sRecord, dValue)
                End With
                ConfGameRecordList(iTeam)(0).SetRecordYear(sRecord, League.SeasonID)
                If laction > 0 Then
                    ConfGameRecordList(iTeam).CascadeRecords(sRecord, laction)
                End If
            End If
        ElseIf sMain = "league" Then
            If sType = "game" Then
                laction = 0
                For iLoop = 1 To 30
                    If LeagueGameRecord(iLoop).GetRecordValue(sRecord) < lValue Then
                        laction = iLoop
                        Exit For
                    End If
                Next iLoop
                ' CheckForRecords passes 0 for the league, so iTeam is replaced by the player's
                ' team before it is used to pick sides and is stored as the record's team.
                iTeam = PlayerList.Item(lPid).TeamID
                If mTeam(0).TeamID = iTeam Then
                    i = mTeam(1).TeamID
                    j = mTeam(0).TeamID
                Else
                    i = mTeam(0).TeamID
                    j = mTeam(1).TeamID
                End If
                With PlayerList.Item(CStr(lPid))
                    LeagueGameRecord(0).SetRecordFirstName(sRecord, .GetFirstName)
                    LeagueGameRecord(0).SetRecordLastName(sRecord, .GetLastName)
                    LeagueGameRecord(0).SetRecordHome(sRecord, j)
                    LeagueGameRecord(0).SetRecordOpp(sRecord, i)
                    LeagueGameRecord(0).SetRecordTeam(sRecord, iTeam)
                    LeagueGameRecord(0).SetRecordValue(sRecord, dValue)
                End With
                LeagueGameRecord(0).SetRecordYear(sRecord, League.SeasonID)
                If laction > 0 Then
                    ' The league table is a single list, so CascadeRecords is called on it
                    ' directly rather than through an index as in the other two scopes.
                    LeagueGameRecord.CascadeRecords(sRecord, laction)
                End If
            End If
        End If
    End Sub
End Class
