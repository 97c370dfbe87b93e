' Builds the league insights page for the loaded team. When the page finishes loading, it fills
' the window title and date, then ShowTeamRankings renders two HTML panels: one ranks the loaded
' team's per-game, shooting and rating figures against every other team, the other names the
' league leader in each figure. Each public function taking a WebUI and a JSON object computes
' chart or table data on demand and returns it, mostly as a dictionary of parallel arrays with
' team colors. The data comes from the shared TeamList, TeamStatsList, PlayerList and
' CurrentStatsList collections, or from the game database for prestige. Every calculation is
' centred on League.TeamLoaded, which must index a valid team before any of them run. Apart from
' the form-tracking globals set on load, the only state kept between calls is the color cached in
' sColor.
Imports ElectricUI
Imports System.Collections.Specialized
Imports System.Text

Public Class insights
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Per-instance cache of the HTML color handed out by returnItems; it starts empty and, once
    ''' filled, is reused by every later call on this page object.
    ''' </summary>
    Dim sColor As String

    ''' <summary>
    ''' The form being left is copied into sLastForm before Insights becomes the active form, so
    ''' these two assignments must stay in this order or the previous form name is lost.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "Insights"

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub

    ''' <summary>
    ''' Puts the league name in the center title region, prefixed by the league logo only when that
    ''' logo file exists, puts today's date in the right region, then renders both ranking panels.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)
        Dim sTitle As String
        Dim sToday As String

        sTitle = League.GetLeagueName()
        If fileExists(League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath()) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> " & sTitle)
        Else
            webui.setCenterWindowRegion(sTitle)
        End If

        sToday = GetToday()
        webui.setRightWindowRegion(sToday)

        ShowTeamRankings()

    End Sub


    Public Overrides Sub CloseDown(ByVal webui As WebUI)
    End Sub


    ''' <summary>
    ''' Returns a dictionary with a single color key. The first call resolves it: the loaded team's
    ''' primary color, converted from its OLE integer to an HTML color string, or black when
    ''' League.TeamLoaded is zero or less. The result is cached in sColor, so a team loaded after
    ''' that first call does not change what this instance returns.
    ''' </summary>
    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim msg As New Dictionary(Of String, Object)

        ' Empty, a single space or Nothing all count as not yet resolved.
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            If League.TeamLoaded > 0 Then
                sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If

        msg.Add("color", sColor)


        Return msg

    End Function

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub


    ''' <summary>
    ''' Supplies the fixed background image for this page through ICustomPageBackground.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Writes markup into the #teamranks and #leagueranks elements through g_webUI, not the webui
    ''' argument the page handlers receive. Each figure takes the same two steps: a per-game or
    ''' per-attempt ratio for the loaded team, then a pass over all teams to rank it or to find the
    ''' leader. Figures go three per statistics row, four rows per panel: points, assists, rebounds;
    ''' points allowed, blocks, steals; field goal, three point and free throw percentages;
    ''' offensive, defensive and net ratings.
    ''' </summary>
    Private Sub ShowTeamRankings()

        Dim sString As String
        Dim TempValue As Double
        Dim TempRank As Integer
        Dim sSuffix As String
        Dim j As Integer

        Dim TempRat0, TempRat1, TempRat2 As Double

        Dim teamstats As clsTeamStat

        ' teamstats is the loaded team's record. TeamStatsList and TeamList are indexed from 1 by
        ' the same team number, and every loop below relies on that pairing.
        teamstats = TeamStatsList(league.TeamLoaded)

        sString = "<br><div class='ui three inverted statistics'>"

        'PPG
        If teamstats.TeamG > 0 Then
            ' With no games played the team shows 0.0 and the division is skipped.
            TempValue = teamstats.TeamPoints / teamstats.TeamG
        Else
            TempValue = 0
        End If
        ' Rank is one plus the number of other teams with a strictly higher value, so ties share a
        ' rank and teams without games are ignored. Example: the loaded team has 78.0, others have
        ' 81.5, 81.5, 74.0 and one has no games; two are higher, so TempRank is 3 and the label
        ' reads 3rd.
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamG > 0 Then
                    If TeamStatsList(j).TeamPoints / TeamStatsList(j).TeamG > TempValue Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        ' addsuffix turns the rank number into label text such as 1st or 22nd.
        sSuffix = addsuffix(TempRank)

            sString = sString & "<div class='statistic'>"
            sString = sString & "<div class='value'>"
            ' Per-game figures show one decimal; the shooting percentages further down use the
            ' .000 pattern, so 0.4567 prints as .457 with no leading zero.
            sString = sString & Format(TempValue, "0.0")
            sString = sString & "</div>"
            sString = sString & "<div class='label'>"
        sString = sString & "Points Per Game" & " (" & sSuffix & ")"
            sString = sString & "</div>"
            sString = sString & "</div>"

        'APG
        If teamstats.TeamG > 0 Then
            ' Assists per game, ranked by the same count-the-better-teams rule as points.
            TempValue = teamstats.TeamAssists / teamstats.TeamG
        Else
            TempValue = 0
        End If
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamG > 0 Then
                    If TeamStatsList(j).TeamAssists / TeamStatsList(j).TeamG > TempValue Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        sSuffix = addsuffix(TempRank)

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        sString = sString & Format(TempValue, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Assists Per Game" & " (" & sSuffix & ")"
        sString = sString & "</div>"
        sString = sString & "</div>"

        'RPG
        If teamstats.TeamG > 0 Then
            ' Rebounds are offensive plus defensive, divided by games.
            TempValue = (teamstats.TeamDefRebounds + teamstats.TeamOffRebounds) / teamstats.TeamG
        Else
            TempValue = 0
        End If
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamG > 0 Then
                    If (TeamStatsList(j).TeamDefRebounds + TeamStatsList(j).TeamOffRebounds) / TeamStatsList(j).TeamG > TempValue Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        sSuffix = addsuffix(TempRank)

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        sString = sString & Format(TempValue, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Rebounds Per Game" & " (" & sSuffix & ")"
        sString = sString & "</div>"
        sString = sString & "</div>"

        ' Closes the first statistics row; the breaks space it from the next row.
        sString = sString & "</div><br /><br /><br /><br />"

        sString = sString & "<div class='ui three inverted statistics'>"

        'Opppoints
        If teamstats.TeamG > 0 Then
            ' Points allowed per game, divided by the loaded team's own game count.
            TempValue = teamstats.OpponentPoints / teamstats.TeamG
        Else
            TempValue = 0
        End If
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamG > 0 Then
                    ' The comparison is reversed here: fewer points allowed is better, so only
                    ' teams allowing strictly fewer points push the loaded team down, and the team
                    ' allowing the fewest ranks 1st.
                    If TeamStatsList(j).OpponentPoints / TeamStatsList(j).TeamG < TempValue Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        sSuffix = addsuffix(TempRank)

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        sString = sString & Format(TempValue, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Pts Allow Per Game" & " (" & sSuffix & ")"
        sString = sString & "</div>"
        sString = sString & "</div>"


        'BPG
        If teamstats.TeamG > 0 Then
            TempValue = teamstats.TeamBlocks / teamstats.TeamG
        Else
            TempValue = 0
        End If
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamG > 0 Then
                    If TeamStatsList(j).TeamBlocks / TeamStatsList(j).TeamG > TempValue Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        sSuffix = addsuffix(TempRank)

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        sString = sString & Format(TempValue, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Blocks Per Game" & " (" & sSuffix & ")"
        sString = sString & "</div>"
        sString = sString & "</div>"

        'SPG
        If teamstats.TeamG > 0 Then
            TempValue = teamstats.TeamSteals / teamstats.TeamG
        Else
            TempValue = 0
        End If
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamG > 0 Then
                    If TeamStatsList(j).TeamSteals / TeamStatsList(j).TeamG > TempValue Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        sSuffix = addsuffix(TempRank)

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        sString = sString & Format(TempValue, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Steals Per Game" & " (" & sSuffix & ")"
        sString = sString & "</div>"
        sString = sString & "</div>"

        sString = sString & "</div><br /><br /><br /><br />"

        sString = sString & "<div class='ui three inverted statistics'>"

        'FGP
        If teamstats.TeamFGA > 0 Then
            ' Shooting percentages guard on attempts instead of games, so a team with games but no
            ' attempts shows .000 and is left out of the ranking.
            TempValue = teamstats.TeamFGM / teamstats.TeamFGA
        Else
            TempValue = 0
        End If
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamFGA > 0 Then
                    If TeamStatsList(j).TeamFGM / TeamStatsList(j).TeamFGA > TempValue Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        sSuffix = addsuffix(TempRank)

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        sString = sString & Format(TempValue, ".000")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Field Goal Pct" & " (" & sSuffix & ")"
        sString = sString & "</div>"
        sString = sString & "</div>"

        '3PP
        If teamstats.TeamFG3PA > 0 Then
            TempValue = teamstats.TeamFG3PM / teamstats.TeamFG3PA
        Else
            TempValue = 0
        End If
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamFG3PA > 0 Then
                    If TeamStatsList(j).TeamFG3PM / TeamStatsList(j).TeamFG3PA > TempValue Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        sSuffix = addsuffix(TempRank)

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        sString = sString & Format(TempValue, ".000")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Three Point Pct" & " (" & sSuffix & ")"
        sString = sString & "</div>"
        sString = sString & "</div>"

        '3FTP
        If teamstats.TeamFTA > 0 Then
            TempValue = teamstats.TeamFTM / teamstats.TeamFTA
        Else
            TempValue = 0
        End If
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamFTA > 0 Then
                    If TeamStatsList(j).TeamFTM / TeamStatsList(j).TeamFTA > TempValue Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        sSuffix = addsuffix(TempRank)

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        sString = sString & Format(TempValue, ".000")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Free Throw Pct" & " (" & sSuffix & ")"
        sString = sString & "</div>"
        sString = sString & "</div>"

        sString = sString & "</div><br /><br /><br /><br />"

        sString = sString & "<div class='ui three inverted statistics'>"

        '3ORAT
        If teamstats.TeamG > 0 Then
            ' Offensive rating is points over a possession estimate (FGA minus offensive rebounds,
            ' plus turnovers, plus 0.4 of FTA), times 100. Example: 80 points, 60 FGA, 10
            ' offensive rebounds, 12 turnovers and 20 FTA give 60 - 10 + 12 + 8 = 70, and 80 / 70
            ' * 100 shows as 114.3.
            TempRat0 = teamstats.TeamPoints / (teamstats.TeamFGA - teamstats.TeamOffRebounds + teamstats.TeamTurnovers + (0.4 * teamstats.TeamFTA))
            TempRat0 = TempRat0 * 100
        Else
            TempRat0 = 0
        End If
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamG > 0 Then
                    ' TempRat1 is scratch here; it is set again for the loaded team in the
                    ' defensive block before its value is used.
                    TempRat1 = TeamStatsList(j).TeamPoints / (TeamStatsList(j).TeamFGA - TeamStatsList(j).TeamOffRebounds + TeamStatsList(j).TeamTurnovers + (0.4 * TeamStatsList(j).TeamFTA))
                    TempRat1 = TempRat1 * 100
                    If TempRat1 > TempRat0 Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        sSuffix = addsuffix(TempRank)

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        sString = sString & Format(TempRat0, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Offensive Rating" & " (" & sSuffix & ")"
        sString = sString & "</div>"
        sString = sString & "</div>"

        '3DRAT
        If teamstats.TeamG > 0 Then
            ' Defensive rating applies the same estimate to opponent totals, giving points allowed
            ' per 100 opponent possessions; lower is better, so the loop below counts only teams
            ' with a strictly lower value.
            TempRat1 = teamstats.OpponentPoints / (teamstats.OpponentFGA - teamstats.OpponentOffRebounds + teamstats.OpponentTurnovers + (0.4 * teamstats.OpponentFTA))
            TempRat1 = TempRat1 * 100
        Else
            TempRat1 = 0
        End If
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamG > 0 Then
                    ' TempRat2 is the scratch value in this loop, so TempRat0 (the loaded team's
                    ' offensive rating) and TempRat1 (its defensive rating) survive for the net
                    ' rating.
                    TempRat2 = TeamStatsList(j).OpponentPoints / (TeamStatsList(j).OpponentFGA - TeamStatsList(j).OpponentOffRebounds + TeamStatsList(j).OpponentTurnovers + (0.4 * TeamStatsList(j).OpponentFTA))
                    TempRat2 = TempRat2 * 100
                    If TempRat2 < TempRat1 Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        sSuffix = addsuffix(TempRank)

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        sString = sString & Format(TempRat1, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Defensive Rating" & " (" & sSuffix & ")"
        sString = sString & "</div>"
        sString = sString & "</div>"

        '3NRAT
        TempRat2 = TempRat0 - TempRat1
        ' TempRat2 now holds the loaded team's net rating, taken just above from TempRat0 and
        ' TempRat1, which still held its offensive and defensive ratings. The loop below reuses
        ' TempRat0, TempRat1 and TempValue as scratch, so that subtraction has to stay ahead of
        ' it.
        TempRank = 1
        For j = 1 To TeamList.Count()
            If j <> League.TeamLoaded Then
                If TeamStatsList(j).TeamG > 0 Then
                    TempRat0 = TeamStatsList(j).TeamPoints / (TeamStatsList(j).TeamFGA - TeamStatsList(j).TeamOffRebounds + TeamStatsList(j).TeamTurnovers + (0.4 * TeamStatsList(j).TeamFTA))
                    TempRat0 = TempRat0 * 100
                    TempRat1 = TeamStatsList(j).OpponentPoints / (TeamStatsList(j).OpponentFGA - TeamStatsList(j).OpponentOffRebounds + TeamStatsList(j).OpponentTurnovers + (0.4 * TeamStatsList(j).OpponentFTA))
                    TempRat1 = TempRat1 * 100
                    ' Net rating for team j is its offensive rating minus its defensive rating,
                    ' and a higher value ranks ahead. Example: 112.0 offense and 104.5 defense
                    ' give 7.5.
                    TempValue = TempRat0 - TempRat1
                    If TempValue > TempRat2 Then
                        TempRank = TempRank + 1
                    End If
                End If
            End If
        Next j

        sSuffix = addsuffix(TempRank)

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        sString = sString & Format(TempRat2, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Net Rating" & " (" & sSuffix & ")"
        sString = sString & "</div>"
        sString = sString & "</div>"

        sString = sString & "</div>"

        ' Faint fixed-position watermark of the loaded team's logo behind the team panel.
        sString = sString & "<img style='position:fixed; opacity:0.1; left:425px; top:350px; height:450px; width:450px' src='disk://graphics/logos/" & TeamList(league.TeamLoaded).GetLogoPath() & "'>"

        ' If(sString, "") passes an empty string in case sString is Nothing.
        g_webUI.html("#teamranks", If(sString, ""), False)


        'Team Leaders
        sString = "<br><div class='ui three inverted statistics'>"

        'PPG
        TempRank = 0
        ' Leader search: TempRank holds the leading team's index, 0 until some team qualifies, and
        ' TempValue the best value so far. Seeding at 0 means only a positive figure can lead. The
        ' strict comparison keeps the first team in list order when two share the top value.
        ' Unlike the ranking panel, every team is considered, the loaded one included.
        TempValue = 0
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamG > 0 Then
                If TeamStatsList(j).TeamPoints / TeamStatsList(j).TeamG > TempValue Then
                    TempValue = TeamStatsList(j).TeamPoints / TeamStatsList(j).TeamG
                    TempRank = j
                End If
            End If
        Next j

            sString = sString & "<div class='statistic'>"
            sString = sString & "<div class='value'>"
            ' The logo with its school and mascot tooltip appears only when a leader was found;
            ' otherwise only the value is shown, which is still 0.0.
            If TempRank > 0 Then
                sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
            End If
            sString = sString & Format(TempValue, "0.0")
            sString = sString & "</div>"
            sString = sString & "<div class='label'>"
            sString = sString & "Points Per Game Leader"
            sString = sString & "</div>"
            sString = sString & "</div>"

        'APG
        TempRank = 0
        TempValue = 0
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamG > 0 Then
                If TeamStatsList(j).TeamAssists / TeamStatsList(j).TeamG > TempValue Then
                    TempValue = TeamStatsList(j).TeamAssists / TeamStatsList(j).TeamG
                    TempRank = j
                End If
            End If
        Next j

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        If TempRank > 0 Then
            sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
        End If
        sString = sString & Format(TempValue, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Assists Per Game Leader"
        sString = sString & "</div>"
        sString = sString & "</div>"

        'RPG
        TempRank = 0
        TempValue = 0
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamG > 0 Then
                If (TeamStatsList(j).TeamOffRebounds + TeamStatsList(j).TeamDefRebounds) / TeamStatsList(j).TeamG > TempValue Then
                    TempValue = (TeamStatsList(j).TeamOffRebounds + TeamStatsList(j).TeamDefRebounds) / TeamStatsList(j).TeamG
                    TempRank = j
                End If
            End If
        Next j

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        If TempRank > 0 Then
            sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
        End If
        sString = sString & Format(TempValue, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Rebounds Per Game Leader"
        sString = sString & "</div>"
        sString = sString & "</div>"

        sString = sString & "</div><br /><br /><br /><br />"

        sString = sString & "<div class='ui three inverted statistics'>"

        'Opppoints
        TempRank = 0
        ' Lower is better for points allowed, so the seed is 1000 and a team takes the lead only
        ' when its average is strictly lower than the best so far.
        TempValue = 1000
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamG > 0 Then
                If TeamStatsList(j).OpponentPoints / TeamStatsList(j).TeamG < TempValue Then
                    TempValue = TeamStatsList(j).OpponentPoints / TeamStatsList(j).TeamG
                    TempRank = j
                End If
            End If
        Next j

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        If TempRank > 0 Then
            sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
            sString = sString & Format(TempValue, "0.0")
        Else
            ' With no qualifying team the 1000 seed is not printed; the literal text 0.0 is
            ' written instead.
            sString = sString & Format("0.0")
        End If
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Pts Allow Per Game Leader"
        sString = sString & "</div>"
        sString = sString & "</div>"

        'BPG
        TempRank = 0
        TempValue = 0
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamG > 0 Then
                If TeamStatsList(j).TeamBlocks / TeamStatsList(j).TeamG > TempValue Then
                    TempValue = TeamStatsList(j).TeamBlocks / TeamStatsList(j).TeamG
                    TempRank = j
                End If
            End If
        Next j

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        If TempRank > 0 Then
            sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
        End If
        sString = sString & Format(TempValue, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Blocks Per Game Leader"
        sString = sString & "</div>"
        sString = sString & "</div>"

        'SPG
        TempRank = 0
        TempValue = 0
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamG > 0 Then
                If TeamStatsList(j).TeamSteals / TeamStatsList(j).TeamG > TempValue Then
                    TempValue = TeamStatsList(j).TeamSteals / TeamStatsList(j).TeamG
                    TempRank = j
                End If
            End If
        Next j

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        If TempRank > 0 Then
            sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
        End If
        sString = sString & Format(TempValue, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Steals Per Game Leader"
        sString = sString & "</div>"
        sString = sString & "</div>"

        sString = sString & "</div><br /><br /><br /><br />"

        sString = sString & "<div class='ui three inverted statistics'>"

        'FGP
        TempRank = 0
        ' Percentage leaders need attempts rather than games, matching the guards in the ranking
        ' panel.
        TempValue = 0
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamFGA > 0 Then
                If TeamStatsList(j).TeamFGM / TeamStatsList(j).TeamFGA > TempValue Then
                    TempValue = TeamStatsList(j).TeamFGM / TeamStatsList(j).TeamFGA
                    TempRank = j
                End If
            End If
        Next j

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        If TempRank > 0 Then
            sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
        End If
        sString = sString & Format(TempValue, ".000")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Field Goal Percentage Leader"
        sString = sString & "</div>"
        sString = sString & "</div>"

        '3PP
        TempRank = 0
        TempValue = 0
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamFG3PA > 0 Then
                If TeamStatsList(j).TeamFG3PM / TeamStatsList(j).TeamFG3PA > TempValue Then
                    TempValue = TeamStatsList(j).TeamFG3PM / TeamStatsList(j).TeamFG3PA
                    TempRank = j
                End If
            End If
        Next j

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        If TempRank > 0 Then
            sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
        End If
        sString = sString & Format(TempValue, ".000")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Three Point Percentage Leader"
        sString = sString & "</div>"
        sString = sString & "</div>"

        '3FTP
        TempRank = 0
        TempValue = 0
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamFTA > 0 Then
                If TeamStatsList(j).TeamFTM / TeamStatsList(j).TeamFTA > TempValue Then
                    TempValue = TeamStatsList(j).TeamFTM / TeamStatsList(j).TeamFTA
                    TempRank = j
                End If
            End If
        Next j

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        If TempRank > 0 Then
            sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
        End If
        sString = sString & Format(TempValue, ".000")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Free Throw Percentage Leader"
        sString = sString & "</div>"
        sString = sString & "</div>"

        sString = sString & "</div><br /><br /><br /><br />"

        sString = sString & "<div class='ui three inverted statistics'>"

        '3ORAT
        TempRank = 0
        TempValue = 0
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamG > 0 Then
                ' Uses the same possession estimate as the ranking panel, so the two panels agree
                ' only while both copies of the formula match.
                TempRat0 = TeamStatsList(j).TeamPoints / (TeamStatsList(j).TeamFGA - TeamStatsList(j).TeamOffRebounds + TeamStatsList(j).TeamTurnovers + (0.4 * TeamStatsList(j).TeamFTA))
                TempRat0 = TempRat0 * 100
                If TempRat0 > TempValue Then
                    TempValue = TempRat0
                    TempRank = j
                End If
            End If
        Next j

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        If TempRank > 0 Then
            sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
        End If
        sString = sString & Format(TempValue, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Offensive Rating Leader"
        sString = sString & "</div>"
        sString = sString & "</div>"

        '3DRAT
        TempRank = 0
        ' The defensive rating leader has the lowest value, so this search is again seeded at 1000
        ' with a strictly-lower test.
        TempValue = 1000
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamG > 0 Then
                TempRat1 = TeamStatsList(j).OpponentPoints / (TeamStatsList(j).OpponentFGA - TeamStatsList(j).OpponentOffRebounds + TeamStatsList(j).OpponentTurnovers + (0.4 * TeamStatsList(j).OpponentFTA))
                TempRat1 = TempRat1 * 100
                If TempRat1 < TempValue Then
                    TempValue = TempRat1
                    TempRank = j
                End If
            End If
        Next j

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        If TempRank > 0 Then
            sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
            sString = sString & Format(TempValue, "0.0")
        Else
            sString = sString & Format("0.0")
        End If
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Defensive Rating Leader"
        sString = sString & "</div>"
        sString = sString & "</div>"

        '3NRAT
        TempRank = 0
        ' The net rating search starts from 0, so when every team's net rating is zero or negative
        ' no leader is named and 0.0 is shown.
        TempValue = 0
        For j = 1 To TeamList.Count()
            If TeamStatsList(j).TeamG > 0 Then
                TempRat0 = TeamStatsList(j).TeamPoints / (TeamStatsList(j).TeamFGA - TeamStatsList(j).TeamOffRebounds + TeamStatsList(j).TeamTurnovers + (0.4 * TeamStatsList(j).TeamFTA))
                TempRat0 = TempRat0 * 100
                TempRat1 = TeamStatsList(j).OpponentPoints / (TeamStatsList(j).OpponentFGA - TeamStatsList(j).OpponentOffRebounds + TeamStatsList(j).OpponentTurnovers + (0.4 * TeamStatsList(j).OpponentFTA))
                TempRat1 = TempRat1 * 100
                TempRat2 = TempRat0 - TempRat1
                If TempRat2 > TempValue Then
                    TempValue = TempRat2
                    TempRank = j
                End If
            End If
        Next j

        sString = sString & "<div class='statistic'>"
        sString = sString & "<div class='value'>"
        If TempRank > 0 Then
            sString = sString & "<div class='ui image' data-tooltip='" & TeamList(TempRank).GetSchoolName() & " " & TeamList(TempRank).GetMascotName() & "'><img src='disk://graphics/logos/" + TeamList(TempRank).GetLogoPath() + "' class='ui circular inline image'></div>"
        End If
        sString = sString & Format(TempValue, "0.0")
        sString = sString & "</div>"
        sString = sString & "<div class='label'>"
        sString = sString & "Net Rating Leader"
        sString = sString & "</div>"
        sString = sString & "</div>"

        sString = sString & "</div>"

        ' Faint watermark of the league logo behind the leaders panel.
        sString = sString & "<img style='position:fixed; opacity:0.1; left:1350px; top:400px; height:300px; width:300px' src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "'>"

        g_webUI.html("#leagueranks", If(sString, ""), False)


        ' Only clears the local reference to the loaded team's stats record.
        teamstats = Nothing



    End Sub

    ''' <summary>
    ''' Returns the loaded team's per-game averages beside its opponents' averages, both divided by
    ''' the loaded team's games. The figures are points, assists, rebounds, blocks, steals and
    ''' turnovers, plus both team colors. Slot 0 of each seven-slot array is unused; slots 1 to 6
    ''' feed the team and opp keys in that order.
    ''' </summary>
    Public Function loadTeamvOpp(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim msg As New Dictionary(Of String, Object)
        Dim tTeamStatsArray(6) As Double
        Dim tOppStatsArray(6) As Double
        Dim i As Integer

        If TeamStatsList(League.TeamLoaded).TeamG <> 0 Then
            ' Format rounds each average to one decimal as text, and storing it in the Double
            ' array turns it back into a number. For example, 1234 points in 15 games (82.266...)
            ' is stored as 82.3.
            Dim TeamData As clsTeamStat = TeamStatsList(League.TeamLoaded)
            'TEAM
            tTeamStatsArray(1) = Format((TeamData.TeamPoints) / (TeamData.TeamG), "0.0") 'avgPoints
            tTeamStatsArray(2) = Format((TeamData.TeamAssists) / (TeamData.TeamG), "0.0") 'avgAssists
            tTeamStatsArray(3) = Format((TeamData.TeamOffRebounds + TeamData.TeamDefRebounds) / (TeamData.TeamG), "0.0") 'avgRebounds
            tTeamStatsArray(4) = Format((TeamData.TeamBlocks) / (TeamData.TeamG), "0.0") 'avgBlocks
            tTeamStatsArray(5) = Format((TeamData.TeamSteals) / (TeamData.TeamG), "0.0") 'avgSteals
            tTeamStatsArray(6) = Format((TeamData.TeamTurnovers) / (TeamData.TeamG), "0.0") 'avgTurnovers
            'OPP
            tOppStatsArray(1) = Format((TeamData.OpponentPoints) / (TeamData.TeamG), "0.0") 'avgPoints
            tOppStatsArray(2) = Format((TeamData.OpponentAssists) / (TeamData.TeamG), "0.0") 'avgAssists
            tOppStatsArray(3) = Format((TeamData.OpponentOffRebounds + TeamData.OpponentDefRebounds) / (TeamData.TeamG), "0.0") 'avgRebounds
            tOppStatsArray(4) = Format((TeamData.OpponentBlocks) / (TeamData.TeamG), "0.0") 'avgBlocks
            tOppStatsArray(5) = Format((TeamData.OpponentSteals) / (TeamData.TeamG), "0.0") 'avgSteals
            tOppStatsArray(6) = Format((TeamData.OpponentTurnovers) / (TeamData.TeamG), "0.0") 'avgTurnovers

            TeamData = Nothing
        Else
            ' With no games every average is reported as zero; the text 0.0 converts to 0 in the
            ' Double arrays.
            For i = 1 To 6
                tTeamStatsArray(i) = "0.0"
                tOppStatsArray(i) = "0.0"
            Next
        End If

        msg.Add("teamppg", tTeamStatsArray(1))
        msg.Add("teamapg", tTeamStatsArray(2))
        msg.Add("teamrpg", tTeamStatsArray(3))
        msg.Add("teambpg", tTeamStatsArray(4))
        msg.Add("teamspg", tTeamStatsArray(5))
        msg.Add("teamtopg", tTeamStatsArray(6))

        msg.Add("oppppg", tOppStatsArray(1))
        msg.Add("oppapg", tOppStatsArray(2))
        msg.Add("opprpg", tOppStatsArray(3))
        msg.Add("oppbpg", tOppStatsArray(4))
        msg.Add("oppspg", tOppStatsArray(5))
        msg.Add("opptopg", tOppStatsArray(6))

        ' Both colors go out as HTML color strings converted from the team's stored OLE color
        ' integers.
        msg.Add("team1color", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).PrimeColor)))
        msg.Add("team1colortwo", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).SecondColor)))

        Return msg

    End Function

    ''' <summary>
    ''' Returns the inner HTML of a table: a header row and one body row per team in TeamList order.
    ''' Each row has the record, winning percentage and eight efficiency columns. The offensive
    ''' columns are effective field goal percentage, turnover share, offensive rebound share and
    ''' free throw rate from the team's totals. The defensive four use the opponent totals the same
    ''' way.
    ''' </summary>
    Public Function loadShow4FTeam(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim sb As New StringBuilder()

        sb.Append("<thead><tr><th>Team</th><th>W</th><th>L</th><th>Win%</th><th>OFF eFG%</th><th>OFF TOV%</th><th>OFF ORB%</th><th>OFF FT Rate</th><th>DEF eFG%</th><th>DEF TOV%</th><th>DEF ORB%</th><th>DEF FT Rate</th></tr></thead>")
        sb.Append("<tbody>")
        For i As Integer = 1 To TeamList.Count
            Dim Win As Double
            Dim OeFG, OTOV, OORB, OFTR, DeFG, DTOV, DORB, DFTR As String
            With TeamStatsList(i)
                If .TeamG > 0 Then
                    ' Winning percentage is wins over wins plus losses; 18 wins and 7 losses give
                    ' .720.
                    Win = (TeamList.item(i).Wins) / (TeamList.item(i).Wins + TeamList.item(i).Losses)
                    ' Effective field goal percentage counts each made three as one and a half
                    ' makes: 30 makes including 8 threes on 65 attempts give (30 + 4) / 65, shown
                    ' as .523.
                    OeFG = Format(((.TeamFGM + (0.5 * .TeamFG3PM)) / (.TeamFGA)), ".000")
                    ' Turnover share is turnovers over field goal attempts plus 0.44 of free throw
                    ' attempts plus turnovers.
                    OTOV = Format(.TeamTurnovers / (.TeamFGA + (0.44 * .TeamFTA) + .TeamTurnovers), ".000")
                    ' Offensive rebound share compares the team's offensive rebounds with the
                    ' opponents' defensive rebounds; the defensive column below swaps the two
                    ' sides.
                    OORB = Format((.TeamOffRebounds) / (.TeamOffRebounds + .OpponentDefRebounds), ".000")
                    ' Free throw rate is made free throws per field goal attempt times 100, shown
                    ' with one decimal unlike the .000 columns.
                    OFTR = Format((.TeamFTM / .TeamFGA) * 100, "0.0")
                    DeFG = Format(((.OpponentFGM + (0.5 * .OpponentFG3PM)) / (.OpponentFGA)), ".000")
                    DTOV = Format(.OpponentTurnovers / (.OpponentFGA + (0.44 * .OpponentFTA) + .OpponentTurnovers), ".000")
                    DORB = Format((.OpponentOffRebounds) / (.OpponentOffRebounds + .TeamDefRebounds), ".000")
                    DFTR = Format((.OpponentFTM / .OpponentFGA) * 100, "0.0")
                Else
                    ' Teams without games show placeholder text and a zero winning percentage.
                    Win = 0
                    OeFG = ".000"
                    OTOV = ".000"
                    OORB = ".000"
                    OFTR = "0.0"
                    DeFG = ".000"
                    DTOV = ".000"
                    DORB = ".000"
                    DFTR = "0.0"
                End If
            End With
            ' The cells must follow the twelve header cells above: logo and name, W, L, Win%, then
            ' the four offensive and four defensive columns.
            sb.Append("<tr><td><image src='disk://graphics/logos/" & TeamList(i).GetLogoPath() & "' height='15' width='15'> " & TeamList(i).GetSchoolName() & " " & TeamList(i).GetMascotName() & "</td><td>" & TeamList(i).Wins & "</td><td>" & TeamList(i).Losses & "</td><td>" & Format(Win, ".000") & "</td><td>" & OeFG & "</td><td>" & OTOV & "</td><td>" & OORB & "</td><td>" & OFTR & "</td><td>" & DeFG & "</td><td>" & DTOV & "</td><td>" & DORB & "</td><td>" & DFTR & "</td></tr>")
        Next

        sb.Append("</tbody>")

        Return sb.ToString()

    End Function

    ''' <summary>
    ''' Returns chart data for each player on the loaded team. Names, usage, scoring efficiency and
    ''' points per game go into parallel arrays sharing one index, plus the team's two colors. The
    ''' arrays are sized NumPlayers, so they have NumPlayers + 1 slots; roster position i lands at
    ''' index i - 1, and the last slot stays unfilled.
    ''' </summary>
    Public Function loadEffvsUseTeam(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'load effciecncy versus usage
        Dim j As Integer
        Dim team1players(), tTeamStatArray() As String
        Dim tPtsPerPoss() As String
        Dim tPPG() As String
        Dim tTeamStats, tPlayerStats As Integer

        Dim msg As New Dictionary(Of String, Object)

        ReDim team1players(TeamList(League.TeamLoaded).NumPlayers)
        ReDim tTeamStatArray(TeamList(League.TeamLoaded).NumPlayers)
        ReDim tPtsPerPoss(TeamList(League.TeamLoaded).NumPlayers)
        ReDim tPPG(TeamList(League.TeamLoaded).NumPlayers)

        'team 1 data

        If TeamList(League.TeamLoaded).PrimeColor = 0 Then
            ' A stored color of zero is replaced with the gray #666666, as in the other player
            ' charts.
            msg.Add("team1color", "#666666")
        Else
            msg.Add("team1color", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).PrimeColor)))
        End If
        If TeamList(League.TeamLoaded).SecondColor = 0 Then
            msg.Add("team1colortwo", "#666666")
        Else
            msg.Add("team1colortwo", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).SecondColor)))
        End If

        ' tTeamStats is the loaded team's games times 240; the usage formula below divides it by
        ' 5.
        tTeamStats = TeamStatsList(League.TeamLoaded).TeamG * 240
        j = -1

        For i As Integer = 1 To TeamList(League.TeamLoaded).NumPlayers
            j += 1
            ' GetCurrentPlayers(i) gives the player number that indexes both PlayerList and
            ' CurrentStatsList.
            tPlayerStats = TeamList(League.TeamLoaded).GetCurrentPlayers(i)
            team1players(j) = PlayerList(tPlayerStats).GetFirstName() & " " & PlayerList(tPlayerStats).GetLastName()

            With CurrentStatsList(tPlayerStats)
                If (.FGA > 0) Or (.FTA > 0) Then
                    ' Scoring efficiency is points over twice the shooting attempts, with each
                    ' free throw attempt weighted 0.44. Example: 100 points on 70 FGA and 25 FTA
                    ' give 100 / (2 * 81), shown as 0.62. Players with no attempts get 0.00 and a
                    ' 0.0 scoring average.
                    tPtsPerPoss(j) = Format((.Points / (2 * (.FGA + (.FTA * 0.44)))), "0.00")
                    tPPG(j) = Format(.PPG, "0.0")
                Else
                    tPtsPerPoss(j) = "0.00"
                    tPPG(j) = "0.0"
                End If
                If (.FGA > 0) Or (.FTA > 0) Or (.Assists > 0) Or (.Turnovers > 0) Then
                    ' Usage is 100 times the player's FGA + 0.44 FTA + turnovers, times team
                    ' minutes (tTeamStats / 5), over the player's minutes times the team's same
                    ' total. Example: 300 player plays in 600 minutes, 20 team games (960) and a
                    ' team total of 1500 give 100 * 300 * 960 / (600 * 1500) = 32.0.
                    tTeamStatArray(j) = Format(100 * (((.FGA + (0.44 * .FTA) + .Turnovers) * (tTeamStats / 5)) / (.Minutes * (TeamStatsList(League.TeamLoaded).TeamFGA + (0.44 * TeamStatsList(League.TeamLoaded).TeamFTA) + TeamStatsList(League.TeamLoaded).TeamTurnovers))), "0.0")
                Else
                    ' Players with none of the counted stats get a usage of 0.
                    tTeamStatArray(j) = 0
                End If
            End With
        Next


        msg.Add("lplayers", team1players)
        msg.Add("xusage", tTeamStatArray)
        msg.Add("ytsp", tPtsPerPoss)
        msg.Add("rppg", tPPG)

        Return msg

    End Function

    ''' <summary>
    ''' Produces the same efficiency-versus-usage data as loadEffvsUseTeam for every player on a
    ''' team in the loaded team's conference who averages at least 20 minutes, with two color
    ''' arrays. The first pass over PlayerList counts qualifying players to size the arrays (count +
    ''' 1 slots, the last unfilled). The second pass fills indexes 0 to count - 1. Both passes must
    ''' use the same filter for the indexes to fit the arrays.
    ''' </summary>
    Public Function loadEffvsUseConf(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'loads effciency versus usage
        Dim tFlag As Boolean
        Dim i As Integer
        Dim tPlayers, tPlayerCnt, tConfID As Integer
        Dim team0players(), tTeamStatArray() As String
        Dim tPtsPerPoss(), tPPG(), tColorA(), tColorB() As String
        Dim tTeamStats, tPlayerIdx As Integer

        Dim msg As New Dictionary(Of String, Object)

        tPlayerCnt = 0

        tConfID = TeamList(League.TeamLoaded).ConferenceID

        'Compute how many players to include.
        For i = 1 To PlayerList.Count()
            tFlag = True

            ' The single-line If...Else If consults TeamList only when TeamID is positive, so
            ' players without a team are dropped before any team lookup.
            If PlayerList(i).TeamID <= 0 Then tFlag = False Else If TeamList(PlayerList(i).TeamID).ConferenceID <> tConfID Then tFlag = False 'Filter for conference

            ' Players averaging under 20 minutes per game are dropped.
            If CurrentStatsList(i).MPG < 20 Then tFlag = False 'Filter for MPG
            If tFlag = True Then tPlayerCnt += 1
        Next i

        ReDim team0players(tPlayerCnt)
        ReDim tTeamStatArray(tPlayerCnt)
        ReDim tPtsPerPoss(tPlayerCnt)
        ReDim tPPG(tPlayerCnt)

        ReDim tColorA(tPlayerCnt)
        ReDim tColorB(tPlayerCnt)

        ' Set for the loaded team here, but each counted player's usage below recomputes it from
        ' that player's own team.
        tTeamStats = TeamStatsList(League.TeamLoaded).TeamG * 240
        tPlayerIdx = -1

        For i = 1 To PlayerList.Count()
            tFlag = True

            If PlayerList(i).TeamID <= 0 Then tFlag = False Else If TeamList(PlayerList(i).TeamID).ConferenceID <> tConfID Then tFlag = False 'Filter for conference

            If CurrentStatsList(i).MPG < 20 Then tFlag = False 'Filter for MPG
            If tFlag = True Then
                tPlayerIdx += 1

                tPlayers = PlayerList(i).PlayerID

                'get player Team colors
                If PlayerList(tPlayers).TeamID = League.TeamLoaded Then
                    ' Players on the loaded team get its primary color in both arrays. Other
                    ' players get an empty first color and their own team's primary color in the
                    ' second. Zero colors become #666666, and a player with no team gets #333333.
                    If TeamList(League.TeamLoaded).PrimeColor = 0 Then
                        tColorA(tPlayerIdx) = "#666666" 'chart.js doesnt like the color
                        tColorB(tPlayerIdx) = "#666666" 'chart.js doesnt like the color
                    Else
                        tColorA(tPlayerIdx) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).PrimeColor))
                        tColorB(tPlayerIdx) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).PrimeColor))
                    End If
                Else
                    tColorA(tPlayerIdx) = ""
                    If PlayerList(tPlayers).TeamID > 0 Then
                        If TeamList(PlayerList(tPlayers).TeamID).PrimeColor = 0 Then
                            tColorB(tPlayerIdx) = "#666666" 'chart.js doesnt like the color
                        Else
                            tColorB(tPlayerIdx) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(PlayerList(tPlayers).TeamID).PrimeColor))
                        End If
                    Else
                        tColorB(tPlayerIdx) = "#333333" 'chart.js doesnt like the color
                    End If
                End If

                'Capture player names
                If PlayerList(tPlayers).TeamID > 0 Then
                    ' Names carry the team abbreviation in parentheses because players from
                    ' several teams share the chart.
                    team0players(tPlayerIdx) = PlayerList(tPlayers).GetFirstName() & " " & PlayerList(tPlayers).GetLastName() & " (" & TeamList(PlayerList(tPlayers).TeamID).GetTeamAbbrev() & ")"
                Else
                    team0players(tPlayerIdx) = PlayerList(tPlayers).GetFirstName() & " " & PlayerList(tPlayers).GetLastName()
                End If

                'Capture player stats
                With CurrentStatsList(tPlayers)
                    If (.FGA > 0) Or (.FTA > 0) Then
                        tPtsPerPoss(tPlayerIdx) = Format((.Points / (2 * (.FGA + (.FTA * 0.44)))), "0.00")
                        tPPG(tPlayerIdx) = Format(.PPG, "0.0")
                    Else
                        tPtsPerPoss(tPlayerIdx) = "0.00"
                        tPPG(tPlayerIdx) = "0.0"
                    End If
                    If (.FGA > 0) Or (.FTA > 0) Or (.Assists > 0) Or (.Turnovers > 0) Then
                        ' Usage here uses the player's own team's games and totals rather than the
                        ' loaded team's.
                        tTeamStats = TeamStatsList(PlayerList(tPlayers).TeamID).TeamG * 240
                        tTeamStatArray(tPlayerIdx) = Format(100 * (((.FGA + (0.44 * .FTA) + .Turnovers) * (tTeamStats / 5)) / (.Minutes * (TeamStatsList(PlayerList(tPlayers).TeamID).TeamFGA + (0.44 * TeamStatsList(PlayerList(tPlayers).TeamID).TeamFTA) + TeamStatsList(PlayerList(tPlayers).TeamID).TeamTurnovers))), "0.0")
                    Else
                        tTeamStatArray(tPlayerIdx) = 0
                    End If
                End With
            End If
        Next

        msg.Add("lplayers", team0players)
        msg.Add("xusage", tTeamStatArray)
        msg.Add("ytsp", tPtsPerPoss)
        msg.Add("rppg", tPPG)
        msg.Add("color1", tColorA)
        msg.Add("color2", tColorB)

        Return msg

    End Function

    ''' <summary>
    ''' Returns field goal percentage against points per 40 minutes for every conference player with
    ''' a nonzero scoring average, building names and colors as loadEffvsUseConf does. The same
    ''' count-then-fill pattern sizes the arrays.
    ''' </summary>
    Public Function loadFGvsPP40(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'load FGP vs PP40

        Dim i As Integer
        Dim tPlayers, tMax, tConfID As Integer
        Dim tPPG40(), tFGP(), tPlayers1(), tColorA(), tColorB() As String

        Dim tFlag As Boolean

        Dim tPlayerIdx As Integer

        Dim msg As New Dictionary(Of String, Object)

        tMax = 0
        tConfID = TeamList(League.TeamLoaded).ConferenceID

        'Compute how many players to include.
        For i = 1 To PlayerList.Count()
            tFlag = True

            If PlayerList(i).TeamID <= 0 Then tFlag = False Else If TeamList(PlayerList(i).TeamID).ConferenceID <> tConfID Then tFlag = False 'Filter for conference

            ' Only players with a nonzero points per game are included; minutes play no part in
            ' this filter.
            If CurrentStatsList(i).PPG = 0 Then tFlag = False 'Filter for PPG
            If tFlag = True Then tMax += 1
        Next i

        ReDim tPlayers1(tMax)
        ReDim tPPG40(tMax)
        ReDim tFGP(tMax)

        ReDim tColorA(tMax)
        ReDim tColorB(tMax)

        ' Both counters restart at -1 and advance together, so they always match and the first
        ' included player lands at index 0.
        tMax = -1
        tPlayerIdx = -1

        For i = 1 To PlayerList.Count()
            tFlag = True

            If PlayerList(i).TeamID <= 0 Then tFlag = False Else If TeamList(PlayerList(i).TeamID).ConferenceID <> tConfID Then tFlag = False 'Filter for conference

            If CurrentStatsList(i).PPG = 0 Then tFlag = False 'Filter for PPG
            If tFlag = True Then
                tMax += 1
                tPlayerIdx += 1

                tPlayers = PlayerList(i).PlayerID

                'get player Team colors
                If PlayerList(tPlayers).TeamID = League.TeamLoaded Then
                    If TeamList(League.TeamLoaded).PrimeColor = 0 Then
                        tColorA(tPlayerIdx) = "#666666" 'chart.js doesnt like the color
                        tColorB(tPlayerIdx) = "#666666" 'chart.js doesnt like the color
                    Else
                        tColorA(tPlayerIdx) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).PrimeColor))
                        tColorB(tPlayerIdx) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).PrimeColor))
                    End If
                Else
                    tColorA(tPlayerIdx) = ""
                    If PlayerList(tPlayers).TeamID > 0 Then
                        If TeamList(PlayerList(tPlayers).TeamID).PrimeColor = 0 Then
                            tColorB(tPlayerIdx) = "#666666" 'chart.js doesnt like the color
                        Else
                            tColorB(tPlayerIdx) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(PlayerList(tPlayers).TeamID).PrimeColor))
                        End If
                    Else
                        tColorB(tPlayerIdx) = "#333333" 'chart.js doesnt like the color
                    End If
                End If

                'Capture player names
                If PlayerList(tPlayers).TeamID > 0 Then
                    tPlayers1(tMax) = PlayerList(tPlayers).GetFirstName() & " " & PlayerList(tPlayers).GetLastName() & " (" & TeamList(PlayerList(tPlayers).TeamID).GetTeamAbbrev() & ")"
                Else
                    tPlayers1(tMax) = PlayerList(tPlayers).GetFirstName() & " " & PlayerList(tPlayers).GetLastName()
                End If

                'Capture player stats
                With CurrentStatsList(tPlayers)
                    tFGP(tMax) = Format(.FGPct, ".00")
                    ' Points per 40 minutes: 15 PPG in 30 MPG gives 15 / 30 * 40 = 20.0.
                    tPPG40(tMax) = Format((.PPG / .MPG) * 40, "0.0")
                End With
            End If
        Next

        msg.Add("lplayers", tPlayers1)
        msg.Add("xpp40", tPPG40)
        msg.Add("yfgp", tFGP)
        msg.Add("color1", tColorA)
        msg.Add("color2", tColorB)

        Return msg

    End Function

    ''' <summary>
    ''' Returns three point percentage against three point attempts per game for conference players.
    ''' It uses the same count-then-fill sizing, names and coloring as loadFGvsPP40.
    ''' </summary>
    Public Function load3PPvs3PA(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'load 3PP vs 3PA
        Dim i As Integer
        Dim tPlayers, tMax, tConfID As Integer
        Dim t3PA(), t3PP(), tPlayers1(), tColorA(), tColorB() As String

        Dim tFlag As Boolean

        Dim tPlayerIdx As Integer

        Dim msg As New Dictionary(Of String, Object)

        tMax = 0
        tConfID = TeamList(League.TeamLoaded).ConferenceID

        'Compute how many players to include.
        For i = 1 To PlayerList.Count()
            tFlag = True

            If PlayerList(i).TeamID <= 0 Then tFlag = False Else If TeamList(PlayerList(i).TeamID).ConferenceID <> tConfID Then tFlag = False 'Filter for conference

            ' Keeps players with at least one three point attempt and no fewer attempts than
            ' games, an average of at least one per game: 29 attempts in 30 games are dropped, 30
            ' in 30 are kept.
            If CurrentStatsList(i).FG3PA < CurrentStatsList(i).G Or CurrentStatsList(i).FG3PA = 0 Then tFlag = False 'Filter for 3PA
            If tFlag = True Then tMax += 1
        Next i

        ReDim tPlayers1(tMax)
        ReDim t3PA(tMax)
        ReDim t3PP(tMax)

        ReDim tColorA(tMax)
        ReDim tColorB(tMax)

        tMax = -1
        tPlayerIdx = -1

        For i = 1 To PlayerList.Count()
            tFlag = True

            If PlayerList(i).TeamID <= 0 Then tFlag = False Else If TeamList(PlayerList(i).TeamID).ConferenceID <> tConfID Then tFlag = False 'Filter for conference

            If CurrentStatsList(i).FG3PA < CurrentStatsList(i).G Or CurrentStatsList(i).FG3PA = 0 Then tFlag = False 'Filter for 3PA
            If tFlag = True Then
                tMax += 1
                tPlayerIdx += 1

                tPlayers = PlayerList(i).PlayerID

                'get player Team colors
                If PlayerList(tPlayers).TeamID = League.TeamLoaded Then
                    If TeamList(League.TeamLoaded).PrimeColor = 0 Then
                        tColorA(tPlayerIdx) = "#666666" 'chart.js doesnt like the color
                        tColorB(tPlayerIdx) = "#666666" 'chart.js doesnt like the color
                    Else
                        tColorA(tPlayerIdx) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).PrimeColor))
                        tColorB(tPlayerIdx) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).PrimeColor))
                    End If
                Else
                    tColorA(tPlayerIdx) = ""
                    If PlayerList(tPlayers).TeamID > 0 Then
                        If TeamList(PlayerList(tPlayers).TeamID).PrimeColor = 0 Then
                            tColorB(tPlayerIdx) = "#666666" 'chart.js doesnt like the color
                        Else
                            tColorB(tPlayerIdx) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(PlayerList(tPlayers).TeamID).PrimeColor))
                        End If
                    Else
                        tColorB(tPlayerIdx) = "#333333" 'chart.js doesnt like the color
                    End If
                End If

                'Capture player names
                If PlayerList(tPlayers).TeamID > 0 Then
                    tPlayers1(tMax) = PlayerList(tPlayers).GetFirstName() & " " & PlayerList(tPlayers).GetLastName() & " (" & TeamList(PlayerList(tPlayers).TeamID).GetTeamAbbrev() & ")"
                Else
                    tPlayers1(tMax) = PlayerList(tPlayers).GetFirstName() & " " & PlayerList(tPlayers).GetLastName()
                End If

                'Capture player stats
                With CurrentStatsList(tPlayers)
                    t3PP(tMax) = Format(.FG3PPct, ".00")
                    ' Attempts per game: 90 attempts over 30 games show as 3.0.
                    t3PA(tMax) = Format(.FG3PA / .G, "0.0")
                End With
            End If
        Next

        msg.Add("lplayers", tPlayers1)
        msg.Add("x3pa", t3PA)
        msg.Add("y3pp", t3PP)
        msg.Add("color1", tColorA)
        msg.Add("color2", tColorB)

        Return msg

    End Function

    ''' <summary>
    ''' Returns the loaded team's prestige per season from the TeamPrestige table, in season order,
    ''' as parallel season and prestige arrays plus its primary color. The query runs twice, once to
    ''' count rows for sizing and once to fill, so both runs must return the same rows for the
    ''' indexes to line up.
    ''' </summary>
    Public Function loadTeamPrestige(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim i As Integer

        Dim msg As New Dictionary(Of String, Object)
        Dim tArray As New List(Of Dictionary(Of String, Object))
        Dim tYearLabels(), tPrestige() As Integer

        i = 0
        tArray = g_gameDB.loadDataListSQL("SELECT * FROM TeamPrestige WHERE TeamID = " & League.TeamLoaded & " ORDER BY Season")

        For Each detailDic In tArray
            i += 1
        Next

        ' The arrays have count slots. Rows fill 0 to count - 1 in season order.
        ReDim tYearLabels(i - 1)
        ReDim tPrestige(i - 1)

        ' Second, identical query. With no rows, ReDim to -1 leaves both arrays empty and this
        ' loop does nothing.
        i = 0
        tArray = g_gameDB.loadDataListSQL("SELECT * FROM TeamPrestige WHERE TeamID = " & League.TeamLoaded & " ORDER BY Season")

        For Each detailDic In tArray
            ' Each row's Season and Prestige columns are stored as Integer.
            tYearLabels(i) = detailDic("Season")
            tPrestige(i) = detailDic("Prestige")
            i += 1
        Next

        msg.Add("xlabels", tYearLabels)
        msg.Add("xprestige", tPrestige)
        msg.Add("team1color", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(League.TeamLoaded).PrimeColor)))


        Return msg

    End Function

    ''' <summary>
    ''' Turns a rank into text with its English ordinal suffix. Numbers below 20 use the table,
    ''' which covers 11 to 13. Larger numbers take th when their last two digits are 11, 12 or 13;
    ''' otherwise the last digit picks the suffix. Examples: 3 gives 3rd, 21 gives 21st, 102 gives
    ''' 102nd, 112 gives 112th. Negative input returns the word Error, and 0 matches no case and
    ''' comes back without a suffix.
    ''' </summary>
    Private Function addsuffix(ByVal num As Integer) As String

        Dim suffix As String = Nothing

        If num < 0 Then
            Return "Error"
        End If

        If (num < 20) Then
            Select Case num
                Case 1
                    suffix = "st"
                Case 2
                    suffix = "nd"
                Case 3
                    suffix = "rd"
                Case 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19
                    suffix = "th"
            End Select
        ElseIf num Mod 100 >= 11 And num Mod 100 <= 13 Then
            suffix = "th"
        Else
            ' Reads the last character of the decimal string, that is, the last digit.
            Select Case (Convert.ToString(num))(Convert.ToString(num).Length - 1)
                Case "1"c
                    suffix = "st"
                Case "2"c
                    suffix = "nd"
                Case "3"c
                    suffix = "rd"
                Case Else
                    suffix = "th"
            End Select
        End If

        Return Convert.ToString(num) & suffix

    End Function

    ''' <summary>
    ''' Returns scatter data for every team: points scored per game, points allowed per game
    ''' negated, and scoring margin plus 20. Both team colors and whole-number axis bounds come with
    ''' it. The arrays hold NumTeams + 1 slots and team i fills index i - 1.
    ''' </summary>
    Public Function loadEffTeamvsTeam(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim j As Integer
        Dim msg As New Dictionary(Of String, Object)
        Dim tLabels(), tTeamStatsPF(), tTeamStatsPA(), tTeamStatsTD(), tColorA(), tColorB() As String
        Dim tMin1, tMax1, tMin2, tMax2 As Integer

        ReDim tLabels(League.NumTeams)
        ReDim tTeamStatsPF(League.NumTeams)
        ReDim tTeamStatsPA(League.NumTeams)
        ReDim tTeamStatsTD(League.NumTeams)
        ReDim tColorA(League.NumTeams)
        ReDim tColorB(League.NumTeams)

        'Initialize max and mins
        tMax1 = 0
        ' Minimum trackers start at 150 and maximum trackers at 0. If no team has games, the
        ' bounds come out as xmin 149, xmax 0, ymin 0 and ymax -150.
        tMin1 = 150
        tMax2 = 0
        tMin2 = 150

        j = -1

        'team data
        For i As Integer = 1 To League.NumTeams
            j += 1
            tLabels(j) = TeamList(i).GetSchoolName() & " " & TeamList(i).GetMascotName()

            If TeamStatsList(i).TeamG > 0 Then
                tTeamStatsPF(j) = Format(TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG, "0.0")
                ' Points allowed are negated, so a lower allowed average sits higher on its axis.
                tTeamStatsPA(j) = Format(TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG * -1, "0.0")
                ' Margin plus 20: scoring 75.0 and allowing 68.5 per game gives 6.5 + 20 = 26.5; a
                ' team outscored by more than 20 per game gets a negative value.
                tTeamStatsTD(j) = Format((TeamStatsList(i).TeamPoints - TeamStatsList(i).OpponentPoints) / TeamStatsList(i).TeamG + 20, "0.0")

                If TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG > tMax1 Then
                    ' A maximum becomes its floor plus one and a minimum its floor. Averages of
                    ' 65.4 to 82.7 give tMin1 65 and tMax1 83, and xmin is lowered once more to
                    ' 64. Later averages are compared with these rounded trackers, so a later 82.9
                    ' leaves tMax1 at 83.
                    tMax1 = Int(TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG) + 1
                End If
                If TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG < tMin1 Then
                    tMin1 = Int(TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG) - 0
                End If
                If TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG > tMax2 Then
                    tMax2 = Int(TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG) + 1
                End If
                If TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG < tMin2 Then
                    tMin2 = Int(TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG) - 0
                End If
            Else
                ' Teams without games get zeros and leave the bounds untouched, but still receive
                ' labels and colors.
                tTeamStatsPF(j) = 0
                tTeamStatsPA(j) = 0
                tTeamStatsTD(j) = 0
            End If

            ' Colors are converted without the zero-to-gray substitution used by the player
            ' charts.
            tColorA(j) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(i).PrimeColor))
            tColorB(j) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(i).SecondColor))

        Next

        msg.Add("lteams", tLabels)
        msg.Add("xoff", tTeamStatsPF)
        msg.Add("ydef", tTeamStatsPA)
        msg.Add("rnet", tTeamStatsTD)
        msg.Add("colorone", tColorA)
        msg.Add("colortwo", tColorB)
        msg.Add("xmin", tMin1 - 1)
        msg.Add("xmax", tMax1)
        ' The y bounds swap and negate the points-allowed trackers to match the negated values:
        ' allowed averages of 60.2 to 79.8 give ymin -80 and ymax -60.
        msg.Add("ymin", tMax2 * -1)
        msg.Add("ymax", tMin2 * -1)


        Return msg

    End Function


    ''' <summary>
    ''' Produces the same scatter data restricted to teams sharing the loaded team's conference, the
    ''' loaded team included. A first loop counts those teams to size the arrays (count + 1 slots,
    ''' the last unfilled). The second loop fills from index 0 in TeamList order.
    ''' </summary>
    Public Function loadEffTeamvsTeamConf(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim j As Integer

        Dim msg As New Dictionary(Of String, Object)

        Dim tFlag As Boolean

        Dim tLabels(), tTeamStatsPF(), tTeamStatsPA(), tTeamStatsTD(), tColorA(), tColorB() As String
        Dim tMin1, tMax1, tMin2, tMax2, tDim, tConfID As Integer

        tConfID = TeamList(League.TeamLoaded).ConferenceID

        'Initialize max and mins
        tMax1 = 0
        tMin1 = 150
        tMax2 = 0
        tMin2 = 150

        'Compute array dimensions
        tDim = 0
        For i As Integer = 1 To League.NumTeams
            If TeamList(i).ConferenceID = tConfID Then
                tDim += 1
            End If
        Next i

        ReDim tLabels(tDim)
        ReDim tTeamStatsPF(tDim)
        ReDim tTeamStatsPA(tDim)
        ReDim tTeamStatsTD(tDim)
        ReDim tColorA(tDim)
        ReDim tColorB(tDim)

        j = -1

        'team data
        For i As Integer = 1 To League.NumTeams
            tFlag = True
            If TeamList(i).ConferenceID <> tConfID Then 'Ensure team is in same conference
                tFlag = False
            End If

            If tFlag = True Then
                j += 1
                tLabels(j) = TeamList(i).GetSchoolName() & " " & TeamList(i).GetMascotName()

                If TeamStatsList(i).TeamG > 0 Then
                    tTeamStatsPF(j) = Format(TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG, "0.0")
                    tTeamStatsPA(j) = Format(TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG * -1, "0.0")
                    tTeamStatsTD(j) = Format((TeamStatsList(i).TeamPoints - TeamStatsList(i).OpponentPoints) / TeamStatsList(i).TeamG + 20, "0.0")

                    If TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG > tMax1 Then
                        tMax1 = Int(TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG) + 1
                    End If
                    If TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG < tMin1 Then
                        tMin1 = Int(TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG) - 0
                    End If
                    If TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG > tMax2 Then
                        tMax2 = Int(TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG) + 1
                    End If
                    If TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG < tMin2 Then
                        tMin2 = Int(TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG) - 0
                    End If
                Else
                    tTeamStatsPF(j) = 0
                    tTeamStatsPA(j) = 0
                    tTeamStatsTD(j) = 0
                End If

                tColorA(j) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(i).PrimeColor))
                tColorB(j) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(i).SecondColor))

            End If

        Next i

        msg.Add("lteams", tLabels)
        msg.Add("xoff", tTeamStatsPF)
        msg.Add("ydef", tTeamStatsPA)
        msg.Add("rnet", tTeamStatsTD)
        msg.Add("colorone", tColorA)
        msg.Add("colortwo", tColorB)
        msg.Add("xmin", tMin1 - 1)
        msg.Add("xmax", tMax1)
        msg.Add("ymin", tMax2 * -1)
        msg.Add("ymax", tMin2 * -1)


        Return msg

    End Function


    ''' <summary>
    ''' Produces the same scatter data for teams whose Rank is nonzero. The arrays are fixed at 26
    ''' slots, 0 to 25, instead of being counted first, and slots after the last ranked team stay
    ''' unfilled.
    ''' </summary>
    Public Function loadEffTeamvsTeamTop25(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim j As Integer
        Dim msg As New Dictionary(Of String, Object)
        Dim tLabels(25), tTeamStatsPF(25), tTeamStatsPA(25), tTeamStatsTD(25), tColorA(25), tColorB(25) As String
        Dim tMin1, tMax1, tMin2, tMax2 As Integer
        Dim tFlag As Boolean

        'Initialize max and mins
        tMax1 = 0
        tMin1 = 150
        tMax2 = 0
        tMin2 = 150

        j = -1

        'team data
        For i As Integer = 1 To League.NumTeams
            tFlag = True
            ' A Rank of 0 marks an unranked team; any nonzero rank is included.
            If TeamList(i).Rank = 0 Then 'Ensure team is in top 25
                tFlag = False
            End If

            If tFlag = True Then
                j += 1
                tLabels(j) = TeamList(i).GetSchoolName() & " " & TeamList(i).GetMascotName()

                If TeamStatsList(i).TeamG > 0 Then
                    tTeamStatsPF(j) = Format(TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG, "0.0")
                    tTeamStatsPA(j) = Format(TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG * -1, "0.0")
                    tTeamStatsTD(j) = Format((TeamStatsList(i).TeamPoints - TeamStatsList(i).OpponentPoints) / TeamStatsList(i).TeamG + 20, "0.0")

                    If TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG > tMax1 Then
                        tMax1 = Int(TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG) + 1
                    End If
                    If TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG < tMin1 Then
                        tMin1 = Int(TeamStatsList(i).TeamPoints / TeamStatsList(i).TeamG) - 0
                    End If
                    If TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG > tMax2 Then
                        tMax2 = Int(TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG) + 1
                    End If
                    If TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG < tMin2 Then
                        tMin2 = Int(TeamStatsList(i).OpponentPoints / TeamStatsList(i).TeamG) - 0
                    End If
                Else
                    tTeamStatsPF(j) = 0
                    tTeamStatsPA(j) = 0
                    tTeamStatsTD(j) = 0
                End If

                tColorA(j) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(i).PrimeColor))
                tColorB(j) = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(i).SecondColor))

            End If
        Next

        msg.Add("lteams", tLabels)
        msg.Add("xoff", tTeamStatsPF)
        msg.Add("ydef", tTeamStatsPA)
        msg.Add("rnet", tTeamStatsTD)
        msg.Add("colorone", tColorA)
        msg.Add("colortwo", tColorB)
        msg.Add("xmin", tMin1 - 1)
        msg.Add("xmax", tMax1)
        msg.Add("ymin", tMax2 * -1)
        msg.Add("ymax", tMin2 * -1)


        Return msg

    End Function


End Class
