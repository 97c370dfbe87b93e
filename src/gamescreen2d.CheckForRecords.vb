' Compares each player's single-game statistics from both sides of the current game against three
' record tables: the player's team, that team's conference and the whole league. When a value
' beats a table, it is written into that table. CheckForRecords walks both teams in mStats and
' mPlayers and derives fourteen values per player: ten counts, the rebound sum and three shooting
' ratios. It tests each value against entry 30 of the matching table, and every value that beats
' it goes to UpdateTeamRecord. UpdateTeamRecord finds the rank the value earns among entries 1 to
' 30, fills entry 0 with the holder's name, teams, value and season, and, when a rank was found,
' hands that rank to CascadeRecords. Because the tables are read afresh on each test, any change
' made by an earlier call is already seen when later players are checked.
Imports System.Math
Imports EVVITO.ModGlobals
Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' The outer loop covers indices 0 and 1 of mTeam, the two sides; the inner loop runs x from 1
    ''' to NumPlayers, so player slots are 1-based. Each stat goes through the same three tests in a
    ''' fixed order: the team table keyed by CStr of the team ID, then the conference table keyed by
    ''' CStr of the team's ConferenceID from TeamList, then the single league table. Comparisons are
    ''' strict, so a value equal to entry 30 is not a record.
    ''' </summary>
    Private Sub CheckForRecords()

        Dim tPlayer As Integer
        Dim x As Integer
        Dim i As Integer
        Dim y As Double
        Dim sngPercent As Double

        'check for new game records
        For tPlayer = 0 To 1

            'move through the players
            For x = 1 To mTeam(tPlayer).NumPlayers

                'FGM
                y = mStats(tPlayer, x).FGM
                ' Entry 30 is the bar to clear and is also the last slot the ranking loop in
                ' UpdateTeamRecord checks, so a value above it always receives a rank between 1
                ' and 30 there.
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("FGM") Then
                    ' The team-level call relies on the defaults sType "game" and sMain "team",
                    ' with the team ID serving as the table key.
                    Call UpdateTeamRecord("FGM", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("FGM") Then
                    ' For the conference table the conference ID is passed in the team argument;
                    ' UpdateTeamRecord uses it only as the table key and reads the holder's team
                    ' from PlayerList.
                    Call UpdateTeamRecord("FGM", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("FGM") Then
                    ' The league table is a single list, so 0 goes in the team argument; the
                    ' league branch of UpdateTeamRecord overwrites that argument with the player's
                    ' own team ID before storing it.
                    Call UpdateTeamRecord("FGM", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                'FGA
                y = mStats(tPlayer, x).FGA
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("FGA") Then
                    Call UpdateTeamRecord("FGA", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("FGA") Then
                    Call UpdateTeamRecord("FGA", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("FGA") Then
                    Call UpdateTeamRecord("FGA", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                'FTM
                y = mStats(tPlayer, x).FTM
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("FTM") Then
                    Call UpdateTeamRecord("FTM", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("FTM") Then
                    Call UpdateTeamRecord("FTM", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("FTM") Then
                    Call UpdateTeamRecord("FTM", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                'FTA
                y = mStats(tPlayer, x).FTA
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("FTA") Then
                    Call UpdateTeamRecord("FTA", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("FTA") Then
                    Call UpdateTeamRecord("FTA", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("FTA") Then
                    Call UpdateTeamRecord("FTA", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                '3PM
                y = mStats(tPlayer, x).FGM3
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("3PM") Then
                    Call UpdateTeamRecord("3PM", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("3PM") Then
                    Call UpdateTeamRecord("3PM", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("3PM") Then
                    Call UpdateTeamRecord("3PM", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                '3PA
                y = mStats(tPlayer, x).FGA3
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("3PA") Then
                    Call UpdateTeamRecord("3PA", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("3PA") Then
                    Call UpdateTeamRecord("3PA", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("3PA") Then
                    Call UpdateTeamRecord("3PA", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                'FG%
                If mStats(tPlayer, x).FGA > 8 Then
                    ' The ratio is a fraction from 0 to 1, not a percentage, and is computed only
                    ' with more than 8 attempts, that is at least 9; for example, 7 of 9 gives
                    ' about 0.778. Otherwise y is 0, which beats a table entry only if that entry
                    ' is negative, so low-attempt games cannot set this record.
                    y = CDbl(mStats(tPlayer, x).FGM) / CDbl(mStats(tPlayer, x).FGA)
                Else
                    y = 0
                End If
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("FG%") Then
                    Call UpdateTeamRecord("FG%", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("FG%") Then
                    Call UpdateTeamRecord("FG%", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("FG%") Then
                    Call UpdateTeamRecord("FG%", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                'FT%
                If mStats(tPlayer, x).FTA > 4 Then
                    ' Free throws need more than 4 attempts: 5 of 5 gives 1.0, the highest
                    ' possible ratio, while 4 of 4 is scored as 0.
                    y = CDbl(mStats(tPlayer, x).FTM) / CDbl(mStats(tPlayer, x).FTA)
                Else
                    y = 0
                End If
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("FT%") Then
                    Call UpdateTeamRecord("FT%", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("FT%") Then
                    Call UpdateTeamRecord("FT%", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("FT%") Then
                    Call UpdateTeamRecord("FT%", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                '3P%
                If mStats(tPlayer, x).FGA3 > 4 Then
                    ' The three-point ratio uses the same minimum as free throws, more than 4
                    ' attempts; for example, 4 of 6 gives about 0.667.
                    y = CDbl(mStats(tPlayer, x).FGM3) / CDbl(mStats(tPlayer, x).FGA3)
                Else
                    y = 0
                End If
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("3P%") Then
                    Call UpdateTeamRecord("3P%", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("3P%") Then
                    Call UpdateTeamRecord("3P%", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("3P%") Then
                    Call UpdateTeamRecord("3P%", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                'points
                y = mStats(tPlayer, x).Points
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("Points") Then
                    Call UpdateTeamRecord("Points", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("Points") Then
                    Call UpdateTeamRecord("Points", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("Points") Then
                    Call UpdateTeamRecord("Points", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                'assists
                y = mStats(tPlayer, x).Assists
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("Assists") Then
                    Call UpdateTeamRecord("Assists", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("Assists") Then
                    Call UpdateTeamRecord("Assists", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("Assists") Then
                    Call UpdateTeamRecord("Assists", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                'rebounds
                y = mStats(tPlayer, x).DRebs + mStats(tPlayer, x).ORebs
                ' Rebounds are kept as one record, defensive plus offensive; for example, 7 + 3
                ' gives 10.
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("Rebounds") Then
                    Call UpdateTeamRecord("Rebounds", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("Rebounds") Then
                    Call UpdateTeamRecord("Rebounds", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("Rebounds") Then
                    Call UpdateTeamRecord("Rebounds", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                'steals
                y = mStats(tPlayer, x).Steals
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("Steals") Then
                    Call UpdateTeamRecord("Steals", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("Steals") Then
                    Call UpdateTeamRecord("Steals", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("Steals") Then
                    Call UpdateTeamRecord("Steals", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

                'blocks
                y = mStats(tPlayer, x).Blocks
                If y > TeamGameRecordList.Item(CStr(mTeam(tPlayer).TeamID)).Item(30).GetRecordValue("Blocks") Then
                    Call UpdateTeamRecord("Blocks", mPlayers(tPlayer, x).PlayerID, mTeam(tPlayer).TeamID, y)
                End If
                If y > ConfGameRecordList.Item(CStr(TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID)).Item(30).GetRecordValue("Blocks") Then
                    Call UpdateTeamRecord("Blocks", mPlayers(tPlayer, x).PlayerID, TeamList.Item(mTeam(tPlayer).TeamID).ConferenceID, y, "game", "conf")
                End If
                If y > LeagueGameRecord.Item(30).GetRecordValue("Blocks") Then
                    Call UpdateTeamRecord("Blocks", mPlayers(tPlayer, x).PlayerID, 0, y, "game", "league")
                End If

            Next

        Next


    End Sub

    ''' <summary>
    ''' Records a new single-game value in one record table and ranks it. sMain picks the table
    ''' (team, conf or league) and iTeam is its key. Only sType "game" does anything, so any other
    ''' sType, or an sMain outside the three names, returns with no change. Each branch scans
    ''' entries 1 to 30 for the first stored value below dValue, takes home and opponent IDs from
    ''' mTeam, writes the holder's details to entry 0, then calls CascadeRecords with the rank when
    ''' one was found.
    ''' </summary>
    Private Sub UpdateTeamRecord(ByVal sRecord As String, ByVal lPid As Integer, ByVal iTeam As Integer, ByVal dValue As Double, Optional ByVal sType As String = "game", Optional ByVal sMain As String = "team")

        Dim i As Integer
        Dim j As Integer
        Dim h As Integer
        Dim p1 As Integer
        Dim p2 As Integer
        Dim dVal As Double

        dVal = dValue
        If sMain = "team" Then
            If sType = "game" Then
                ' h stays 0 if no entry from 1 to 30 is below dVal; entry 0 is still written in
                ' that case, but CascadeRecords is skipped.
                h = 0
                i = 1
                ' The first entry whose value is below dVal gives the rank h. If entries 1 to 3
                ' hold 40, 35 and 30 and dVal is 33, i=1 and i=2 fail and h becomes 3. Ties fail
                ' the strict test, so a value equal to an existing entry ranks after it.
                Do

                    'see if we have found a record
                    If TeamGameRecordList.Item(CStr(iTeam)).Item(i).GetRecordValue(sRecord) < dVal Then
                        h = i
                        ' Exit Do stops at the first qualifying entry, so h is the smallest
                        ' qualifying index.
                        Exit Do
                    End If

                    i = i + 1
                Loop Until i > 30

                ' When the record holder's team is mTeam(0), the other side, mTeam(1), is stored
                ' as the opponent and mTeam(0) as the home team.
                If mTeam(0).TeamID = iTeam Then
                    p1 = mTeam(1).TeamID
                    p2 = mTeam(0).TeamID
                Else
                    p1 = mTeam(0).TeamID
                    p2 = mTeam(0).TeamID
                End If

                ' Entry 0 of the table collects every field of the new record for sRecord: the
                ' holder's first and last name from PlayerList, the home and opponent IDs, the
                ' team, and the unrounded dValue.
                With PlayerList.Item(CStr(lPid))
                    TeamGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordFirstName(sRecord, .GetFirstName)
                    TeamGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordLastName(sRecord, .GetLastName)
                    TeamGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordHome(sRecord, p2)
                    TeamGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordOpp(sRecord, p1)
                    TeamGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordTeam(sRecord, iTeam)
                    TeamGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordValue(sRecord, dValue)
                End With

                ' The season stamp is set outside the With block because it comes from League
                ' rather than from the player.
                TeamGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordYear(sRecord, League.SeasonID)

                ' This runs only after entry 0 holds the new record's fields, and only when h is
                ' between 1 and 30.
                If h > 0 Then TeamGameRecordList.Item(CStr(iTeam)).CascadeRecords(sRecord, h)

            End If
        ElseIf sMain = "conf" Then
            ' Same steps as the team branch, but iTeam here is a conference ID, used only as the
            ' key of ConfGameRecordList.
            If sType = "game" Then
                h = 0
                i = 1
                Do

                    'see if we have found a record
                    If ConfGameRecordList.Item(CStr(iTeam)).Item(i).GetRecordValue(sRecord) < dVal Then
                        h = i
                        Exit Do
                    End If

                    i = i + 1
                Loop Until i > 30

                ' The conference key says nothing about the game's teams, so the holder's team is
                ' read from PlayerList. It decides home and opponent and is stored as the record's
                ' team.
                If mTeam(0).TeamID = PlayerList.Item(lPid).TeamID Then
                    p1 = mTeam(1).TeamID
                    p2 = mTeam(0).TeamID
                Else
                    p1 = mTeam(0).TeamID
                    p2 = mTeam(0).TeamID
                End If


                With PlayerList.Item(CStr(lPid))
                    ConfGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordFirstName(sRecord, .GetFirstName)
                    ConfGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordLastName(sRecord, .GetLastName)
                    ConfGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordHome(sRecord, p2)
                    ConfGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordOpp(sRecord, p1)
                    ConfGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordTeam(sRecord, PlayerList.Item(lPid).TeamID)
                    ConfGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordValue(sRecord, dValue)
                End With

                ConfGameRecordList.Item(CStr(iTeam)).Item(0).SetRecordYear(sRecord, League.SeasonID)

                If h > 0 Then ConfGameRecordList.Item(CStr(iTeam)).CascadeRecords(sRecord, h)

            End If
        ElseIf sMain = "league" Then
            ' The league branch has one table, LeagueGameRecord, indexed directly with no key.
            If sType = "game" Then
                h = 0
                i = 1
                Do

                    'see if we have found a record
                    If LeagueGameRecord.Item(i).GetRecordValue(sRecord) < dVal Then
                        h = i
                        Exit Do
                    End If

                    i = i + 1
                Loop Until i > 30

                ' The incoming iTeam, 0 from CheckForRecords, is replaced with the holder's team
                ' ID. Both the home and opponent choice and the stored team therefore refer to the
                ' player's side.
                iTeam = PlayerList.Item(lPid).TeamID
                If mTeam(0).TeamID = iTeam Then
                    p1 = mTeam(1).TeamID
                    p2 = mTeam(0).TeamID
                Else
                    p1 = mTeam(0).TeamID
                    p2 = mTeam(0).TeamID
                End If

                With PlayerList.Item(CStr(lPid))
                    LeagueGameRecord.Item(0).SetRecordFirstName(sRecord, .GetFirstName)
                    LeagueGameRecord.Item(0).SetRecordLastName(sRecord, .GetLastName)
                    LeagueGameRecord.Item(0).SetRecordHome(sRecord, p2)
                    LeagueGameRecord.Item(0).SetRecordOpp(sRecord, p1)
                    LeagueGameRecord.Item(0).SetRecordTeam(sRecord, iTeam)
                    LeagueGameRecord.Item(0).SetRecordValue(sRecord, dValue)
                End With

                LeagueGameRecord.Item(0).SetRecordYear(sRecord, League.SeasonID)

                ' CascadeRecords is called on the league list itself rather than on an entry
                ' looked up by key.
                If h > 0 Then LeagueGameRecord.CascadeRecords(sRecord, h)

            End If
        End If

    End Sub
End Class
