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
        Dim iOpp As Integer
        Dim iFor As Integer
        Dim iAgainst As Integer
        Dim iRank As Integer
        Dim iWins As Integer
        Dim iLosses As Integer
        Dim sOpponent As String
        Dim sResult As String
        Dim sRecord As String
        Dim sLeaders As String
        Dim CurrentOutput As New StringBuilder

        For s = 1 To 142
            For i = 1 To ScheduleList(s).Count
                With ScheduleList(s).Item(i)
                    If .Home = iTeam Or .Visitor = iTeam Then
                        If .Home = iTeam Then
                            iOpp = .Visitor
                            iFor = .HomeScore
                            iAgainst = .VisitorScore
                            iRank = .VisitorRank
                        Else
                            iOpp = .Home
                            iFor = .VisitorScore
                            iAgainst = .HomeScore
                            iRank = .HomeRank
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
                            ' The leaders always come from the team's own side of the game.
                            If .Home = iTeam Then
                                sLeaders = LeaderCell(.HomeHighPointsPlayer, .HomeHighPoints) & LeaderCell(.HomeHighAssistsPlayer, .HomeHighAssists) & LeaderCell(.HomeHighReboundsPlayer, .HomeHighRebounds)
                            Else
                                sLeaders = LeaderCell(.VisitorHighPointsPlayer, .VisitorHighPoints) & LeaderCell(.VisitorHighAssistsPlayer, .VisitorHighAssists) & LeaderCell(.VisitorHighReboundsPlayer, .VisitorHighRebounds)
                            End If
                        Else
                            sResult = "-"
                            sRecord = ""
                            sLeaders = "<td>-</td><td>-</td><td>-</td>"
                        End If

                        CurrentOutput.Append("<tr><td>" & ConvertShortDate(.GameDate + 196) & "</td><td>" & sOpponent & "</td><td>" & sResult & "</td><td>" & sRecord & "</td>" & sLeaders & "</tr>")
                    End If
                End With
            Next i
        Next s

        PrintReportTable("calendar", "Schedule", "DATE,OPPONENT,RESULT,W-L,HIGH PTS,HIGH AST,HIGH REB", CurrentOutput)

    End Sub

    ''' <summary>
    ''' Returns one leader cell of the schedule table: the player's initial and last name, linked
    ''' to his page, then the value.
    ''' </summary>
    Private Function LeaderCell(ByRef iPlayer As Integer, ByRef iValue As Integer) As String
        With PlayerList(iPlayer)
            LeaderCell = "<td><a href=" & .UniquePID & ".html>" & Trim(Mid(.GetFirstName, 1, 1)) & ". " & .GetLastName & "</a> " & iValue & "</td>"
        End With
    End Function

    ''' <summary>
    ''' Writes the team's regular-season player stats from CurrentStatsList to file number 4, per
    ''' game, as four tables: basic, shooting, advanced and miscellaneous. The columns are the ones
    ''' listed in the Stats Key that CreateTeamStatsReport prints after this call.
    ''' </summary>
    Public Sub OutputPlayerStats(ByRef iTeam As Integer)
        Dim i As Integer
        Dim k As Integer
        Dim iPlayer As Integer
        Dim sRowStart As String
        Dim BasicOutput As New StringBuilder
        Dim ShootingOutput As New StringBuilder
        Dim AdvancedOutput As New StringBuilder
        Dim MiscOutput As New StringBuilder
        Dim iAttempts(5) As Integer
        Dim iMade(5) As Integer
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

        ' The advanced rate columns scale the player's share by the team totals while he was on
        ' the floor: teamMinutes / 5 is the team's game minutes, and dPoss is the team's possession
        ' estimate, averaged over both sides.
        With TeamStatsList(iTeam)
            teamMinutes = .TeamG * 240
            dPoss = 0
            If .TeamG > 0 Then
                dPoss = 0.5 * ((.OpponentFGA + 0.4 * .OpponentFTA - 1.07 * (.OpponentOffRebounds / (.OpponentOffRebounds + .TeamDefRebounds)) * (.OpponentFGA - .OpponentFGM) + .OpponentTurnovers) + (.TeamFGA + 0.4 * .TeamFTA - 1.07 * (.TeamOffRebounds / (.TeamOffRebounds + .OpponentDefRebounds)) * (.TeamFGA - .TeamFGM) + .TeamTurnovers))
            End If
        End With

        ' Each player gets a row in each of the four tables, and the position and player cells are
        ' the same in all of them.
        For i = 1 To TeamList(iTeam).NumPlayers
            iPlayer = TeamList(iTeam).GetCurrentPlayers(i)
            sRowStart = "<tr><td>" & ConvertPosition(PlayerList(iPlayer).Position) & "</td><td><a href=" & PlayerList(iPlayer).UniquePID & ".html>" & GetPlayerLabel(iPlayer) & "</a></td>"

            With CurrentStatsList(iPlayer)
                ' Basic stats, per game.
                If .G > 0 Then
                    BasicOutput.Append(sRowStart & "<td>" & Format(.G, "0") & "</td><td>" & Format(.GS, "0") & "</td><td>" & Format(.MPG, "0.0") & "</td><td>" & Format(.FGM / .G, "0.0") & "</td><td>" & Format(.FGA / .G, "0.0") & "</td><td>" & Format(.FGPct, ".000") & "</td><td>" & Format(.FG3PM / .G, "0.0") & "</td><td>" & Format(.FG3PA / .G, "0.0") & "</td><td>" & Format(.FG3PPct, ".000") & "</td><td>" & Format(.FTM / .G, "0.0") & "</td><td>" & Format(.FTA / .G, "0.0") & "</td><td>" & Format(.FTPct, ".000") & "</td><td>" & Format(.ORPG, "0.0") & "</td><td>" & Format(.dRPG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.TOPG, "0.0") & "</td><td>" & Format(.Fouls / .G, "0.0") & "</td><td>" & Format(.PPG, "0.0") & "</td></tr>")
                Else
                    BasicOutput.Append(sRowStart & "<td>0</td><td>0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                End If

                ' Shooting stats: shares of the player's attempts by range, then the percentage
                ' made from each range. Range 1 is every 2 point shot, 2 is shot location 16 (0-3
                ' feet), 3 is locations 12, 13 and 15 (3-10 feet), 4 is 8 to 11 (10-16 feet) and
                ' 5 is 6 and 7 (16 feet to the 3 point line).
                If .FGA > 0 Then
                    iAttempts(1) = .FGA - .FG3PA
                    iMade(1) = .FGM - .FG3PM
                    iAttempts(2) = .GetFGLocA(16)
                    iMade(2) = .GetFGLocM(16)
                    iAttempts(3) = .GetFGLocA(12) + .GetFGLocA(13) + .GetFGLocA(15)
                    iMade(3) = .GetFGLocM(12) + .GetFGLocM(13) + .GetFGLocM(15)
                    iAttempts(4) = .GetFGLocA(8) + .GetFGLocA(9) + .GetFGLocA(10) + .GetFGLocA(11)
                    iMade(4) = .GetFGLocM(8) + .GetFGLocM(9) + .GetFGLocM(10) + .GetFGLocM(11)
                    iAttempts(5) = .GetFGLocA(6) + .GetFGLocA(7)
                    iMade(5) = .GetFGLocM(6) + .GetFGLocM(7)

                    ' The share of range 5 is what the 2 point share leaves after ranges 2 to 4.
                    dShare(6) = .FG3PA / .FGA
                    dShare(1) = 1 - dShare(6)
                    For k = 2 To 4
                        dShare(k) = iAttempts(k) / .FGA
                    Next k
                    dShare(5) = dShare(1) - dShare(2) - dShare(3) - dShare(4)

                    For k = 1 To 5
                        If iAttempts(k) > 0 Then dPct(k) = iMade(k) / iAttempts(k) Else dPct(k) = 0
                    Next k
                    dPct(6) = .FG3PPct

                    ShootingOutput.Append(sRowStart)
                    For k = 1 To 6
                        ShootingOutput.Append("<td>" & Format(dShare(k), ".000") & "</td>")
                    Next k
                    For k = 1 To 6
                        ShootingOutput.Append("<td>" & Format(dPct(k), ".000") & "</td>")
                    Next k
                    ShootingOutput.Append("</tr>")
                Else
                    ShootingOutput.Append(sRowStart & "<td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td></tr>")
                End If

                ' Advanced stats.
                If .G > 0 Then
                    If .FGA > 0 Or .FTA > 0 Then
                        sTS = Format(.Points / (2 * (.FGA + (.FTA * 0.44))), ".000")
                        If .FGA > 0 Then sEFG = Format((.FGM + (0.5 * .FG3PM)) / .FGA, ".000") Else sEFG = ".000"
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
                    AdvancedOutput.Append(sRowStart & "<td>" & Format(dOn, "0.0") & "</td><td>" & Format(dOff, "0.0") & "</td><td>" & Format(dOn - dOff, "0.0") & "</td><td>" & sPER & "</td><td>" & sTS & "</td><td>" & sEFG & "</td><td>" & sORP & "</td><td>" & sDRP & "</td><td>" & sTRP & "</td><td>" & sASP & "</td><td>" & sSTP & "</td><td>" & sBLP & "</td><td>" & sTOV & "</td><td>" & sATO & "</td><td>" & sUSG & "</td></tr>")
                Else
                    AdvancedOutput.Append(sRowStart & "<td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                End If

                ' Miscellaneous stats, per game, with the drive, shot and touch rates.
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
                    MiscOutput.Append(sRowStart & "<td>" & Format(.DrivesStopped / .G, "0.0") & "</td><td>" & Format(.DrivesFaced / .G, "0.0") & "</td><td>" & sDrive & "</td><td>" & Format(.TOForced / .G, "0.0") & "</td><td>" & Format(.PointsAllowed / .G, "0.0") & "</td><td>" & Format(.ShotsFaced / .G, "0.0") & "</td><td>" & sPASF & "</td><td>" & Format(.Touches / .G, "0.0") & "</td><td>" & sTOT & "</td><td>" & sAST & "</td><td>" & Format(.Charges / .G, "0.0") & "</td><td>" & Format(.Techs / .G, "0.0") & "</td></tr>")
                Else
                    MiscOutput.Append(sRowStart & "<td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                End If
            End With
        Next i

        PrintReportTable("chart bar", "Basic Stats", "POS,PLAYER,GP,GS,MIN,FGM,FGA,FG%,3PM,3PA,3P%,FTM,FTA,FT%,ORB,DRB,TRB,AST,STL,BLK,TOV,PF,PTS", BasicOutput)
        PrintReportTable("chart bar", "Shooting Stats", "POS,PLAYER,2PA,0-3A,3-10A,10-16A,16-3PA,3PA,2P%,0-3%,3-10%,10-16%,16-3P%,3P%", ShootingOutput)
        PrintReportTable("chart bar", "Advanced Stats", "POS,PLAYER,ON,OFF,NET,PER,TS%,EFG%,ORB%,DRB%,TRB%,AST%,STL%,BLK%,TO%,A/TO,USG%", AdvancedOutput)
        PrintReportTable("chart bar", "Miscellaneous Stats", "POS,PLAYER,DRVS,DRVF,STP%,TOFC,PTAL,SHTF,PA/SF,TCHS,TO/TCH,A/TCH,CHRG,TECH", MiscOutput)

    End Sub

    ''' <summary>
    ''' Writes one report table to file number 4: the header with its icon and title, the table
    ''' tag, then on one line a heading cell for each comma-separated name in sColumns and the rows
    ''' built in CurrentOutput, and the closing tag.
    ''' </summary>
    Private Sub PrintReportTable(ByRef sIcon As String, ByRef sTitle As String, ByRef sColumns As String, ByRef CurrentOutput As StringBuilder)
        PrintLine(4, "<h5 class='ui header'><i class='" & sIcon & " icon'></i><div class='content'>" & sTitle & "</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        PrintLine(4, "<thead><tr><th>" & Join(Split(sColumns, ","), "</th><th>") & "</th></tr></thead><tbody>" & CurrentOutput.ToString & "</tbody>")
        PrintLine(4, "</table>")
    End Sub

End Module
