' Records the season's individual awards into the Awards table and credits the winners' head
' coaches with running award totals. UpdateData reads winner indexes that the class already holds
' (Norton, MOP, POY, DPOY, FOY, COY, AllTeam1, AllTeam2) and resolves them through PlayerList,
' TeamList and CoachList, so those must be filled before it is called. Each award becomes one
' parameterised INSERT through g_gameDB.preparedInsert, tagged with League.SeasonID. Conference
' index 0 stands for the national level and yields "WS" and All-American awards, while the other
' indexes yield awards prefixed with the conference abbreviation.
Imports ElectricUI

Partial Public Class yearawards
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Writes rows immediately, one INSERT per award, but changes coach counters only on the
    ''' in-memory CoachList objects. The method does not look for existing rows, so a second call
    ''' for the same season issues every INSERT again and bumps each coach counter again.
    ''' </summary>
    Private Sub UpdateData()
        Dim i As Integer
        Dim j As Integer
        Dim paramList As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim allData As New List(Of Dictionary(Of String, Object))

        ' Every award starts a fresh parameter list, so no parameters from the previous award are
        ' carried into the next INSERT.
        paramList = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList(Norton).UniquePID})
        ' The stored name is the first and last name joined by one space, copied at insert time
        ' rather than looked up later.
        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList(Norton).GetFirstName + " " + PlayerList(Norton).GetLastName})
        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = "Norton Award"})
        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = PlayerList(Norton).TeamID})
        Dim strSQL As String = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
        g_gameDB.preparedInsert(strSQL, paramList, Nothing)

        paramList = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList(MOP).UniquePID})
        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList(MOP).GetFirstName + " " + PlayerList(MOP).GetLastName})
        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
        ' The award name is built from League.GetMainTourn, so the tournament's name becomes part
        ' of the stored text.
        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = League.GetMainTourn + " Tournament Most Outstanding Player"})
        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = PlayerList(MOP).TeamID})
        strSQL = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
        g_gameDB.preparedInsert(strSQL, paramList, Nothing)

        ' Index 0 is the national level and indexes from 1 up are conferences. The loop runs
        ' through ConferenceList.Count inclusive. For each level that qualifies it writes 14 rows:
        ' POY, DPOY, FOY, COY and ten all-team spots. With the national level and three qualifying
        ' conferences, that is 2 + 4 × 14 = 58 rows in total.
        For j = 0 To ConferenceList.Count
            ' OrElse short-circuits, so ConferenceList(0) is never read for the national pass.
            ' Conferences whose abbreviation is exactly "Ind" get no awards at all, and none of
            ' their coach counters change.
            If j = 0 OrElse ConferenceList(j).GetConfAbbrev <> "Ind" Then
                paramList = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList(POY(j)).UniquePID})
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList(POY(j)).GetFirstName + " " + PlayerList(POY(j)).GetLastName})
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                ' At j = 0 the name is the fixed national title. Otherwise the abbreviation is
                ' prefixed, so a conference abbreviated "XYZ" gets "XYZ Player of the Year".
                If j = 0 Then
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = "WS Player of the Year"})
                    ' Only the national POY credits a coach, and only when the player has a team
                    ' ID above 0 and that team's first coach slot holds an ID above 0. Conference
                    ' POY, DPOY and FOY never touch coach counters.
                    If PlayerList(POY(j)).TeamID > 0 AndAlso TeamList(PlayerList(POY(j)).TeamID).GetCoachID(1) > 0 Then
                        CoachList(TeamList(PlayerList(POY(j)).TeamID).GetCoachID(1)).NationalPOYs += 1
                    End If
                Else
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = ConferenceList(j).GetConfAbbrev + " Player of the Year"})
                End If
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = PlayerList(POY(j)).TeamID})
                strSQL = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
                g_gameDB.preparedInsert(strSQL, paramList, Nothing)

                paramList = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList(DPOY(j)).UniquePID})
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList(DPOY(j)).GetFirstName + " " + PlayerList(DPOY(j)).GetLastName})
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                If j = 0 Then
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = "WS Defensive Player of the Year"})
                Else
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = ConferenceList(j).GetConfAbbrev + " Defensive Player of the Year"})
                End If
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = PlayerList(DPOY(j)).TeamID})
                strSQL = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
                g_gameDB.preparedInsert(strSQL, paramList, Nothing)

                paramList = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList(FOY(j)).UniquePID})
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList(FOY(j)).GetFirstName + " " + PlayerList(FOY(j)).GetLastName})
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                If j = 0 Then
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = "WS Freshman of the Year"})
                Else
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = ConferenceList(j).GetConfAbbrev + " Freshman of the Year"})
                End If
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = PlayerList(FOY(j)).TeamID})
                strSQL = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
                g_gameDB.preparedInsert(strSQL, paramList, Nothing)

                ' COY(j) is used as a team index rather than a player index. The winner is whoever
                ' sits in slot 1 of that team's coaches, and unlike the player awards there is no
                ' check that this ID is above 0.
                paramList = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                ' Coach awards reuse the player columns: PlayerID receives the coach's UniqueCID
                ' and PlayerName receives the coach's name.
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = CoachList(TeamList(COY(j)).GetCoachID(1)).UniqueCID})
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = CoachList(TeamList(COY(j)).GetCoachID(1)).GetFirstName + " " + CoachList(TeamList(COY(j)).GetCoachID(1)).GetLastName})
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                If j = 0 Then
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = "WS Coach of the Year Award"})
                    ' A national COY raises NationalCOY, and a conference COY raises ConfCOY
                    ' instead, so a coach is credited once per level won.
                    CoachList(TeamList(COY(j)).GetCoachID(1)).NationalCOY += 1
                Else
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = ConferenceList(j).GetConfAbbrev + " Coach of the Year"})
                    CoachList(TeamList(COY(j)).GetCoachID(1)).ConfCOY += 1
                End If
                ' TeamID is COY(j) itself, with no player lookup, because COY already holds the
                ' team index.
                paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = COY(j)})
                strSQL = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
                g_gameDB.preparedInsert(strSQL, paramList, Nothing)

                ' AllTeam1 is read as (spot, level) with spots 1 to 5. Each spot writes its own
                ' row and credits that player's team's slot-1 coach. That credit is checked only
                ' for a coach ID above 0; the player's team ID is not checked.
                For i = 1 To 5
                    paramList = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList(AllTeam1(i, j)).UniquePID})
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList(AllTeam1(i, j)).GetFirstName + " " + PlayerList(AllTeam1(i, j)).GetLastName})
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    If j = 0 Then
                        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = "All-American 1st Team"})
                        ' A national selection adds to AllAmericanPlayers. A team that places
                        ' three players on the first team raises its coach's count by 3 in this
                        ' loop alone.
                        If TeamList(PlayerList(AllTeam1(i, j)).TeamID).GetCoachID(1) > 0 Then CoachList(TeamList(PlayerList(AllTeam1(i, j)).TeamID).GetCoachID(1)).AllAmericanPlayers += 1
                    Else
                        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = ConferenceList(j).GetConfAbbrev + " All-Conference 1st Team"})
                        ' Conference selections add to AllConfPlayers instead, so the national and
                        ' conference tallies stay separate.
                        If TeamList(PlayerList(AllTeam1(i, j)).TeamID).GetCoachID(1) > 0 Then CoachList(TeamList(PlayerList(AllTeam1(i, j)).TeamID).GetCoachID(1)).AllConfPlayers += 1
                    End If
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = PlayerList(AllTeam1(i, j)).TeamID})
                    strSQL = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
                    g_gameDB.preparedInsert(strSQL, paramList, Nothing)
                Next
                ' Works like the first-team loop but reads AllTeam2 and writes second-team names.
                ' Its credits go into the same AllAmericanPlayers and AllConfPlayers counters, so
                ' the counters do not tell first-team from second-team selections.
                For i = 1 To 5
                    paramList = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList(AllTeam2(i, j)).UniquePID})
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList(AllTeam2(i, j)).GetFirstName + " " + PlayerList(AllTeam2(i, j)).GetLastName})
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    If j = 0 Then
                        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = "All-American 2nd Team"})
                        ' A player named to both the national and a conference second team credits
                        ' the same coach once in each counter, because the two passes run at
                        ' different values of j.
                        If TeamList(PlayerList(AllTeam2(i, j)).TeamID).GetCoachID(1) > 0 Then CoachList(TeamList(PlayerList(AllTeam2(i, j)).TeamID).GetCoachID(1)).AllAmericanPlayers += 1
                    Else
                        paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = ConferenceList(j).GetConfAbbrev + " All-Conference 2nd Team"})
                        If TeamList(PlayerList(AllTeam2(i, j)).TeamID).GetCoachID(1) > 0 Then CoachList(TeamList(PlayerList(AllTeam2(i, j)).TeamID).GetCoachID(1)).AllConfPlayers += 1
                    End If
                    paramList.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = PlayerList(AllTeam2(i, j)).TeamID})
                    strSQL = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
                    g_gameDB.preparedInsert(strSQL, paramList, Nothing)
                Next
            End If
        Next

    End Sub

End Class
