' Chooses the season's award winners and reports progress to the page through updateProgress
' JavaScript calls. loadCalculateWinners runs the award sections in a fixed order: Most
' Outstanding Player, Player, Defensive Player, Coach and Freshman of the Year, then the
' all-conference teams. Each section calls SortPlayerLeaders, which refills the shared sPlayerList
' array with IDs so that entry 1 is the leader. The section then reads its winners from that
' array, overall at index 0 and per conference at index k. Winners are left in class-level arrays
' such as POY, DPOY, COY, FOY, AllTeam1 and AllTeam2 rather than returned. Because every sort
' overwrites sPlayerList, each section must read it before the next sort runs.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports System.Object
Imports ElectricUI
Imports edtFTPnet

Partial Public Class yearawards
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Fills the award arrays in place and returns Nothing. Progress is a percentage of iIncrements
    ''' over iProgress, and iIncrements grows by one on every conference pass of every section.
    ''' </summary>
    Public Function loadCalculateWinners(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim j, k, sTmp As Integer
        Dim bExists As Boolean
        Dim sTable As String
        Dim sResults() As String
        Dim iNumResults As Integer
        Dim iUserID, iTmp As Integer
        Dim sRank As String
        Dim iValidRank As Integer
        Dim iResults() As Integer


        webui.executeJavaScript("updateProgress(0, 'Choosing Award Winners')")
        ' Denominator for the progress bar. For example, with 10 conferences iProgress is 51, so
        ' after the first section's 11 passes iTmp becomes Int(11 / 51 * 100) = 21.
        iProgress = (ConferenceList.Count * 5) + 1
        iIncrements = 0

        ' A zero in AllTeam1 or AllTeam2 marks an empty slot, and the all-conference placement
        ' below only fills slots that are still zero. The first index is the slot (1 to 5) and the
        ' second is the conference (1 to 33). Column 0 is not cleared here because it is filled
        ' directly from the Norton list.
        For k = 1 To 5
            For j = 1 To 33
                AllTeam1(k, j) = 0
                AllTeam2(k, j) = 0
            Next j
        Next k

        ' iTmp has not been assigned yet, so this first step reports 0.
        webui.executeJavaScript("updateProgress('" & iTmp & "', 'Choosing Player of the Year')")
        Norton = League.GetNortonList(1)
        SortPlayerLeaders("MOP", 0)
        ' The MOP sort ranks tournament stats of the winning team, so entry 1 is that team's top
        ' scorer.
        MOP = CInt(sPlayerList(1))
        ' The POY ranking is built once over all players (iConf 0) and reused for every
        ' conference. Scanning it in order finds each conference's best player.
        SortPlayerLeaders("POY", 0)
        ' Index 0 is the overall award and 1 to Count are conferences. Conferences abbreviated
        ' "Ind" get no winner, and their array entries are left as they were.
        For k = 0 To ConferenceList.Count
            bExists = True
            If (k > 0 AndAlso ConferenceList(k).GetConfAbbrev = "Ind") Then bExists = False
            If (bExists) Then
                If (k = 0) Then
                    POY(k) = sPlayerList(1)
                Else
                    With PlayerList
                        For j = 1 To .Count
                            ' The list is in descending score order, so the first player whose
                            ' team belongs to conference k is that conference's winner.
                            If (TeamList(PlayerList(sPlayerList(j)).TeamID).ConferenceID = k) Then
                                POY(k) = sPlayerList(j)
                                ' Setting j to the loop bound makes Next step past it, which ends
                                ' the scan after the first match.
                                j = PlayerList.Count()
                            End If
                        Next j
                    End With
                End If
            End If
            ' Counted on every pass, including skipped "Ind" conferences, so progress advances
            ' evenly.
            iIncrements = iIncrements + 1
            iTmp = CInt(Int((iIncrements / iProgress) * 100))
        Next k

        'Defensive Player of the Year
        webui.executeJavaScript("updateProgress('" & iTmp & "', 'Choosing Defensive Player of the Year')")
        ' Same scheme as the POY section, but ranked by the defensive score in SortPlayerLeaders.
        SortPlayerLeaders("DPOY", 0)
        For k = 0 To ConferenceList.Count
            bExists = True
            If (k > 0 AndAlso ConferenceList(k).GetConfAbbrev = "Ind") Then bExists = False
            If (bExists) Then
                If (k = 0) Then
                    DPOY(k) = sPlayerList(1)
                Else
                    With PlayerList
                        For j = 1 To .Count
                            If (TeamList(PlayerList(sPlayerList(j)).TeamID).ConferenceID = k) Then
                                DPOY(k) = sPlayerList(j)
                                j = PlayerList.Count()
                            End If
                        Next j
                    End With
                End If
            End If
            iIncrements = iIncrements + 1
            iTmp = CInt(Int((iIncrements / iProgress) * 100))
        Next k

        'Coach of the Year
        webui.executeJavaScript("updateProgress('" & iTmp & "', 'Choosing Coach of the Year')")
        For k = 0 To ConferenceList.Count
            bExists = True
            If (k > 0 AndAlso ConferenceList(k).GetConfAbbrev = "Ind") Then bExists = False
            If (bExists) Then
                ' Coach scoring differs between the overall award (wins and RPI) and a conference
                ' (wins and roster credits), so the list is rebuilt for each k. Here
                ' sPlayerList(1) holds a TeamID, not a player ID.
                SortPlayerLeaders("COY", k)
                COY(k) = sPlayerList(1)
            End If
            iIncrements = iIncrements + 1
            iTmp = CInt(Int((iIncrements / iProgress) * 100))
        Next k

        'Freshman of the Year
        webui.executeJavaScript("updateProgress('" & iTmp & "', 'Choosing Freshman of the Year')")
        SortPlayerLeaders("FOY", 0)
        For k = 0 To ConferenceList.Count
            bExists = True
            If (k > 0 AndAlso ConferenceList(k).GetConfAbbrev = "Ind") Then bExists = False
            If (bExists) Then
                If (k = 0) Then
                    FOY(k) = sPlayerList(1)
                Else
                    With PlayerList
                        For j = 1 To .Count
                            ' Unlike the POY and DPOY scans, this skips teamless entries before
                            ' TeamList is indexed by TeamID.
                            If (PlayerList(sPlayerList(j)).TeamID > 0) Then
                                If (TeamList(PlayerList(sPlayerList(j)).TeamID).ConferenceID = k) Then
                                    FOY(k) = sPlayerList(j)
                                    j = PlayerList.Count()
                                End If
                            End If
                        Next j
                    End With
                End If
            End If
            iIncrements = iIncrements + 1
            iTmp = CInt(Int((iIncrements / iProgress) * 100))
        Next k

        'All Conference Team
        webui.executeJavaScript("updateProgress('" & iTmp & "', 'Choosing All Conference Teams')")
        SortPlayerLeaders("AllTeam", 0)
        For k = 0 To ConferenceList.Count
            bExists = True
            If (k > 0 AndAlso ConferenceList(k).GetConfAbbrev = "Ind") Then bExists = False
            If (bExists) Then
                If (k = 0) Then
                    ' The overall teams come straight from the Norton list, with entries 1 to 5
                    ' forming the first team and 6 to 10 the second.
                    For j = 1 To 5
                        AllTeam1(j, 0) = League.GetNortonList(j)
                        AllTeam2(j, 0) = League.GetNortonList(j + 5)
                    Next j
                Else
                    ' iTmp is borrowed as the count of slots filled for this conference. It is
                    ' overwritten with the progress percentage after the conference finishes.
                    iTmp = 0
                    With PlayerList
                        For j = 1 To .Count
                            ' Entries with a value of zero carry no player and are skipped.
                            If (CDbl(sPlayerList(j)) > 0) Then
                                If (PlayerList(sPlayerList(j)).TeamID > 0) Then
                                    If (TeamList(PlayerList(sPlayerList(j)).TeamID).ConferenceID = k) Then
                                        ' Each position may fill only a window of slots: 1 takes
                                        ' slots 1 to 2, 2 takes 1 to 3, 3 takes 2 to 4, 4 takes 3
                                        ' to 5, and any other position takes 4 to 5. A player goes
                                        ' into the first empty slot of that window on the first
                                        ' team, otherwise on the second team, otherwise nowhere.
                                        ' For example, a position 1 player ranked after two others
                                        ' already in first-team slots 1 and 2 lands in second-team
                                        ' slot 1.
                                        If (PlayerList(sPlayerList(j)).Position = 1) Then
                                            ' bExists is reused here to mean "this player was
                                            ' placed", so the second-team search runs only when
                                            ' the first team had no room.
                                            bExists = False
                                            For sTmp = 1 To 2
                                                If (AllTeam1(sTmp, k) = 0) Then
                                                    AllTeam1(sTmp, k) = sPlayerList(j)
                                                    bExists = True
                                                    ' Jumping sTmp to the window's end stops the search
                                                    ' at the first empty slot, so one player fills at
                                                    ' most one slot.
                                                    sTmp = 2
                                                    iTmp = iTmp + 1
                                                End If
                                            Next sTmp
                                            If (Not bExists) Then
                                                For sTmp = 1 To 2
                                                    If (AllTeam2(sTmp, k) = 0) Then
                                                        AllTeam2(sTmp, k) = sPlayerList(j)
                                                        bExists = True
                                                        sTmp = 2
                                                        iTmp = iTmp + 1
                                                    End If
                                                Next sTmp
                                            End If
                                        ElseIf (PlayerList(sPlayerList(j)).Position = 2) Then
                                            bExists = False
                                            For sTmp = 1 To 3
                                                If (AllTeam1(sTmp, k) = 0) Then
                                                    AllTeam1(sTmp, k) = sPlayerList(j)
                                                    bExists = True
                                                    sTmp = 3
                                                    iTmp = iTmp + 1
                                                End If
                                            Next sTmp
                                            If (Not bExists) Then
                                                For sTmp = 1 To 3
                                                    If (AllTeam2(sTmp, k) = 0) Then
                                                        AllTeam2(sTmp, k) = sPlayerList(j)
                                                        bExists = True
                                                        sTmp = 3
                                                        iTmp = iTmp + 1
                                                    End If
                                                Next sTmp
                                            End If
                                        ElseIf (PlayerList(sPlayerList(j)).Position = 3) Then
                                            bExists = False
                                            For sTmp = 2 To 4
                                                If (AllTeam1(sTmp, k) = 0) Then
                                                    AllTeam1(sTmp, k) = sPlayerList(j)
                                                    bExists = True
                                                    sTmp = 4
                                                    iTmp = iTmp + 1
                                                End If
                                            Next sTmp
                                            If (Not bExists) Then
                                                For sTmp = 2 To 4
                                                    If (AllTeam2(sTmp, k) = 0) Then
                                                        AllTeam2(sTmp, k) = sPlayerList(j)
                                                        bExists = True
                                                        sTmp = 4
                                                        iTmp = iTmp + 1
                                                    End If
                                                Next sTmp
                                            End If
                                        ElseIf (PlayerList(sPlayerList(j)).Position = 4) Then
                                            bExists = False
                                            For sTmp = 3 To 5
                                                If (AllTeam1(sTmp, k) = 0) Then
                                                    AllTeam1(sTmp, k) = sPlayerList(j)
                                                    bExists = True
                                                    sTmp = 5
                                                    iTmp = iTmp + 1
                                                End If
                                            Next sTmp
                                            If (Not bExists) Then
                                                For sTmp = 3 To 5
                                                    If (AllTeam2(sTmp, k) = 0) Then
                                                        AllTeam2(sTmp, k) = sPlayerList(j)
                                                        bExists = True
                                                        sTmp = 5
                                                        iTmp = iTmp + 1
                                                    End If
                                                Next sTmp
                                            End If
                                        Else
                                            bExists = False
                                            For sTmp = 4 To 5
                                                If (AllTeam1(sTmp, k) = 0) Then
                                                    AllTeam1(sTmp, k) = sPlayerList(j)
                                                    bExists = True
                                                    sTmp = 5
                                                    iTmp = iTmp + 1
                                                End If
                                            Next sTmp
                                            If (Not bExists) Then
                                                For sTmp = 4 To 5
                                                    If (AllTeam2(sTmp, k) = 0) Then
                                                        AllTeam2(sTmp, k) = sPlayerList(j)
                                                        bExists = True
                                                        sTmp = 5
                                                        iTmp = iTmp + 1
                                                    End If
                                                Next sTmp
                                            End If
                                        End If
                                        ' Ten means all five slots on both teams are filled, so
                                        ' the rest of the ranking is not scanned.
                                        If (iTmp = 10) Then j = PlayerList.Count()
                                    End If
                                End If
                            End If
                        Next j
                    End With
                End If
            End If
            iIncrements = iIncrements + 1
            iTmp = CInt(Int((iIncrements / iProgress) * 100))
        Next k

        ' The finish step always reports 100, whatever iIncrements has reached.
        iTmp = 100
        webui.executeJavaScript("updateProgress('" & iTmp & "', 'Finished')")

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a ranking for the award named by sType and writes it to sPlayerList, so callers read
    ''' entry 1 as the leader. Players (or teams, for "COY") are added to a clsSortedList keyed by a
    ''' zero-padded score string; for "COY", iConf 0 means all teams and any other value means that
    ''' conference. The list is sorted and then copied from its last item backward. For "POY",
    ''' "DPOY", "FOY" and "AllTeam", iConf 0 means all players, while any other value restricts to
    ''' that conference.
    ''' </summary>
    Sub SortPlayerLeaders(ByVal sType As String, ByVal iConf As Integer)
        Dim i, j, k, iCount, iCount2 As Integer
        Dim sPosition As String
        Dim CurrentSorted As New clsSortedList
        Dim iScore As Integer

        ' Clears the previous ranking so no entries from an earlier sort remain in the array.
        Array.Clear(sPlayerList, 0, sPlayerList.Length)
        CurrentSorted.Clear()
        iCount = 1
        sPosition = ""

        ' The winner of ScheduleList(142)(1) is the side with the higher score, and a tie gives
        ' the visitor. Only that team's players are ranked, using tournament stats.
        If (sType = "MOP") Then
            'Most Outstanding Player (Final Four MOP)
            If (ScheduleList(142)(1).HomeScore > ScheduleList(142)(1).VisitorScore) Then
                i = ScheduleList(142)(1).Home
            Else
                i = ScheduleList(142)(1).Visitor
            End If
            With PlayerList
                For k = 1 To .Count
                    ' PlayerList and TourneyStatsList are indexed by the same k, so entry k of
                    ' each describes the same player. Entries with no games and TournamentID 1 are
                    ' left out.
                    If (PlayerList(k).TeamID = i AndAlso Not (TourneyStatsList(k).G = 0 And TourneyStatsList(k).TournamentID = 1)) Then
                        sPosition = "Off"
                        With TourneyStatsList(k)
                            ' Offensive score is every counting stat minus half the turnovers. For
                            ' example, 500 points, 100 + 150 rebounds, 80 assists, 10 blocks and
                            ' 30 steals with 61 turnovers gives 870 - 30.5 = 839.5, which CInt
                            ' rounds to even as 840.
                            iScore = CInt(.Points + .ORebs + .DRebs + .Assists + .Blocks + .Steals - (.Turnovers / 2))
                            ' A score of zero or below is raised to 1, so every ranked player has
                            ' a positive key.
                            If (iScore <= 0) Then iScore = 1
                            ' Padding to five digits makes string order match numeric order, for
                            ' example "00087" before "00840". This holds for scores from 0 to
                            ' 99999.
                            CurrentSorted.Add(.PlayerID, Format(iScore, "00000"))
                        End With
                        iCount = iCount + 1
                    End If
                Next k
            End With
        ElseIf (sType = "COY") Then
            If (iConf = 0) Then
                For k = 1 To TeamList.Count
                    iScore = 0
                    If (TeamList(k).Wins > 0) Then
                        ' The overall coach score is wins times RPI times ten, truncated. For
                        ' example, 25 wins with an RPI of 0.6 gives 150, and a team with no wins
                        ' scores 0.
                        iScore = CInt(Int(TeamList(k).Wins * (TeamList(k).RPI * 10)))
                    End If
                    CurrentSorted.Add(TeamList(k).TeamID, Format(iScore, "00000"))
                    iCount = iCount + 1
                Next k
            Else
                ' Conference coaches are scored on the team's roster, using conference team
                ' numbers from GetTeams.
                For k = 1 To ConferenceList(iConf).NumTeams
                    i = ConferenceList(iConf).GetTeams(k)
                    iScore = 0
                    ' Averages the Credits of the first eight depth-chart players, or of the whole
                    ' roster when it has fewer than eight.
                    If (TeamList(i).NumPlayers >= 8) Then
                        For j = 1 To 8
                            iScore = iScore + PlayerList(TeamList(i).GetDepthChart(j)).Credits
                        Next j
                        iScore = CInt(Int(iScore / 8))
                    Else
                        For j = 1 To TeamList(i).NumPlayers
                            iScore = iScore + PlayerList(TeamList(i).GetDepthChart(j)).Credits
                        Next j
                        iScore = CInt(Int(iScore / TeamList(i).NumPlayers))
                    End If
                    If (TeamList(i).Wins > 0) Then
                        ' A lower average roster credit raises the score. For example, 20 wins
                        ' with an average of 500 gives 20 * (2 - 0.5) = 30.
                        iScore = CInt(Int(TeamList(i).Wins * (2 - iScore / 1000)))
                    Else
                        iScore = 0
                    End If
                    CurrentSorted.Add(TeamList(i).TeamID, Format(iScore, "00000"))
                    iCount = iCount + 1
                Next k
            End If
        Else   'Main Section
            With PlayerList
                For k = 1 To .Count
                    ' Players without a team are never ranked, which keeps the TeamList lookups
                    ' below valid.
                    If (.Item(k).TeamID > 0) Then
                        If (sType = "POY") Then
                            If (iConf = 0) Then 'get all players
                                'get only the players with stats
                                If (CurrentStatsList(k).G = 0) Then
                                    GoTo NextItem
                                End If
                            Else
                                ' Or evaluates both sides, so the conference lookup runs even for
                                ' players with no games. The TeamID check above keeps that lookup
                                ' in range.
                                If (CurrentStatsList(k).G = 0 Or TeamList(.Item(k).TeamID).ConferenceID <> iConf) Then GoTo NextItem
                            End If
                            sPosition = "Off"
                        ElseIf (sType = "DPOY") Then
                            If (iConf = 0) Then 'get all players
                                'get only the players with stats
                                If (CurrentStatsList(k).G = 0) Then
                                    GoTo NextItem
                                End If
                            Else
                                If (CurrentStatsList(k).G = 0 Or TeamList(.Item(k).TeamID).ConferenceID <> iConf) Then GoTo NextItem
                            End If
                            sPosition = "Def"
                        ElseIf (sType = "FOY") Then
                            If (iConf = 0) Then 'get all players
                                'get only the players with stats
                                If (CurrentStatsList(k).G = 0 Or .Item(k).Experience > 1) Then
                                    GoTo NextItem
                                End If
                            Else
                                If (CurrentStatsList(k).G = 0 Or .Item(k).Experience > 1 Or TeamList(.Item(k).TeamID).ConferenceID <> iConf) Then GoTo NextItem
                            End If
                            sPosition = "Off"
                        ElseIf (sType = "AllTeam") Then
                            If (iConf = 0) Then 'get all players
                                'get only the players with stats
                                If (CurrentStatsList(k).G = 0) Then
                                    GoTo NextItem
                                End If
                            Else
                                If (CurrentStatsList(k).G = 0 Or TeamList(.Item(k).TeamID).ConferenceID <> iConf) Then GoTo NextItem
                            End If
                            sPosition = "Off"
                        End If
                        If (sPosition = "Off") Then
                            With CurrentStatsList(k)
                                iScore = CInt(.Points + .ORebs + .DRebs + .Assists + .Blocks + .Steals - (.Turnovers / 2))
                                If (iScore <= 0) Then iScore = 1
                                CurrentSorted.Add(.PlayerID, Format(iScore, "00000"))
                            End With
                            iCount = iCount + 1
                        ElseIf (sPosition = "Def") Then
                            With CurrentStatsList(k)
                                ' Defensive score combines a quarter of defensive rebounds,
                                ' blocks, steals, forced turnovers and four times GetDefender(1),
                                ' minus points allowed per 100 shots faced. For example, 120
                                ' defensive rebounds, 20 blocks, 40 steals, 35 forced turnovers,
                                ' 90 points on 100 shots and a rating of 15 gives 30 + 20 + 40 +
                                ' 35 - 90 + 60 = 95.
                                If (.ShotsFaced >= 80) Then
                                    iScore = CInt(Int(.DRebs / 4) + .Blocks + .Steals + .TOForced - ((.PointsAllowed / .ShotsFaced) * 100) + (PlayerList(k).GetDefender(1) * 4))
                                Else
                                    ' Below 80 shots faced, including zero where the division
                                    ' could not be done, a flat 40 is subtracted instead of the
                                    ' points-allowed rate.
                                    iScore = CInt(Int(.DRebs / 4) + .Blocks + .Steals + .TOForced - 40 + (PlayerList(k).GetDefender(1) * 4))
                                End If
                                ' Unlike the offensive score, defensive scores are not raised to a
                                ' minimum of 1.
                                CurrentSorted.Add(.PlayerID, Format(iScore, "00000"))
                            End With
                            iCount = iCount + 1
                        End If
                    End If
NextItem:
                Next k
            End With
        End If
        PSDoevents()
        CurrentSorted.Sort() 'Sort
        iCount2 = CurrentSorted.Count
        ' Copies exactly 5280 entries, taking items from index Count downward, so the last item
        ' after Sort becomes sPlayerList(1).
        For k = 1 To 5280
            sPlayerList(k) = CurrentSorted.Item(iCount2)
            iCount2 = iCount2 - 1
        Next k
    End Sub

End Class
