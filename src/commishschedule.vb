' Drives a scheduling page where the user picks a team, views its season, and swaps that team's
' opponent in a game for a team from another game on the same day. OnLoadEnd resets the shared
' iTeam field to 1 and fills the team dropdown. The data-object handlers then use iTeam:
' loadNewTeam replaces it, loadShowSchedule and loadShowOpponents build table HTML from
' ScheduleList and TeamList, and loadChangeGame rewrites the two chosen games. Because every
' handler reads iTeam, loadNewTeam must run before the others for their output to concern a team
' other than team 1.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports QlmLicenseLib
Imports System.Text
Imports System.Collections.Specialized
Imports ElectricUI

Public Class commishschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Team ID whose schedule is being edited; 0 makes loadShowSchedule emit an empty body, and
    ''' loadShowOpponents and loadChangeGame read it as the team being moved.
    ''' </summary>
    Private iTeam As Integer

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)
        UseCardOrder = False
    End Sub
    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
    End Sub
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)
        ' Resets to team 1 on every load, so the schedule shows team 1 until another team is
        ' chosen.
        iTeam = 1
        ' The title shows the league logo followed by the page name.
        webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> Finalize Schedule")
        ' Fills the dropdown with the conference-grouped item list from getTeams.
        webui.html("#ddselecteditteam", getTeams(), False)
        ShowLeagueBanner(1000, "Scheduling")
    End Sub
    Public Overrides Sub CloseDown(ByVal webui As WebUI)
    End Sub
    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
    End Sub
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns dropdown item HTML: conferences in name order, each a header item followed by its
    ''' teams in "School Mascot" order. Arrays are used from index 1, so they hold up to 35
    ''' conferences and 19 teams per conference.
    ''' </summary>
    Private Function getTeams()

        Dim sb As New StringBuilder
        Dim sName As String
        Dim iConf(35) As String
        Dim iConfKey(35) As Integer
        Dim iTeamsNo(19) As String
        Dim iTeamKey(19) As Integer
        Dim i, j, k, l As Integer
        Dim sTemp As String
        Dim itemp As Integer

        ' Copies names and IDs into parallel arrays so the IDs can follow the names through the
        ' sort.
        For i = 1 To ConferenceList.Count
            iConf(i) = ConferenceList.Item(i).GetConfName
            iConfKey(i) = ConferenceList.Item(i).ConferenceID
        Next i
        ' Bubble sort by conference name that swaps the key array in step, so iConfKey(k) stays
        ' the ID of iConf(k); for example, "West","East" with keys 3,7 becomes "East","West" with
        ' keys 7,3.
        For i = 1 To ConferenceList.Count
            For j = 1 To ConferenceList.Count - 1
                If iConf(j) > iConf(j + 1) Then
                    sTemp = iConf(j)
                    iConf(j) = iConf(j + 1)
                    iConf(j + 1) = sTemp
                    itemp = iConfKey(j)
                    iConfKey(j) = iConfKey(j + 1)
                    iConfKey(j + 1) = itemp
                End If
            Next j
        Next i
        For k = 1 To ConferenceList.Count

            ' Clears the previous conference's teams before this conference's list is loaded.
            For l = 1 To 18
                iTeamKey(l) = 0
                iTeamsNo(l) = ""
            Next l
            ' From here the conference is looked up by the ID in iConfKey, not by list position,
            ' so the sorted order is kept.
            i = ConferenceList.Item(iConfKey(k)).NumTeams
            For l = 1 To i
                ' GetTeams(l) gives a team ID, which is then the key into TeamList.
                j = ConferenceList.Item(iConfKey(k)).GetTeams(l)
                iTeamsNo(l) = TeamList.Item(j).GetSchoolName & " " & TeamList.Item(j).GetMascotName
                iTeamKey(l) = TeamList.Item(j).TeamID
            Next l
            ' Same paired bubble sort as above, on the full team names, keeping iTeamKey aligned
            ' with iTeamsNo.
            For l = 1 To i
                For j = 1 To i - 1
                    If iTeamsNo(j) > iTeamsNo(j + 1) Then
                        sTemp = iTeamsNo(j)
                        iTeamsNo(j) = iTeamsNo(j + 1)
                        iTeamsNo(j + 1) = sTemp
                        itemp = iTeamKey(j)
                        iTeamKey(j) = iTeamKey(j + 1)
                        iTeamKey(j + 1) = itemp
                    End If
                Next j
            Next l

            ' The header item carries data-value 0, which loadShowSchedule treats as no team
            ' because it lists rows only when iTeam > 0.
            sb.Append("<div Class='item' data-value='" & 0 & "'><image src='disk://graphics/logos/assn/" & ConferenceList.Item(iConfKey(k)).GetLogoPath & "'><b> --" & ConferenceList.Item(iConfKey(k)).GetConfName & " --</b></div>")
            For l = 1 To i
                sName = iTeamsNo(l) & " "
                sb.Append("<div Class='item' data-value='" & iTeamKey(l) & "'><image src='disk://graphics/logos/" & TeamList.Item(iTeamKey(l)).GetLogoPath & "'> " & sName & "</div>")
            Next l

        Next k
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Returns page flags: "active" is always Y; "advance" is N only in a multiplayer league when
    ''' UserLoaded is nonzero, and Y in every other case.
    ''' </summary>
    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim ResultObj As New Dictionary(Of String, Object)
        ResultObj.Add("active", "Y")
        If League.IsMPLeague = True Then
            ResultObj.Add("isMP", "Y")
            If UserLoaded = 0 Then
                ResultObj.Add("advance", "Y")

            Else
                ResultObj.Add("advance", "N")
            End If
        Else
            ResultObj.Add("isMP", "N")
            ResultObj.Add("advance", "Y")
        End If
        Return ResultObj
    End Function
    ''' <summary>
    ''' Stores the picked team ID from field "i1" in iTeam; later schedule, opponent and swap calls
    ''' then work on that team.
    ''' </summary>
    Public Function loadNewTeam(ByVal webui As WebUI, ByVal jsonObj As Object)
        iTeam = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)

    End Function
    ''' <summary>
    ''' Builds a table of every game of iTeam over days 1 to 142. Besides date and opponent, the
    ''' columns carry game number, raw day, opponent ID and locked flag for the page to read back.
    ''' </summary>
    Public Function loadShowSchedule(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim sb As New StringBuilder
        Dim i, j, k As Integer
        Dim iCnt As Integer
        Dim l As Integer
        Dim sName As String

        i = 1
        j = 142
        sb.Append("<thead><tr><th>Date</th><th>Opponent</th><th>gameid</th><th>gameday</th><th>oppid</th><th>locked</th></tr></thead>")
        sb.Append("<tbody>")
        ' With no team chosen, only the header and an empty body are returned.
        If iTeam > 0 Then
            For k = i To j

                For iCnt = 1 To ScheduleList(k).Count
                    ' And binds tighter than Or, so this reads (iTeam home and visitor > 0) or
                    ' (iTeam away and home > 0); games whose opponent slot is 0 are skipped.
                    If ScheduleList(k).Item(iCnt).Home = iTeam And ScheduleList(k).Item(iCnt).Visitor > 0 Or ScheduleList(k).Item(iCnt).Visitor = iTeam And ScheduleList(k).Item(iCnt).Home > 0 Then
                        ' A game with a home score is shown with the ranks stored on the game;
                        ' otherwise the opponent's current Rank from TeamList is used. Home
                        ' opponents are upper-cased; away ones get "@ ", e.g. "#12 STATE TIGERS"
                        ' versus "@ #12 State Tigers".
                        If ScheduleList(k).Item(iCnt).HomeScore > 0 Then
                            If ScheduleList(k).Item(iCnt).Home = iTeam Then
                                If ScheduleList(k).Item(iCnt).VisitorRank > 0 Then
                                    sName = "#" & ScheduleList(k).Item(iCnt).VisitorRank & " " & UCase(TeamList.Item(ScheduleList(k).Item(iCnt).Visitor).GetSchoolName & " " & TeamList.Item(ScheduleList(k).Item(iCnt).Visitor).GetMascotName)
                                Else
                                    sName = UCase(TeamList.Item(ScheduleList(k).Item(iCnt).Visitor).GetSchoolName & " " & TeamList.Item(ScheduleList(k).Item(iCnt).Visitor).GetMascotName)
                                End If
                                ' l keeps the opponent's ID for the conference check and the oppid
                                ' column.
                                l = ScheduleList(k).Item(iCnt).Visitor
                            Else
                                If ScheduleList(k).Item(iCnt).HomeRank > 0 Then
                                    sName = "@ #" & ScheduleList(k).Item(iCnt).HomeRank & " " & TeamList.Item(ScheduleList(k).Item(iCnt).Home).GetSchoolName & " " & TeamList.Item(ScheduleList(k).Item(iCnt).Home).GetMascotName
                                Else
                                    sName = "@ " & TeamList.Item(ScheduleList(k).Item(iCnt).Home).GetSchoolName & " " & TeamList.Item(ScheduleList(k).Item(iCnt).Home).GetMascotName
                                End If
                                l = ScheduleList(k).Item(iCnt).Home
                            End If
                        Else
                            If ScheduleList(k).Item(iCnt).Home = iTeam Then
                                If TeamList.Item(ScheduleList(k).Item(iCnt).Visitor).Rank > 0 Then
                                    sName = "#" & TeamList.Item(ScheduleList(k).Item(iCnt).Visitor).Rank & " " & UCase(TeamList.Item(ScheduleList(k).Item(iCnt).Visitor).GetSchoolName & " " & TeamList.Item(ScheduleList(k).Item(iCnt).Visitor).GetMascotName)
                                Else
                                    sName = UCase(TeamList.Item(ScheduleList(k).Item(iCnt).Visitor).GetSchoolName & " " & TeamList.Item(ScheduleList(k).Item(iCnt).Visitor).GetMascotName)
                                End If
                                l = ScheduleList(k).Item(iCnt).Visitor
                            Else
                                If TeamList.Item(ScheduleList(k).Item(iCnt).Home).Rank > 0 Then
                                    sName = "@ #" & TeamList.Item(ScheduleList(k).Item(iCnt).Home).Rank & " " & TeamList.Item(ScheduleList(k).Item(iCnt).Home).GetSchoolName & " " & TeamList.Item(ScheduleList(k).Item(iCnt).Home).GetMascotName
                                Else
                                    sName = "@ " & TeamList.Item(ScheduleList(k).Item(iCnt).Home).GetSchoolName & " " & TeamList.Item(ScheduleList(k).Item(iCnt).Home).GetMascotName
                                End If
                                l = ScheduleList(k).Item(iCnt).Home
                            End If
                        End If
                        ' Tournament games replace the opponent text with the tournament name and
                        ' the opponent's abbreviation, and never get the conference mark.
                        If ScheduleList(k).Item(iCnt).Tournament Then
                            If ScheduleList(k).Item(iCnt).Home = iTeam Then
                                sName = ShowTournamentName(ScheduleList(k).Item(iCnt).TournamentNumber) & " (vs. " & TeamList.Item(ScheduleList(k).Item(iCnt).Visitor).GetTeamAbbrev & ")"
                            Else
                                sName = ShowTournamentName(ScheduleList(k).Item(iCnt).TournamentNumber) & " (vs. " & TeamList.Item(ScheduleList(k).Item(iCnt).Home).GetTeamAbbrev & ")"
                            End If
                        Else

                            ' A trailing "*" marks an opponent in iTeam's own conference.
                            If (TeamList.Item(iTeam).ConferenceID = TeamList.Item(l).ConferenceID) Then
                                sName = sName & "*"
                            End If
                        End If

                        ' Locked games are drawn darker (#666666) than unlocked ones (#CCCCCC).
                        ' The date cell passes GameDate + 196 to ConvertFullDate, so game day 10
                        ' is shown as ConvertFullDate(206), while the gameday cell keeps the raw
                        ' 10.
                        If ScheduleList(k).Item(iCnt).Locked = True Then
                            sb.Append("<tr><td><font color=#666666>" & ConvertFullDate(ScheduleList(k).Item(iCnt).GameDate + 196, False) & "</font></td><td><font color=#666666>" & sName & "</font></td><td>" & ScheduleList(k).Item(iCnt).GameNo & "</td><td>" & ScheduleList(k).Item(iCnt).GameDate & "</td><td>" & l & "</td><td>" & ScheduleList(k).Item(iCnt).Locked & "</td></tr>")
                        Else
                            sb.Append("<tr><td><font color=#CCCCCC>" & ConvertFullDate(ScheduleList(k).Item(iCnt).GameDate + 196, False) & "</font></td><td><font color=#CCCCCC>" & sName & "</font></td><td>" & ScheduleList(k).Item(iCnt).GameNo & "</td><td>" & ScheduleList(k).Item(iCnt).GameDate & "</td><td>" & l & "</td><td>" & ScheduleList(k).Item(iCnt).Locked & "</td></tr>")
                        End If

                    End If
                Next iCnt

            Next k
        End If

        sb.Append("</tbody>")

        Return sb.ToString


    End Function
    ''' <summary>
    ''' Lists the games on the picked day whose team could replace iTeam's opponent, then fills the
    ''' opponent panel for the current opponent. Rows are built only when the picked game is
    ''' unlocked and sActive is "Y"; otherwise the body is empty.
    ''' </summary>
    Public Function loadShowOpponents(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim sb As New StringBuilder
        Dim iCurrentDay As Integer
        Dim iCurrentPrestige As Integer
        Dim sActive As String
        Dim l As Integer
        Dim iGameNum As Integer
        Dim ifound As Boolean
        Dim sTeam As String
        Dim sPrestige As String
        Dim iTemp As Integer
        Dim isLocked As Boolean
        Dim iOrigOpp As Integer
        Dim sPrim As String
        Dim sSec As String
        Dim team As clsTeam

        iCurrentDay = HelperLib.getValueFromJSDataObject(jsonObj, "iDayPicked", Nothing)
        isLocked = HelperLib.getValueFromJSDataObject(jsonObj, "isLocked", Nothing)
        sActive = HelperLib.getValueFromJSDataObject(jsonObj, "sActive", Nothing)
        iGameNum = HelperLib.getValueFromJSDataObject(jsonObj, "iGameNum", Nothing) 'gameid
        iOrigOpp = HelperLib.getValueFromJSDataObject(jsonObj, "iOrigOpp", Nothing)


        sb.Append("<thead><tr><th>Opponent</th><th>Prestige</th><th>gameid</th><th>gameday</th><th>oppid</th><th>teamid</th><th>locate</th></tr></thead>")
        sb.Append("<tbody>")
        If isLocked = False And sActive = "Y" Then
            ' Prestige here is always current plus historical prestige.
            iCurrentPrestige = TeamList.Item(iTeam).CurrentPrestige + TeamList.Item(iTeam).HistoricalPrestige
            ifound = False
            ' ifound becomes True if iTeam is the home side in any game that day, and that decides
            ' whether home teams or visitors are offered.
            For l = 1 To ScheduleList(iCurrentDay).Count
                If ScheduleList(iCurrentDay).Item(l).Home = iTeam Then ifound = True
            Next l
            For l = 1 To ScheduleList(iCurrentDay).Count
                ' Candidates come only from other, non-tournament, unlocked games on that day.
                If ScheduleList(iCurrentDay).Item(l).GameNo <> iGameNum And ScheduleList(iCurrentDay).Item(l).Tournament = False And ScheduleList(iCurrentDay).Item(l).Locked = False Then
                    ' iTeam is not home, so the other games' home teams are offered, within 60
                    ' prestige either way and outside iTeam's conference; with iTeam at 100, a
                    ' home team at 155 is listed and one at 165 is not.
                    If Not ifound Then
                        iTemp = TeamList.Item(ScheduleList(iCurrentDay).Item(l).Home).CurrentPrestige + TeamList.Item(ScheduleList(iCurrentDay).Item(l).Home).HistoricalPrestige
                        If (iTemp - iCurrentPrestige > 60 Or TeamList.Item(ScheduleList(iCurrentDay).Item(l).Home).CurrentPrestige + TeamList.Item(ScheduleList(iCurrentDay).Item(l).Home).HistoricalPrestige - iCurrentPrestige < -60) Or TeamList.Item(ScheduleList(iCurrentDay).Item(l).Home).ConferenceID = TeamList.Item(iTeam).ConferenceID Then
                        Else

                            If TeamList.Item(ScheduleList(iCurrentDay).Item(l).Home).Rank > 0 Then
                                sTeam = "#" & TeamList.Item(ScheduleList(iCurrentDay).Item(l).Home).Rank & " " & TeamList.Item(ScheduleList(iCurrentDay).Item(l).Home).GetSchoolName & " " & TeamList.Item(ScheduleList(iCurrentDay).Item(l).Home).GetMascotName
                            Else
                                sTeam = TeamList.Item(ScheduleList(iCurrentDay).Item(l).Home).GetSchoolName & " " & TeamList.Item(ScheduleList(iCurrentDay).Item(l).Home).GetMascotName
                            End If

                            sPrestige = GetPrestigeSmallStarCode(iTemp)
                            ' Row layout: oppid holds the candidate's current opponent (the
                            ' visitor), teamid the candidate, and the last cell 1 is the location
                            ' code that loadChangeGame reads.
                            sb.Append("<tr><td>" & sTeam & "</td><td data-sort=" & iTemp & ">" & sPrestige & "</td><td>" & ScheduleList(iCurrentDay).Item(l).GameNo & "</td><td>" & ScheduleList(iCurrentDay).Item(l).GameDate & "</td><td>" & ScheduleList(iCurrentDay).Item(l).Visitor & "</td><td>" & ScheduleList(iCurrentDay).Item(l).Home & "</td><td>1</td></tr>")
                        End If
                    Else
                        ' iTeam is home, so visitors are offered; the upper limit is only 20, so
                        ' with iTeam at 100, a visitor at 125 is excluded but one at 45 is listed.
                        iTemp = TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).CurrentPrestige + TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).HistoricalPrestige
                        If (iTemp - iCurrentPrestige > 20 Or TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).CurrentPrestige + TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).HistoricalPrestige - iCurrentPrestige < -60) Or TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).ConferenceID = TeamList.Item(iTeam).ConferenceID Then
                        Else

                            If TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).Rank > 0 Then
                                sTeam = "#" & TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).Rank & " " & TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).GetSchoolName & " " & TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).GetMascotName
                            Else
                                sTeam = TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).GetSchoolName & " " & TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).GetMascotName
                            End If

                            sPrestige = GetPrestigeSmallStarCode(TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).CurrentPrestige + TeamList.Item(ScheduleList(iCurrentDay).Item(l).Visitor).HistoricalPrestige)

                            ' Here oppid is the home team, teamid the visitor, and the location
                            ' code is 2.
                            sb.Append("<tr><td>" & sTeam & "</td><td data-sort=" & iTemp & ">" & sPrestige & "</td><td>" & ScheduleList(iCurrentDay).Item(l).GameNo & "</td><td>" & ScheduleList(iCurrentDay).Item(l).GameDate & "</td><td>" & ScheduleList(iCurrentDay).Item(l).Home & "</td><td>" & ScheduleList(iCurrentDay).Item(l).Visitor & "</td><td>2</td></tr>")
                        End If

                    End If
                End If
            Next l
        End If
        sb.Append("</tbody>")

        ' The panel for iOrigOpp is filled even when no rows were built. Team colours are stored
        ' as OLE colour numbers and converted to HTML colour strings.
        team = TeamList.Item(iOrigOpp)
        sPrim = ColorTranslator.ToHtml(ColorTranslator.FromOle(team.PrimeColor))
        sSec = ColorTranslator.ToHtml(ColorTranslator.FromOle(team.SecondColor))
        webui.html("#opp_logo", "<img src=disk://graphics/logos/" & team.GetLogoPath & ">", False)
        webui.html("#opp_name", "<div class='ui huge fluid label' style='background-color:" & sPrim & "; color:" & sSec & "'>" & team.GetSchoolName & " " & team.GetMascotName & "</div>", False)
        webui.html("#opp_prestige", "Prestige : &nbsp; &nbsp;" & GetPrestigeStarCode(team.CurrentPrestige + team.HistoricalPrestige), False)
        webui.html("#opp_location", "<i class='compass icon' style='color:#F5F5F5'></i><div class='content'>" & team.GetCityName & ", " & team.GetState & "</div>", False)
        webui.html("#opp_conf", "<i class='atom icon' style='color:#F5F5F5'></i><div class='content'>" & ConferenceList.Item(team.ConferenceID).GetConfName & "</div>", False)
        ' Capacity uses the "0,000" pattern, so 12500 shows as "12,500".
        webui.html("#opp_arena", "<i class='school icon' style='color:#F5F5F5'></i><div class='content'>" & team.GetArena & " (" & Format(team.Capacity, "0,000") & ")</div>", False)
        team = Nothing

        Return sb.ToString

    End Function
    ''' <summary>
    ''' Fills the same opponent panel for the team in "iNewOpp" without returning a table; the
    ''' markup repeats the block in loadShowOpponents, so a change to one needs the same change in
    ''' the other.
    ''' </summary>
    Public Function loadUpdateNext(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim i As Integer
        Dim sPrim As String
        Dim sSec As String
        Dim team As clsTeam

        i = HelperLib.getValueFromJSDataObject(jsonObj, "iNewOpp", Nothing)

        team = TeamList.Item(i)
        sPrim = ColorTranslator.ToHtml(ColorTranslator.FromOle(team.PrimeColor))
        sSec = ColorTranslator.ToHtml(ColorTranslator.FromOle(team.SecondColor))
        webui.html("#opp_logo", "<img src=disk://graphics/logos/" & team.GetLogoPath & ">", False)
        webui.html("#opp_name", "<div class='ui huge fluid label' style='background-color:" & sPrim & "; color:" & sSec & "'>" & team.GetSchoolName & " " & team.GetMascotName & "</div>", False)
        webui.html("#opp_prestige", "Prestige : &nbsp; &nbsp;" & GetPrestigeStarCode(team.CurrentPrestige + team.HistoricalPrestige), False)
        webui.html("#opp_location", "<i class='compass icon' style='color:#F5F5F5'></i><div class='content'>" & team.GetCityName & ", " & team.GetState & "</div>", False)
        webui.html("#opp_conf", "<i class='atom icon' style='color:#F5F5F5'></i><div class='content'>" & ConferenceList.Item(team.ConferenceID).GetConfName & "</div>", False)
        webui.html("#opp_arena", "<i class='school icon' style='color:#F5F5F5'></i><div class='content'>" & team.GetArena & " (" & Format(team.Capacity, "0,000") & ")</div>", False)
        team = Nothing

    End Function
    ''' <summary>
    ''' Swaps opponents between two games on the picked day: game iGameNum(1) gets iTeam and the new
    ''' opponent, game iGameNum(2) gets the old opponent and the candidate's former opponent.
    ''' </summary>
    Public Function loadChangeGame(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim l As Integer
        Dim iTeamInNewGame(2) As Integer
        Dim iOriginalOpp As Integer
        Dim iNewOpp As Integer
        Dim iNewSwapOpp As Integer
        Dim iLocationPicked As Integer
        Dim iGameNum(2) As Integer
        Dim iCurrentDay As Integer
        Dim iTeamInOrigGameOrig(2) As Integer

        iCurrentDay = HelperLib.getValueFromJSDataObject(jsonObj, "iDayPicked", Nothing)
        iOriginalOpp = HelperLib.getValueFromJSDataObject(jsonObj, "iOrigOpp", Nothing)
        iNewOpp = HelperLib.getValueFromJSDataObject(jsonObj, "iNewOpp", Nothing)
        iNewSwapOpp = HelperLib.getValueFromJSDataObject(jsonObj, "iNewPossSwap", Nothing)
        iLocationPicked = HelperLib.getValueFromJSDataObject(jsonObj, "iLocation", Nothing)
        iGameNum(1) = HelperLib.getValueFromJSDataObject(jsonObj, "iGameNum", Nothing)
        iGameNum(2) = HelperLib.getValueFromJSDataObject(jsonObj, "iOtherGameNum", Nothing)

        ' With location 1, iTeam ends up as the visitor: if team 5 visits 8 in game 40 and 12
        ' hosts 20 in game 41, game 40 becomes 12 hosting 5 and game 41 becomes 8 hosting 20.
        If iLocationPicked = 1 Then 'original team home
            iTeamInNewGame(1) = iNewOpp
            iTeamInOrigGameOrig(1) = iTeam
        ElseIf iLocationPicked = 2 Then ' original team away
            iTeamInNewGame(1) = iTeam
            iTeamInOrigGameOrig(1) = iNewOpp
        End If

        ' With location 2, iTeam stays home: 5 hosting 8 in game 40 and 12 hosting 20 in game 41
        ' become 5 hosting 20 and 12 hosting 8. Any other value leaves both arrays at 0, so the
        ' matched games get 0 for both sides.
        If iLocationPicked = 1 Then 'original team home
            iTeamInOrigGameOrig(2) = iNewSwapOpp
            iTeamInNewGame(2) = iOriginalOpp
        ElseIf iLocationPicked = 2 Then
            iTeamInOrigGameOrig(2) = iOriginalOpp
            iTeamInNewGame(2) = iNewSwapOpp
        End If

        ' Only games of the picked day are matched by number; Locked is not checked here, and if
        ' both numbers are equal the second assignment wins.
        For l = 1 To ScheduleList(iCurrentDay).Count
            If ScheduleList(iCurrentDay).Item(l).GameNo = iGameNum(1) Then
                ScheduleList(iCurrentDay).Item(l).Home = iTeamInNewGame(1)
                ScheduleList(iCurrentDay).Item(l).Visitor = iTeamInOrigGameOrig(1)
            End If
            If ScheduleList(iCurrentDay).Item(l).GameNo = iGameNum(2) Then
                ScheduleList(iCurrentDay).Item(l).Home = iTeamInNewGame(2)
                ScheduleList(iCurrentDay).Item(l).Visitor = iTeamInOrigGameOrig(2)
            End If
        Next l

        Return Nothing

    End Function
    ''' <summary>
    ''' Sets the back stack to be emptied and both form names to "NO", with sLastForm copied after
    ''' sActiveForm is set, before recruiting is initialized on a new CRecruiting instance.
    ''' </summary>
    Public Function loadAdvance(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim iRec As New CRecruiting

        EmptyBackStack = True

        sActiveForm = "NO"
        sLastForm = sActiveForm

        iRec.InitializeRecruiting(True)
        Return Nothing

    End Function

End Class
