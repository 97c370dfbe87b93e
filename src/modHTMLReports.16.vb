Option Strict Off
Option Explicit On

Imports System.Text

Partial Module modHTMLReports

    ''' <summary>
    ''' Writes the schedule table for one team to file number 4, which must already be open. Every
    ''' game in ScheduleList days 1 to 142 that the team plays in gets a row. Played games show the
    ''' result with the team's score first, linked to the Game&lt;GameNo&gt;.html box score, the
    ''' record through that game and the team's own high scorer, assist and rebound leaders.
    ''' </summary>
    Public Sub OutputSchedule(ByRef iTeam As Integer)
        Dim s As Integer
        Dim i As Integer
        Dim k As Integer
        Dim iOpp As Integer
        Dim iFor As Integer
        Dim iAgainst As Integer
        Dim iRank As Integer
        Dim iWins As Integer
        Dim iLosses As Integer
        Dim iLeader(3) As Integer
        Dim iLeaderVal(3) As Integer
        Dim sLeader(3) As String
        Dim sOpponent As String
        Dim sResult As String
        Dim sRecord As String
        Dim CurrentOutput As New StringBuilder

        PrintLine(4, "<h5 class='ui header'><i class='calendar icon'></i><div class='content'>Schedule</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        CurrentOutput.Append("<thead><tr><th>DATE</th><th>OPPONENT</th><th>RESULT</th><th>W-L</th><th>HIGH PTS</th><th>HIGH AST</th><th>HIGH REB</th></tr></thead>")

        CurrentOutput.Append("<tbody>")
        For s = 1 To 142
            For i = 1 To ScheduleList(s).Count
                With ScheduleList(s).Item(i)
                    If .Home = iTeam Or .Visitor = iTeam Then
                        ' The leaders always come from the team's own side of the game.
                        If .Home = iTeam Then
                            iOpp = .Visitor
                            iFor = .HomeScore
                            iAgainst = .VisitorScore
                            iRank = .VisitorRank
                            iLeader(1) = .HomeHighPointsPlayer
                            iLeaderVal(1) = .HomeHighPoints
                            iLeader(2) = .HomeHighAssistsPlayer
                            iLeaderVal(2) = .HomeHighAssists
                            iLeader(3) = .HomeHighReboundsPlayer
                            iLeaderVal(3) = .HomeHighRebounds
                        Else
                            iOpp = .Home
                            iFor = .VisitorScore
                            iAgainst = .HomeScore
                            iRank = .HomeRank
                            iLeader(1) = .VisitorHighPointsPlayer
                            iLeaderVal(1) = .VisitorHighPoints
                            iLeader(2) = .VisitorHighAssistsPlayer
                            iLeaderVal(2) = .VisitorHighAssists
                            iLeader(3) = .VisitorHighReboundsPlayer
                            iLeaderVal(3) = .VisitorHighRebounds
                        End If

                        ' An opponent of 0 is not set yet and shows TBD. Played games show the rank
                        ' stored on the game, unplayed ones the opponent's current rank.
                        If iOpp > 0 Then
                            If .HomeScore = 0 Then iRank = TeamList(iOpp).Rank
                            sOpponent = TeamList(iOpp).GetSchoolName & " " & TeamList(iOpp).GetMascotName
                            If iRank > 0 Then sOpponent = "#" & iRank & " " & sOpponent
                            sOpponent = "<a href=" & TeamList(iOpp).GetTeamAbbrev & "_Roster.html>" & sOpponent & "</a>"
                            If .Visitor = iTeam Then sOpponent = "@ " & sOpponent
                        Else
                            sOpponent = "TBD"
                        End If

                        ' Tournament games get the tournament name, conference games a "*".
                        If .Tournament Then
                            sOpponent = sOpponent & " [" & ShowTournamentName(.TournamentNumber) & "]"
                        ElseIf iOpp > 0 AndAlso TeamList(iOpp).ConferenceID = TeamList(iTeam).ConferenceID Then
                            sOpponent = sOpponent & "*"
                        End If

                        ' A home score above zero marks the game as played.
                        If .HomeScore > 0 Then
                            If iFor > iAgainst Then
                                iWins = iWins + 1
                                sResult = "<div class='ui small label' style='color: white; background-color: #24B456'>W "
                            Else
                                iLosses = iLosses + 1
                                sResult = "<div class='ui small label' style='color: white; background-color: #CE2427'>L "
                            End If
                            sResult = sResult & iFor & "-" & iAgainst
                            If .HomeOT > 0 Or .VisitorOT > 0 Then sResult = sResult & " (OT)"
                            sResult = "<a href=Game" & CStr(.GameNo) & ".html>" & sResult & "</div></a>"
                            sRecord = iWins & "-" & iLosses
                            For k = 1 To 3
                                sLeader(k) = "<a href=" & PlayerList(iLeader(k)).UniquePID & ".html>" & Trim(Mid(PlayerList(iLeader(k)).GetFirstName, 1, 1)) & ". " & PlayerList(iLeader(k)).GetLastName & "</a> " & iLeaderVal(k)
                            Next k
                        Else
                            sResult = "-"
                            sRecord = ""
                            For k = 1 To 3
                                sLeader(k) = "-"
                            Next k
                        End If

                        CurrentOutput.Append("<tr><td>" & ConvertShortDate(CInt(.GameDate + 196)) & "</td><td>" & sOpponent & "</td><td>" & sResult & "</td><td>" & sRecord & "</td><td>" & sLeader(1) & "</td><td>" & sLeader(2) & "</td><td>" & sLeader(3) & "</td></tr>")
                    End If
                End With
            Next i
        Next s
        CurrentOutput.Append("</tbody>")
        PrintLine(4, CurrentOutput.ToString)
        PrintLine(4, "</table>")

    End Sub

    ''' <summary>
    ''' Writes the team's regular-season player stats from CurrentStatsList to file number 4, per
    ''' game, as four tables: basic, shooting, advanced and miscellaneous. The columns are the ones
    ''' listed in the Stats Key that CreateTeamStatsReport prints after this call.
    ''' </summary>
    Public Sub OutputPlayerStats(ByRef iTeam As Integer)
        Dim i As Integer
        Dim k As Integer
        Dim NumPlayers As Integer
        Dim CurrentPlayers(15) As Integer
        Dim sRowStart(15) As String
        Dim sLabel As String
        Dim CurrentOutput As New StringBuilder
        Dim dShare(6) As Double
        Dim dPct(6) As Double
        Dim dPoss As Double
        Dim teamMinutes As Integer
        Dim dOn As Double
        Dim dOff As Double
        Dim sTS As String
        Dim sEFG As String
        Dim sORP As String
        Dim sDRP As String
        Dim sTRP As String
        Dim sASP As String
        Dim sSTP As String
        Dim sBLP As String
        Dim sTOV As String
        Dim sATO As String
        Dim sUSG As String
        Dim sPER As String
        Dim sDrive As String
        Dim sPASF As String
        Dim sTOT As String
        Dim sAST As String

        ' The position and player cells are the same in all four tables, so they are built once.
        NumPlayers = TeamList(iTeam).NumPlayers
        For i = 1 To NumPlayers
            CurrentPlayers(i) = TeamList(iTeam).GetCurrentPlayers(i)
            With PlayerList(CurrentPlayers(i))
                sLabel = .GetFirstName & " " & .GetLastName

                If .RedshirtUsed = True Then
                    If .Redshirt = True Then
                        sLabel = sLabel & " [" & ConvertToYear(.Experience) & "] <i class='tshirt red icon'></i>"
                    Else
                        sLabel = sLabel & " [" & ConvertToYear(.Experience) & "  - (R)]"
                    End If
                Else
                    sLabel = sLabel & " [" & ConvertToYear(.Experience) & "]"
                End If

                If .Scholarship = False Then
                    sLabel = sLabel & "<i class='walking icon'></i>"
                End If

                If .InjuryID > 0 Then
                    If .InjuryID < 55 Then
                        sLabel = "<div data-tooltip='" & InjuryList(.InjuryID).GetInjuryName & " (" & CStr(Int((100 * (InjuryList(.InjuryID).EffEndurance / 100)) / 2) + Int(InjuryList(.InjuryID).EffScoring / 2)) & "% - " & .TimeInjured & " days)' data-position='top left'>" & sLabel & " <i class='user injured red icon'></i></div>"
                    Else
                        sLabel = "<div data-tooltip='" & InjuryList(.InjuryID).GetInjuryName & " (" & CStr(Int((100 * (InjuryList(.InjuryID).EffEndurance / 100)) / 2) + Int(InjuryList(.InjuryID).EffScoring / 2)) & "% - " & .TimeInjured & " days)' data-position='top left'>" & sLabel & " <i class='user alternate slash red icon'></i></div>"
                    End If
                End If

                sRowStart(i) = "<tr><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .UniquePID & ".html>" & sLabel & "</a></td>"
            End With
        Next i

        ' Basic stats, per game.
        PrintLine(4, "<h5 class='ui header'><i class='chart bar icon'></i><div class='content'>Basic Stats</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        CurrentOutput.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>GP</th><th>GS</th><th>MIN</th><th>FGM</th><th>FGA</th><th>FG%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>ORB</th><th>DRB</th><th>TRB</th><th>AST</th><th>STL</th><th>BLK</th><th>TOV</th><th>PF</th><th>PTS</th></tr></thead>")
        CurrentOutput.Append("<tbody>")
        For i = 1 To NumPlayers
            With CurrentStatsList(CurrentPlayers(i))
                If .G > 0 Then
                    CurrentOutput.Append(sRowStart(i) & "<td>" & Format(.G, "0") & "</td><td>" & Format(.GS, "0") & "</td><td>" & Format(.MPG, "0.0") & "</td><td>" & Format(.FGM / .G, "0.0") & "</td><td>" & Format(.FGA / .G, "0.0") & "</td><td>" & Format(.FGPct, ".000") & "</td><td>" & Format(.FG3PM / .G, "0.0") & "</td><td>" & Format(.FG3PA / .G, "0.0") & "</td><td>" & Format(.FG3PPct, ".000") & "</td><td>" & Format(.FTM / .G, "0.0") & "</td><td>" & Format(.FTA / .G, "0.0") & "</td><td>" & Format(.FTPct, ".000") & "</td><td>" & Format(.ORPG, "0.0") & "</td><td>" & Format(.dRPG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.TOPG, "0.0") & "</td><td>" & Format(.Fouls / .G, "0.0") & "</td><td>" & Format(.PPG, "0.0") & "</td></tr>")
                Else
                    CurrentOutput.Append(sRowStart(i) & "<td>0</td><td>0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                End If
            End With
        Next i
        CurrentOutput.Append("</tbody>")
        PrintLine(4, CurrentOutput.ToString)
        PrintLine(4, "</table>")

        ' Shooting stats: shares of the player's attempts by range, then the percentage made from
        ' each range. Shot location 16 is 0-3 feet, 12, 13 and 15 are 3-10 feet, 8 to 11 are 10-16
        ' feet and 6 and 7 are 16 feet to the 3 point line.
        CurrentOutput = New StringBuilder
        PrintLine(4, "<h5 class='ui header'><i class='chart bar icon'></i><div class='content'>Shooting Stats</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        CurrentOutput.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>2PA</th><th>0-3A</th><th>3-10A</th><th>10-16A</th><th>16-3PA</th><th>3PA</th><th>2P%</th><th>0-3%</th><th>3-10%</th><th>10-16%</th><th>16-3P%</th><th>3P%</th></tr></thead>")
        CurrentOutput.Append("<tbody>")
        For i = 1 To NumPlayers
            With CurrentStatsList(CurrentPlayers(i))
                If .FGA > 0 Then
                    dShare(6) = .FG3PA / .FGA
                    dShare(1) = 1 - dShare(6)
                    dShare(2) = .GetFGLocA(16) / .FGA
                    dShare(3) = (.GetFGLocA(12) + .GetFGLocA(13) + .GetFGLocA(15)) / .FGA
                    dShare(4) = (.GetFGLocA(8) + .GetFGLocA(9) + .GetFGLocA(10) + .GetFGLocA(11)) / .FGA
                    dShare(5) = dShare(1) - dShare(2) - dShare(3) - dShare(4)

                    If (.FGA - .FG3PA) > 0 Then dPct(1) = (.FGM - .FG3PM) / (.FGA - .FG3PA) Else dPct(1) = 0
                    If .GetFGLocA(16) > 0 Then dPct(2) = .GetFGLocM(16) / .GetFGLocA(16) Else dPct(2) = 0
                    If (.GetFGLocA(12) + .GetFGLocA(13) + .GetFGLocA(15)) > 0 Then
                        dPct(3) = (.GetFGLocM(12) + .GetFGLocM(13) + .GetFGLocM(15)) / (.GetFGLocA(12) + .GetFGLocA(13) + .GetFGLocA(15))
                    Else
                        dPct(3) = 0
                    End If
                    If (.GetFGLocA(8) + .GetFGLocA(9) + .GetFGLocA(10) + .GetFGLocA(11)) > 0 Then
                        dPct(4) = (.GetFGLocM(8) + .GetFGLocM(9) + .GetFGLocM(10) + .GetFGLocM(11)) / (.GetFGLocA(8) + .GetFGLocA(9) + .GetFGLocA(10) + .GetFGLocA(11))
                    Else
                        dPct(4) = 0
                    End If
                    If (.GetFGLocA(6) + .GetFGLocA(7)) > 0 Then
                        dPct(5) = (.GetFGLocM(6) + .GetFGLocM(7)) / (.GetFGLocA(6) + .GetFGLocA(7))
                    Else
                        dPct(5) = 0
                    End If
                    dPct(6) = .FG3PPct

                    CurrentOutput.Append(sRowStart(i))
                    For k = 1 To 6
                        CurrentOutput.Append("<td>" & Format(dShare(k), ".000") & "</td>")
                    Next k
                    For k = 1 To 6
                        CurrentOutput.Append("<td>" & Format(dPct(k), ".000") & "</td>")
                    Next k
                    CurrentOutput.Append("</tr>")
                Else
                    CurrentOutput.Append(sRowStart(i) & "<td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td></tr>")
                End If
            End With
        Next i
        CurrentOutput.Append("</tbody>")
        PrintLine(4, CurrentOutput.ToString)
        PrintLine(4, "</table>")

        ' Advanced stats. The rate columns scale the player's share by the team totals while he
        ' was on the floor: teamMinutes / 5 is the team's game minutes, and dPoss is the team's
        ' possession estimate, averaged over both sides.
        CurrentOutput = New StringBuilder
        With TeamStatsList(iTeam)
            teamMinutes = .TeamG * 240
            dPoss = 0
            If .TeamG > 0 Then
                dPoss = 0.5 * ((.OpponentFGA + 0.4 * .OpponentFTA - 1.07 * (.OpponentOffRebounds / (.OpponentOffRebounds + .TeamDefRebounds)) * (.OpponentFGA - .OpponentFGM) + .OpponentTurnovers) + (.TeamFGA + 0.4 * .TeamFTA - 1.07 * (.TeamOffRebounds / (.TeamOffRebounds + .TeamDefRebounds)) * (.TeamFGA - .TeamFGM) + .TeamTurnovers))
            End If
        End With
        PrintLine(4, "<h5 class='ui header'><i class='chart bar icon'></i><div class='content'>Advanced Stats</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        CurrentOutput.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>ON</th><th>OFF</th><th>NET</th><th>PER</th><th>TS%</th><th>EFG%</th><th>ORB%</th><th>DRB%</th><th>TRB%</th><th>AST%</th><th>STL%</th><th>BLK%</th><th>TO%</th><th>A/TO</th><th>USG%</th></tr></thead>")
        CurrentOutput.Append("<tbody>")
        For i = 1 To NumPlayers
            With CurrentStatsList(CurrentPlayers(i))
                If .G > 0 Then
                    If .FGA > 0 Or .FTA > 0 Then
                        sTS = Format(.Points / (2 * (.FGA + (.FTA * 0.44))), ".000")
                        sEFG = Format((.FGM + (0.5 * .FG3PM)) / .FGA, ".000")
                    Else
                        sTS = ".000"
                        sEFG = ".000"
                    End If
                    If .FGA > 0 Or .FTA > 0 Or .Assists > 0 Or .Turnovers > 0 Then
                        sASP = Format((.Assists * 100) / (((.Minutes) / (teamMinutes / 5)) * TeamStatsList(iTeam).TeamFGM - .FGM), "0.0")
                        sSTP = Format((.Steals * (teamMinutes / 5) * 100) / (.Minutes * dPoss), "0.0")
                        sBLP = Format((.Blocks * (teamMinutes / 5) * 100) / (.Minutes * (TeamStatsList(iTeam).OpponentFGA - TeamStatsList(iTeam).OpponentFG3PA)), "0.0")
                        sTOV = Format((.Turnovers * 100) / ((.FGA + (.FTA * 0.44)) + .Turnovers), "0.0")
                        sORP = Format((.ORebs * (teamMinutes / 5) * 100) / (.Minutes * (TeamStatsList(iTeam).TeamOffRebounds + TeamStatsList(iTeam).OpponentDefRebounds)), "0.0")
                        sDRP = Format((.DRebs * (teamMinutes / 5) * 100) / (.Minutes * (TeamStatsList(iTeam).TeamDefRebounds + TeamStatsList(iTeam).OpponentOffRebounds)), "0.0")
                        sTRP = Format(((.ORebs + .DRebs) * (teamMinutes / 5) * 100) / (.Minutes * (TeamStatsList(iTeam).TeamOffRebounds + TeamStatsList(iTeam).TeamDefRebounds + TeamStatsList(iTeam).OpponentOffRebounds + TeamStatsList(iTeam).OpponentDefRebounds)), "0.0")
                        sUSG = Format(((.FGA + (0.44 * .FTA) + .Turnovers) * (teamMinutes / 5) * 100) / (.Minutes * (TeamStatsList(iTeam).TeamFGA + (0.44 * TeamStatsList(iTeam).TeamFTA) + TeamStatsList(iTeam).TeamTurnovers)), "0.0")
                        ' With no turnovers, A/TO shows assists per game.
                        If .Turnovers > 0 Then
                            sATO = Format(.Assists / .Turnovers, "0.0")
                        Else
                            sATO = Format(.Assists / .G, "0.0")
                        End If
                        ' PER is a weighted sum of the counting stats per minute, shown only past
                        ' 500 minutes or at 6.1 minutes per game or more.
                        If .Minutes > 500 Or .Minutes / .G >= 6.1 Then
                            sPER = Format((.FGM * 85.91 + .Steals * 53.897 + .FG3PM * 51.757 + .FTM * 46.845 + .Blocks * 39.19 + .ORebs * 39.19 + .DRebs * 14.707 + .Assists * 34.677 - (.Fouls * 17.174) - (.FTA - .FTM) * 20.091 - (.FGA - .FGM) * 39.19 - .Turnovers * 53.897) * (1 / .Minutes), "0.0")
                        Else
                            sPER = "N/A"
                        End If
                    Else
                        sASP = "0.0"
                        sSTP = "0.0"
                        sBLP = "0.0"
                        sTOV = "0.0"
                        sORP = "0.0"
                        sDRP = "0.0"
                        sTRP = "0.0"
                        sUSG = "0.0"
                        sATO = "0.0"
                        sPER = "0.0"
                    End If
                    ' ON and OFF are the +/- per 40 minutes with the player on and off the court.
                    dOn = .OnFloor / .G / (.Minutes / .G) * 40
                    dOff = .OffFloor / .G / (40 - .Minutes / .G) * 40
                    CurrentOutput.Append(sRowStart(i) & "<td>" & Format(dOn, "0.0") & "</td><td>" & Format(dOff, "0.0") & "</td><td>" & Format(dOn - dOff, "0.0") & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFG & "</td><td>" & sORP & "</td><td>" & sDRP & "</td><td>" & sTRP & "</td><td>" & sASP & "</td><td>" & sSTP & "</td><td>" & sBLP & "</td><td>" & sTOV & "</td><td>" & sATO & "</td><td>" & sUSG & "</td></tr>")
                Else
                    CurrentOutput.Append(sRowStart(i) & "<td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                End If
            End With
        Next i
        CurrentOutput.Append("</tbody>")
        PrintLine(4, CurrentOutput.ToString)
        PrintLine(4, "</table>")

        ' Miscellaneous stats, per game, with the drive, shot and touch rates.
        CurrentOutput = New StringBuilder
        PrintLine(4, "<h5 class='ui header'><i class='chart bar icon'></i><div class='content'>Miscellaneous Stats</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        CurrentOutput.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>DRVS</th><th>DRVF</th><th>STP%</th><th>TOFC</th><th>PTAL</th><th>SHTF</th><th>PA/SF</th><th>TCHS</th><th>TO/TCH</th><th>A/TCH</th><th>CHRG</th><th>TECH</th></tr></thead>")
        CurrentOutput.Append("<tbody>")
        For i = 1 To NumPlayers
            With CurrentStatsList(CurrentPlayers(i))
                If .Minutes > 0 Then
                    If .DrivesFaced > 0 Then sDrive = Format(.DrivesStopped / .DrivesFaced, ".000") Else sDrive = ".000"
                    If .ShotsFaced > 0 Then sPASF = Format(.PointsAllowed / .ShotsFaced, "0.00") Else sPASF = "0.00"
                    If .Touches > 0 Then
                        sTOT = Format(.Turnovers / .Touches, ".000")
                        sAST = Format(.Assists / .Touches, ".000")
                    Else
                        sTOT = "0.0"
                        sAST = "0.0"
                    End If
                    CurrentOutput.Append(sRowStart(i) & "<td>" & Format(.DrivesStopped / .G, "0.0") & "</td><td>" & Format(.DrivesFaced / .G, "0.0") & "</td><td>" & sDrive & "</td><td>" & Format(.TOForced / .G, "0.0") & "</td><td>" & Format(.PointsAllowed / .G, "0.0") & "</td><td>" & Format(.ShotsFaced / .G, "0.0") & "</td><td>" & sPASF & "</td><td>" & Format(.Touches / .G, "0.0") & "</td><td>" & sTOT & "</td><td>" & sAST & "</td><td>" & Format(.Charges / .G, "0.0") & "</td><td>" & Format(.Techs / .G, "0.0") & "</td></tr>")
                Else
                    CurrentOutput.Append(sRowStart(i) & "<td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                End If
            End With
        Next i
        CurrentOutput.Append("</tbody>")
        PrintLine(4, CurrentOutput.ToString)
        PrintLine(4, "</table>")

    End Sub

End Module
