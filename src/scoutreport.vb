''' <summary>
''' Builds the scouting report page for the loaded coach's next game from one ScoutReport database
''' row and the shared league lists (teams, players, schedule, current stats), returning HTML
''' fragments and values to the web UI. returnItems is the entry call: it runs PageIntro, which sets
''' the shared team, opponent, home and away IDs and writes the header, report text, opponent recap
''' and navigation button. returnItems then works out the win chance and stores the home and away
''' colors. loadComparison, loadSRTeamStats, loadSRLeaders and loadOppDashboard read those shared
''' fields, so their output matches the current report only after returnItems has run, and
''' loadComparison also depends on the stored colors.
''' </summary>
Public Class scoutreport
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    'Class level home,away, team, opponent
    Private iHome As Integer
    ''' <summary>
    ''' PageIntro sets all four IDs from the scout report row; one of iHome and iAway always equals
    ''' iTeam, and the other equals iOpponentID.
    ''' </summary>
    Private iAway As Integer
    Private iTeam As Integer
    Private iOpponentID As Integer

    'Class level colors
    Private sHColor As String
    ''' <summary>
    ''' HTML color strings (for example "#1A2B3C") for the home and away sides, written only in
    ''' returnItems and read by loadComparison for advantage labels; before returnItems runs they
    ''' are Nothing, which concatenates as an empty background color.
    ''' </summary>
    Private sAColor As String


    ''' <summary>
    ''' Runs as the page starts loading and records which form was active before this one.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        UseCardOrder = True

        'Set last form
        sLastForm = sActiveForm
        ' sLastForm has to be copied before this assignment, otherwise the name of the previous
        ' page would be overwritten and lost.
        sActiveForm = "ScoutReport"
    End Sub


    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)
        Return
    End Sub

    ''' <summary>
    ''' Gives the page a fixed background image path under the app scheme, used through the
    ''' ICustomPageBackground interface.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns the values the page script binds at startup: the opponent ID, both abbreviations,
    ''' the win split and both team colors. Along the way it fills the shared state that the other
    ''' load functions rely on, so it must be the first call for a report.
    ''' </summary>
    Public Function returnItems(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim Items As New Dictionary(Of String, Object)
        Dim dWinChance As Double

        ' PageIntro must run before GetWinChance and the lookups below, because it is what sets
        ' iTeam, iOpponentID, iHome and iAway.
        PageIntro()

        dWinChance = GetWinChance()

        Items.Add("opp", iOpponentID)
        Items.Add("team1", TeamList.Item(iTeam).GetTeamAbbrev)
        Items.Add("team2", TeamList.Item(iOpponentID).GetTeamAbbrev)
        Items.Add("team1pct", dWinChance)
        ' The two percentages always add up to 100; a win chance of 64 gives the opponent 36.
        Items.Add("team2pct", 100 - dWinChance)
        Items.Add("team1color", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iTeam).PrimeColor)))

        ' The coach's primary color goes to whichever side the coach's team plays on, so
        ' loadComparison can color labels by home or away rather than by team.
        If iHome = iTeam Then
            sHColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iTeam).PrimeColor))
        Else
            sAColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iTeam).PrimeColor))
        End If


        'If No. 1 color is the same color as the 1st team we need to use the 2nd color
        If TeamList.Item(iTeam).PrimeColor = TeamList.Item(iOpponentID).PrimeColor Then
            ' When both primaries match (for example both OLE values are the same red), the
            ' opponent switches to its second color so the two sides stay distinguishable; the
            ' stored side color follows the same choice.
            Items.Add("team2color", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iOpponentID).SecondColor)))

            If iHome = iTeam Then
                sAColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iOpponentID).SecondColor))
            Else
                sHColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iOpponentID).SecondColor))
            End If
        Else
            Items.Add("team2color", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iOpponentID).PrimeColor)))

            If iHome = iTeam Then
                sAColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iOpponentID).PrimeColor))
            Else
                sHColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iOpponentID).PrimeColor))
            End If
        End If

        Return Items
    End Function

    ''' <summary>
    ''' Loads the selected scout report row and writes the static parts of the page: the matchup
    ''' title, the stored report text, a bulleted recap of the opponent's games against ranked
    ''' teams, and the button that jumps to the opponent.
    ''' </summary>
    Private Sub PageIntro()
        Dim sHdr As String
        Dim sColor As String
        Dim sOpp As String
        Dim ScoutData As New List(Of Dictionary(Of String, Object))
        Dim sSQL As String

        ' The coach's team always comes from the loaded coach, not from the report row; only the
        ' opponent and the home flag come from the database.
        iTeam = CoachList.Item(League.CoachLoaded).TeamID
        sSQL = "SELECT  * FROM ScoutReport WHERE ID = " & g_SelectedScoutReport

        'open db, read in record
        ScoutData = g_ownerDB(League.CoachLoaded).loadDataListSQL(sSQL)
        ' Only the first row of the result is used; if the query returns no rows, Item(0) throws
        ' before any page content is written.
        iOpponentID = ScoutData.Item(0).Item("OppID")
        Dim sTitle As String

        ' The title always reads visitor first and home second around " @ ". With Home true it
        ' becomes, for example, "#12 OPPONENT 14-3 @ #20 TEAM 11-6" followed by the short game
        ' date; a rank of 0 or less drops the "#n " prefix.
        If ScoutData.Item(0).Item("Home") = True Then
            iAway = ScoutData.Item(0).Item("OppID")
            iHome = iTeam
            If ScoutData.Item(0).Item("OppRank") > 0 Then
                sTitle = "#" & ScoutData.Item(0).Item("OppRank") & " " & UCase(TeamList.Item(iOpponentID).GetSchoolName)
            Else
                sTitle = UCase(TeamList.Item(iOpponentID).GetSchoolName)
            End If
            sTitle = sTitle & " " & ScoutData.Item(0).Item("OppRecord") & " @ "
            If ScoutData.Item(0).Item("Rank") > 0 Then
                sTitle = sTitle & "#" & ScoutData.Item(0).Item("Rank") & " " & UCase(TeamList.Item(iTeam).GetSchoolName)
            Else
                sTitle = sTitle & UCase(TeamList.Item(iTeam).GetSchoolName)
            End If

            sTitle = sTitle & " " & ScoutData.Item(0).Item("Record")

            sTitle = sTitle & "&nbsp;&nbsp" & ConvertShortDate(ScoutData.Item(0).Item("GameDate"))

        Else
            ' In the away branch the coach's team is the visitor, so its name and record come
            ' first in the title.
            iAway = iTeam
            iHome = ScoutData.Item(0).Item("OppID")
            If ScoutData.Item(0).Item("Rank") > 0 Then
                sTitle = "#" & ScoutData.Item(0).Item("Rank") & " " & UCase(TeamList.Item(iTeam).GetSchoolName)
            Else
                sTitle = UCase(TeamList.Item(iTeam).GetSchoolName)
            End If
            sTitle = sTitle & " " & ScoutData.Item(0).Item("Record") & " @ "
            If ScoutData.Item(0).Item("OppRank") > 0 Then
                sTitle = sTitle & "#" & ScoutData.Item(0).Item("OppRank") & " " & UCase(TeamList.Item(iOpponentID).GetSchoolName)
            Else
                sTitle = sTitle & UCase(TeamList.Item(iOpponentID).GetSchoolName)
            End If
            sTitle = sTitle & " " & ScoutData.Item(0).Item("OppRecord")

            sTitle = sTitle & "&nbsp;&nbsp;" & ConvertShortDate(ScoutData.Item(0).Item("GameDate"))

        End If

        sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iOpponentID).PrimeColor))
        sOpp = "<div class='ui huge label' style='background-color:" & sColor & "; color:white;margin-top:3px'>" & UCase(TeamList.Item(iOpponentID).GetSchoolName) & " " & UCase(TeamList.Item(iOpponentID).GetMascotName) & "</div>"

        'Header
        g_webUI.setCenterWindowRegion(sTitle)
        g_webUI.html("#labTeamReport", "" & ScoutData.Item(0).Item("Report"), False) 'seems like this needs to be two lines

        'recap
        sHdr = "<div class='ui bulleted list'>"
        ' The recap walks schedule days 1 through GameDate minus 196; with a GameDate of 200 it
        ' covers days 1 to 4, and with 196 or less the loop body never runs, leaving an empty
        ' list.
        For i As Integer = 1 To ScoutData.Item(0).Item("GameDate") - 196
            For j = 1 To ScheduleList(i).Count()
                ' And binds tighter than Or, so a game matches when the opponent is home against a
                ' positive visitor ID, or when the opponent is the visitor against a positive home
                ' ID.
                If ScheduleList(i).Item(j).Home = iOpponentID And ScheduleList(i).Item(j).Visitor > 0 Or ScheduleList(i).Item(j).Visitor = iOpponentID And ScheduleList(i).Item(j).Home > 0 Then
                    Dim bRanked As Boolean = False
                    Dim sRes As String = ""
                    Dim sTRank As String = ""
                    If ScheduleList(i).Item(j).Home = iOpponentID Then
                        ' A home score above zero is taken to mean the game was played; then the
                        ' result is shown from the opponent's side, for example "W 78-65" or "L
                        ' 60-71", and a tie falls to "L".
                        If ScheduleList(i).Item(j).HomeScore > 0 Then
                            If ScheduleList(i).Item(j).HomeScore > ScheduleList(i).Item(j).VisitorScore Then
                                sRes = "W " & ScheduleList(i).Item(j).HomeScore & "-" & ScheduleList(i).Item(j).VisitorScore
                            Else
                                sRes = "L " & ScheduleList(i).Item(j).HomeScore & "-" & ScheduleList(i).Item(j).VisitorScore
                            End If
                            ' For played games the rank comes from the schedule entry, meaning the
                            ' rank stored with that game, not the team's rank today.
                            If ScheduleList(i).Item(j).VisitorRank > 0 Then
                                bRanked = True
                                sTRank = "#" & ScheduleList(i).Item(j).VisitorRank & " " & UCase(TeamList.Item(ScheduleList(i).Item(j).Visitor).GetSchoolName)
                            End If
                        Else
                            ' For unplayed games there is no result text, and the rank comes from
                            ' the team's current rank in TeamList instead.
                            sRes = ""
                            If TeamList.Item(ScheduleList(i).Item(j).Visitor).Rank > 0 Then
                                bRanked = True
                                sTRank = "#" & TeamList.Item(ScheduleList(i).Item(j).Visitor).Rank & " " & UCase(TeamList.Item(ScheduleList(i).Item(j).Visitor).GetSchoolName)
                            End If
                        End If
                    Else
                        If ScheduleList(i).Item(j).HomeScore > 0 Then
                            If ScheduleList(i).Item(j).VisitorScore > ScheduleList(i).Item(j).HomeScore Then
                                sRes = "W " & ScheduleList(i).Item(j).VisitorScore & "-" & ScheduleList(i).Item(j).HomeScore
                            Else
                                sRes = "L " & ScheduleList(i).Item(j).VisitorScore & "-" & ScheduleList(i).Item(j).HomeScore
                            End If
                            If ScheduleList(i).Item(j).HomeRank > 0 Then
                                ' Road games against ranked teams are prefixed with "@" to mark
                                ' that the opponent played away.
                                sTRank = "@ #" & ScheduleList(i).Item(j).HomeRank & " " & TeamList.Item(ScheduleList(i).Item(j).Home).GetSchoolName
                                bRanked = True
                            End If
                        Else
                            sRes = ""
                            If TeamList.Item(ScheduleList(i).Item(j).Home).Rank > 0 Then
                                bRanked = True
                                sTRank = "#" & TeamList.Item(ScheduleList(i).Item(j).Home).Rank & " " & UCase(TeamList.Item(ScheduleList(i).Item(j).Home).GetSchoolName)
                            End If
                        End If
                    End If
                    ' Only games against ranked teams are listed; any game whose rank check fails
                    ' adds nothing to the recap.
                    If bRanked = True Then
                        ' An overtime count above zero on either side adds " OT", including to
                        ' unplayed entries, where the result text is empty.
                        If ScheduleList(i).Item(j).HomeOT > 0 Or ScheduleList(i).Item(j).VisitorOT > 0 Then
                            sRes = sRes & " OT"
                        End If
                        sHdr = sHdr & "<div class='item'  style='color: #DEDFE0'>" & sTRank & " " & sRes & "</div>"
                    End If
                End If

            Next
        Next
        sHdr = sHdr & "</div>"
        g_webUI.html("#labTeamRecap", "" & sHdr, False) 'seems like this needs to be two lines

        ' The button is placed at fixed screen coordinates rather than in the page flow.
        sHdr = "<button class='advancebutton' style='position: fixed; top: 57px; left: 1650px;' id='btnoppdashboard'>"
        sHdr = sHdr & "Go To Opponent&nbsp;&nbsp;<i class='arrow alternate circle right icon'></i>"
        sHdr = sHdr & "</button>"
        g_webUI.html("#advbutton", "" & sHdr, False)


        ' The banner is drawn for the opponent, not for the coach's team.
        ShowTeamBanner(iOpponentID, "Scouting Report")
    End Sub

    ''' <summary>
    ''' Builds the body of the position-by-position comparison table: one row per starting slot 1 to
    ''' 5 and one combined bench row, each with away player info, an advantage label and home player
    ''' info.
    ''' </summary>
    Public Function loadComparison(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim sAdv As String
        Dim dAScore As Double
        Dim dOScore As Double
        Dim dSizeOff As Double
        Dim dSpd As Double
        Dim [dIM] As Double
        Dim sPos As String
        Dim sDesc As String
        Dim sAPP As String
        Dim sHPos As String
        Dim sHDesc As String
        Dim sHPP As String
        Dim iAPlayer As Integer
        Dim iHPlayer As Integer
        Dim iScoutScore As Integer
        Dim oAPlayer As clsPlayer
        Dim oHPlayer As clsPlayer

        'create rows
        sb.Append("<thead><tr><th>POS</th><th>AWAY</th><th>ADVANTAGE</th><th>HOME</th></tr></thead>")

        sb.Append("<tbody>")
        'start
        For i = 1 To 5
            'Set pointers
            oAPlayer = PlayerList.Item(TeamList.Item(iAway).GetDepthChart(i))
            ' Depth chart slots 1 to 5 are read directly as starters; unlike the bench loops there
            ' is no check for an empty slot. The slot number also serves as the position passed to
            ' ConvertPosition.
            iAPlayer = oAPlayer.PlayerID
            sAPP = "#" & oAPlayer.JerseyNum & " " & oAPlayer.GetFirstName & " " & oAPlayer.GetLastName & " (" & ConvertToYear(oAPlayer.Experience) & " " & oAPlayer.GetDisplayHeight & " / " & oAPlayer.Weight & ")"
            sDesc = Format(CurrentStatsList.Item(oAPlayer.PlayerID).PPG, "0.0") & " ppg, " & Format(CurrentStatsList.Item(oAPlayer.PlayerID).APG, "0.0") & " apg, " & Format(CurrentStatsList.Item(oAPlayer.PlayerID).RPG, "0.0") & " rpg, " & Format(CurrentStatsList.Item(oAPlayer.PlayerID).BPG, "0.0") & " bpg, " & Format(CurrentStatsList.Item(oAPlayer.PlayerID).SPG, "0.0") & " spg"
            oAPlayer = Nothing


            oHPlayer = PlayerList.Item(TeamList.Item(iHome).GetDepthChart(i))
            iHPlayer = oHPlayer.PlayerID
            sHPos = "#" & oHPlayer.JerseyNum & " " & oHPlayer.GetFirstName & " " & oHPlayer.GetLastName & " (" & ConvertToYear(oHPlayer.Experience) & " " & oHPlayer.GetDisplayHeight & " / " & oHPlayer.Weight & ")"
            sHDesc = Format(CurrentStatsList.Item(oHPlayer.PlayerID).PPG, "0.0") & " ppg, " & Format(CurrentStatsList.Item(oHPlayer.PlayerID).APG, "0.0") & " apg, " & Format(CurrentStatsList.Item(oHPlayer.PlayerID).RPG, "0.0") & " rpg, " & Format(CurrentStatsList.Item(oHPlayer.PlayerID).BPG, "0.0") & " bpg, " & Format(CurrentStatsList.Item(oHPlayer.PlayerID).SPG, "0.0") & " spg"
            oHPlayer = Nothing

            'Is there an advantage or disadvantage
            If PlayerList.Item(TeamList.Item(iHome).GetDepthChart(i)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iAway).GetDepthChart(i)).GetScoutedCredits(1) >= 100 Then
                sAdv = "<div class='ui horizontal label' style='color:white; background-color:" & sHColor & "'>" & TeamList.Item(iHome).GetTeamAbbrev & "</div>"
            ElseIf PlayerList.Item(TeamList.Item(iHome).GetDepthChart(i)).GetScoutedCredits(1) - PlayerList.Item(TeamList.Item(iAway).GetDepthChart(i)).GetScoutedCredits(1) <= -100 Then
                sAdv = "<div class='ui horizontal label' style='color:white; background-color:" & sAColor & "'>" & TeamList.Item(iAway).GetTeamAbbrev & "</div>"
            Else
                sAdv = "<div class='ui grey horizontal label'>NONE</div>"
            End If

            sb.Append("<tr><td><div class='ui blue horizontal label'>" & ConvertPosition(i) & "</div></td><td><a playerID=" & iAPlayer & " class='player-link'>" & sAPP & "</a><br>" & sDesc & "</td><td>" & sAdv & "</td><td><a playerID=" & iHPlayer & " class='player-link'>" & sHPos & "</a><br>" & sHDesc & "</td></tr>")
        Next

        'determine bench players and attributes
        dOScore = 0
        dSpd = 0
        [dIM] = 0
        dAScore = 0
        dSizeOff = 0
        ' Bench totals add the current per-game stats of every filled slot from 6 up to the roster
        ' size, so the bench row shows combined output rather than averages. dOScore holds points,
        ' dAScore assists, dSizeOff rebounds, dSpd blocks and [dIM] steals.
        For i = 6 To TeamList.Item(iAway).NumPlayers
            If TeamList.Item(iAway).GetDepthChart(i) > 0 Then
                dOScore += CurrentStatsList.Item(TeamList.Item(iAway).GetDepthChart(i)).PPG
                dAScore += CurrentStatsList.Item(TeamList.Item(iAway).GetDepthChart(i)).APG
                dSizeOff += CurrentStatsList.Item(TeamList.Item(iAway).GetDepthChart(i)).RPG
                dSpd += CurrentStatsList.Item(TeamList.Item(iAway).GetDepthChart(i)).BPG
                [dIM] += CurrentStatsList.Item(TeamList.Item(iAway).GetDepthChart(i)).SPG
            End If
        Next
        sPos = "BENCH"
        sAPP = Format(dOScore, "0.0") & " ppg, " & Format(dAScore, "0.0") & " apg, " & Format(dSizeOff, "0.0") & " rpg, " & Format(dSpd, "0.0") & " bpg, " & Format([dIM], "0.0") & " spg"

        ' The accumulators are reset before the home bench is summed, because they are reused from
        ' the away bench.
        dOScore = 0
        dSpd = 0
        [dIM] = 0
        dAScore = 0
        dSizeOff = 0
        For i = 6 To TeamList.Item(iHome).NumPlayers
            If TeamList.Item(iHome).GetDepthChart(i) > 0 Then
                dOScore += CurrentStatsList.Item(TeamList.Item(iHome).GetDepthChart(i)).PPG
                dAScore += CurrentStatsList.Item(TeamList.Item(iHome).GetDepthChart(i)).APG
                dSizeOff += CurrentStatsList.Item(TeamList.Item(iHome).GetDepthChart(i)).RPG
                dSpd += CurrentStatsList.Item(TeamList.Item(iHome).GetDepthChart(i)).BPG
                [dIM] += CurrentStatsList.Item(TeamList.Item(iHome).GetDepthChart(i)).SPG
            End If
        Next
        sHPos = "BENCH"
        sHPP = Format(dOScore, "0.0") & " ppg, " & Format(dAScore, "0.0") & " apg, " & Format(dSizeOff, "0.0") & " rpg, " & Format(dSpd, "0.0") & " bpg, " & Format([dIM], "0.0") & " spg"

        'Determine bench advantage
        iScoutScore = 0
        ' The bench advantage uses only slots 6 to 9, even though the stat totals above go further
        ' down the roster. Home credits are added and away credits subtracted, and the same ±100
        ' thresholds apply as for starters.
        For i = 6 To 9
            If TeamList.Item(iHome).GetDepthChart(i) > 0 Then
                iScoutScore += PlayerList.Item(TeamList.Item(iHome).GetDepthChart(i)).GetScoutedCredits(1)
            End If
            If TeamList.Item(iAway).GetDepthChart(i) > 0 Then
                iScoutScore += -PlayerList.Item(TeamList.Item(iAway).GetDepthChart(i)).GetScoutedCredits(1)
            End If
        Next
        If iScoutScore >= 100 Then
            sAdv = "<div class='ui horizontal label' style='color:white; background-color:" & sHColor & "'>" & TeamList.Item(iHome).GetTeamAbbrev & "</div>"
        ElseIf iScoutScore <= -100 Then
            sAdv = "<div class='ui horizontal label' style='color:white; background-color:" & sAColor & "'>" & TeamList.Item(iAway).GetTeamAbbrev & "</div>"
        Else
            sAdv = "<div class='ui grey horizontal label'>NONE</div>"
        End If

        ' sPos and sHPos are both "BENCH", so each side cell shows that word above the summed stat
        ' line; there are no player links in this row.
        sb.Append("<tr><td><div class='ui blue horizontal label'>BENCH</div></td><td>" & sPos & "<br>" & sAPP & "</td><td>" & sAdv & "</td><td>" & sHPos & "<br>" & sHPP & "</td></tr>")


        sb.Append("</tbody>")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Builds a two-row team stats table, away first and home second, with per-game averages and
    ''' shooting percentages taken from the season team totals.
    ''' </summary>
    Public Function loadSRTeamStats(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim sLogo As String
        Dim dFG As Double
        Dim dFG3 As Double
        Dim dFT As Double

        'create rows
        sb.Append("<thead><tr><th>TEAM</th><th>PPG</th><th>PAPG</th><th>FG%</th><th>3P%</th><th>FT%</th><th>APG</th><th>RPG</th><th>BPG</th><th>SPG</th><th>TOPG</th></tr></thead>")
        sb.Append("<tbody>")


        'Away
        With TeamList.Item(iAway)
            sLogo = "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath() & " height='35px' width='35px'>"
        End With
        With TeamStatsList.Item(iAway)
            ' With zero games the row is filled with literal zeros, which avoids dividing by
            ' TeamG.
            If .TeamG > 0 Then
                If .TeamFGA > 0 Then
                    ' Each percentage is checked against zero attempts on its own: 300 made of 650
                    ' attempted gives 46.2 after formatting, and zero attempts shows 0.0%.
                    dFG = (.TeamFGM / .TeamFGA) * 100
                Else
                    dFG = 0
                End If
                If .TeamFG3PA > 0 Then
                    dFG3 = (.TeamFG3PM / .TeamFG3PA) * 100
                Else
                    dFG3 = 0
                End If
                If .TeamFTA > 0 Then
                    dFT = (.TeamFTM / .TeamFTA) * 100
                Else
                    dFT = 0
                End If

                ' Rebounds per game combine offensive and defensive boards: 200 plus 500 over 20
                ' games gives 35.0.
                sb.Append("<tr><td>" & sLogo & "</td><td>" & Format(.TeamPoints / .TeamG, "0.0") & "</td><td>" & Format(.OpponentPoints / .TeamG, "0.0") & "</td><td>" & Format(dFG, "0.0") & "%</td><td>" & Format(dFG3, "0.0") & "%</td><td>" & Format(dFT, "0.0") & "%</td><td>" & Format(.TeamAssists / .TeamG, "0.0") & "</td><td>" & Format((.TeamOffRebounds + .TeamDefRebounds) / .TeamG, "0.0") & "</td><td>" & Format(.TeamBlocks / .TeamG, "0.0") & "</td><td>" & Format(.TeamSteals / .TeamG, "0.0") & "</td><td>" & Format(.TeamTurnovers / .TeamG, "0.0") & "</td></tr>")
            Else
                sb.Append("<tr><td>" & sLogo & "</td><td>0.0</td><td>0.0</td><td>0.0%</td><td>0.0%</td><td>0.0%</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
            End If
        End With

        'Home
        With TeamList.Item(iHome)
            sLogo = "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath() & " height='35px' width='35px'>"
        End With
        With TeamStatsList.Item(iHome)
            If .TeamG > 0 Then
                If .TeamFGA > 0 Then
                    dFG = (.TeamFGM / .TeamFGA) * 100
                Else
                    dFG = 0
                End If
                If .TeamFG3PA > 0 Then
                    dFG3 = (.TeamFG3PM / .TeamFG3PA) * 100
                Else
                    dFG3 = 0
                End If
                If .TeamFTA > 0 Then
                    dFT = (.TeamFTM / .TeamFTA) * 100
                Else
                    dFT = 0
                End If

                sb.Append("<tr><td>" & sLogo & "</td><td>" & Format(.TeamPoints / .TeamG, "0.0") & "</td><td>" & Format(.OpponentPoints / .TeamG, "0.0") & "</td><td>" & Format(dFG, "0.0") & "%</td><td>" & Format(dFG3, "0.0") & "%</td><td>" & Format(dFT, "0.0") & "%</td><td>" & Format(.TeamAssists / .TeamG, "0.0") & "</td><td>" & Format((.TeamOffRebounds + .TeamDefRebounds) / .TeamG, "0.0") & "</td><td>" & Format(.TeamBlocks / .TeamG, "0.0") & "</td><td>" & Format(.TeamSteals / .TeamG, "0.0") & "</td><td>" & Format(.TeamTurnovers / .TeamG, "0.0") & "</td></tr>")
            Else
                sb.Append("<tr><td>" & sLogo & "</td><td>0.0</td><td>0.0</td><td>0.0%</td><td>0.0%</td><td>0.0%</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
            End If
        End With

        sb.Append("</tbody>")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Builds a two-row leaders table, away first and home second, naming each team's top scorer,
    ''' passer and rebounder among its current players.
    ''' </summary>
    Public Function loadSRLeaders(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim sHLG As String
        Dim sALG As String
        Dim iLeader As Integer
        Dim dHigh As Double
        ' Slots 1 to 3 hold points, assists and rebounds; slot 0 of each array is never used.
        Dim aHVals(3) As String
        Dim aAVals(3) As String


        'create rows
        sb.Append("<thead><tr><th>SCORING LEADER</th><th>PASSING LEADER</th><th>REBOUNDING LEADER</th></tr></thead>")
        sb.Append("<tbody>")

        'Logos
        With TeamList.Item(iHome)
            sHLG = "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath() & " height='25px' width='25px'>"
        End With
        With TeamList.Item(iAway)
            sALG = "<img src =disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath() & " height='25px' width='25px'>"
        End With

        'Away leaders


        iLeader = 0
        dHigh = 0
        ' Each scan keeps the first player whose average is strictly greater than the best so far,
        ' starting from 0. On a tie the earlier roster entry wins, and players averaging 0 are
        ' never picked.
        For i = 1 To TeamList.Item(iAway).NumPlayers
            If CurrentStatsList.Item(TeamList.Item(iAway).GetCurrentPlayers(i)).PPG > dHigh Then
                dHigh = CurrentStatsList.Item(TeamList.Item(iAway).GetCurrentPlayers(i)).PPG
                iLeader = TeamList.Item(iAway).GetCurrentPlayers(i)
            End If
        Next
        ' When no one on the roster averages above zero, iLeader stays 0 and the cell shows "N/A"
        ' without a player lookup.
        If iLeader > 0 Then
            With PlayerList.Item(iLeader)
                aAVals(1) = UCase(.GetFirstName & " " & .GetLastName) & " (" & ConvertPosition(.Position) & " - " & ConvertToYear(.Experience) & ") - " & Format(CurrentStatsList.Item(iLeader).PPG, "0.0") & " PPG"
            End With
        Else
            aAVals(1) = "N/A"
        End If

        iLeader = 0
        dHigh = 0
        For i = 1 To TeamList.Item(iAway).NumPlayers
            If CurrentStatsList.Item(TeamList.Item(iAway).GetCurrentPlayers(i)).APG > dHigh Then
                dHigh = CurrentStatsList.Item(TeamList.Item(iAway).GetCurrentPlayers(i)).APG
                iLeader = TeamList.Item(iAway).GetCurrentPlayers(i)
            End If
        Next
        If iLeader > 0 Then
            With PlayerList.Item(iLeader)
                aAVals(2) = UCase(.GetFirstName & " " & .GetLastName) & " (" & ConvertPosition(.Position) & " - " & ConvertToYear(.Experience) & ") - " & Format(CurrentStatsList.Item(iLeader).APG, "0.0") & " APG"
            End With
        Else
            aAVals(2) = "N/A"
        End If

        iLeader = 0
        dHigh = 0
        For i = 1 To TeamList.Item(iAway).NumPlayers
            If CurrentStatsList.Item(TeamList.Item(iAway).GetCurrentPlayers(i)).RPG > dHigh Then
                dHigh = CurrentStatsList.Item(TeamList.Item(iAway).GetCurrentPlayers(i)).RPG
                iLeader = TeamList.Item(iAway).GetCurrentPlayers(i)
            End If
        Next
        If iLeader > 0 Then
            With PlayerList.Item(iLeader)
                aAVals(3) = UCase(.GetFirstName & " " & .GetLastName) & " (" & ConvertPosition(.Position) & " - " & ConvertToYear(.Experience) & ") - " & Format(CurrentStatsList.Item(iLeader).RPG, "0.0") & " RPG"
            End With
        Else
            aAVals(3) = "N/A"
        End If

        'home
        iLeader = 0
        dHigh = 0
        For i = 1 To TeamList.Item(iHome).NumPlayers
            If CurrentStatsList.Item(TeamList.Item(iHome).GetCurrentPlayers(i)).PPG > dHigh Then
                dHigh = CurrentStatsList.Item(TeamList.Item(iHome).GetCurrentPlayers(i)).PPG
                iLeader = TeamList.Item(iHome).GetCurrentPlayers(i)
            End If
        Next
        If iLeader > 0 Then
            With PlayerList.Item(iLeader)
                aHVals(1) = UCase(.GetFirstName & " " & .GetLastName) & " (" & ConvertPosition(.Position) & " - " & ConvertToYear(.Experience) & ") - " & Format(CurrentStatsList.Item(iLeader).PPG, "0.0") & " PPG"
            End With
        Else
            aHVals(1) = "N/A"
        End If

        iLeader = 0
        dHigh = 0
        For i = 1 To TeamList.Item(iHome).NumPlayers
            If CurrentStatsList.Item(TeamList.Item(iHome).GetCurrentPlayers(i)).APG > dHigh Then
                dHigh = CurrentStatsList.Item(TeamList.Item(iHome).GetCurrentPlayers(i)).APG
                iLeader = TeamList.Item(iHome).GetCurrentPlayers(i)
            End If
        Next
        If iLeader > 0 Then
            With PlayerList.Item(iLeader)
                aHVals(2) = UCase(.GetFirstName & " " & .GetLastName) & " (" & ConvertPosition(.Position) & " - " & ConvertToYear(.Experience) & ") - " & Format(CurrentStatsList.Item(iLeader).APG, "0.0") & " APG"
            End With
        Else
            aHVals(2) = "N/A"
        End If


        iLeader = 0
        dHigh = 0
        For i = 1 To TeamList.Item(iHome).NumPlayers
            If CurrentStatsList.Item(TeamList.Item(iHome).GetCurrentPlayers(i)).RPG > dHigh Then
                dHigh = CurrentStatsList.Item(TeamList.Item(iHome).GetCurrentPlayers(i)).RPG
                iLeader = TeamList.Item(iHome).GetCurrentPlayers(i)
            End If
        Next
        If iLeader > 0 Then
            With PlayerList.Item(iLeader)
                aHVals(3) = UCase(.GetFirstName & " " & .GetLastName) & " (" & ConvertPosition(.Position) & " - " & ConvertToYear(.Experience) & ") - " & Format(CurrentStatsList.Item(iLeader).RPG, "0.0") & " RPG"
            End With
        Else
            aHVals(3) = "N/A"
        End If


        ' Each cell repeats the team logo before the leader text, so the reader can tell which row
        ' is which team.
        sb.Append("<tr><td>" & sALG & " " & aAVals(1) & "</td><td>" & sALG & " " & aAVals(2) & "</td><td>" & sALG & " " & aAVals(3) & "</td></tr>")
        sb.Append("<tr><td>" & sHLG & " " & aHVals(1) & "</td><td>" & sHLG & " " & aHVals(2) & "</td><td>" & sHLG & " " & aHVals(3) & "</td></tr>")
        sb.Append("</tbody>")


        Return sb.ToString
    End Function
    ''' <summary>
    ''' Turns the scouted credit difference between the coach's team and the opponent into a win
    ''' percentage. It uses team and opponent, not home and away, so the result is always from the
    ''' coach's side.
    ''' </summary>
    Private Function GetWinChance() As Double
        Dim iScoutDelta As Integer
        Dim dWinChance As Double

        'Determine win chance
        iScoutDelta = 0
        ' Depth chart slots 1 to 9 on both teams count, and empty slots (0) are skipped.
        For i = 1 To 9
            If TeamList.Item(iTeam).GetDepthChart(i) > 0 Then
                iScoutDelta = iScoutDelta + PlayerList.Item(TeamList.Item(iTeam).GetDepthChart(i)).GetScoutedCredits(1)
            End If

            If TeamList.Item(iOpponentID).GetDepthChart(i) > 0 Then
                iScoutDelta = iScoutDelta - Int(PlayerList.Item(TeamList.Item(iOpponentID).GetDepthChart(i)).GetScoutedCredits(1))
            End If
        Next

        ' The difference is first clamped to ±1999, which limits the step before the percentage
        ' clamp.
        If iScoutDelta > 1999 Then
            iScoutDelta = 1999
        ElseIf iScoutDelta < -1999 Then
            iScoutDelta = -1999
        End If

        ' The percentage is 50 plus the floor of the difference divided by 50. A difference of 730
        ' gives 14.6, which floors to 14, for 64. A difference of -730 gives -14.6, which floors
        ' to -15, for 35. The clamped extreme of -1999 gives 10.
        dWinChance = 50 + Int(iScoutDelta / 50)
        ' The result is kept between 10 and 90, so the page never shows a sure win or a sure loss.
        If dWinChance > 90 Then
            dWinChance = 90
        ElseIf dWinChance < 10 Then
            dWinChance = 10
        End If

        Return dWinChance
    End Function

    ''' <summary>
    ''' Switches the league's loaded team to the opponent and navigates to the dashboard page,
    ''' replacing this page.
    ''' </summary>
    Public Function loadOppDashboard(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        ' iOpponentID is set only by PageIntro, so this call shows the right team only after
        ' returnItems has run for this report.
        League.TeamLoaded = iOpponentID
        webui.GoToPage("html/dashboard.html", True)
    End Function

End Class
