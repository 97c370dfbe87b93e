' Runs the scheduling page that comes before recruiting, where the loaded team can view its season
' and trade opponents in unlocked games. OnLoadEnd fills the header and banners. The other public
' functions take the webui and a data object from the page and return flags, HTML table markup, or
' nothing after writing into page elements. All game data lives in the shared ScheduleList,
' indexed by day and then by game, and team data lives in TeamList. loadChangeGame writes its swap
' straight into ScheduleList, so later calls to loadShowSchedule and loadShowOpponents see the
' change.
Imports System.Text
Imports ElectricUI
Imports System.Drawing

Public Class setupschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Team the page is shown for. OnLoadEnd and returnItems both choose it by the same rule. It is
    ''' 0 when no coach is loaded, and the league-wide view is then used.
    ''' </summary>
    Private iTeam As Integer

    ''' <summary>
    ''' The form being left is copied into sLastForm before this one becomes active, so the order of
    ''' these two assignments matters.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "SetupSchedule"
        UseCardOrder = True
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub

    ''' <summary>
    ''' Chooses the team first, then fills the centre title, the right-hand date and the banner.
    ''' With no team, the league logo and league banner take the place of the team ones.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim szColorString As String
        Dim szTeamName As String
        Dim iTodayDate As String

        'figure out which team set this stuff up... 
        '  note there is a small chance the "coach active" team may not be the team you are currently viewing...likely only for debuggin/testing
        If UserLoaded = 0 Then
            iTeam = 0
        ElseIf CoachList.Item(UserLoaded).TeamID > 0 Then
            iTeam = CoachList.Item(UserLoaded).TeamID
        Else
            iTeam = League.TeamLoaded
        End If

        'update the top nav bar
        If iTeam > 0 Then
            ' PrimeColor is stored as an OLE colour integer, so it goes through FromOle before
            ' ToHtml produces the CSS colour used for the label background.
            szColorString = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iTeam).PrimeColor))
            szTeamName = "<div class='ui huge label' style='background-color:" & szColorString & "; color:white;margin-top:3px'>" & UCase(TeamList.Item(iTeam).GetSchoolName()) & " " & UCase(TeamList.Item(iTeam).GetMascotName()) & "</div>"

            'set the center window region
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & TeamList.Item(iTeam).GetLogoPath() & "> Finalize Scheduling")
        Else
            ' With no team, the league logo from the assn folder is shown and the title drops
            ' "Finalize".
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> Scheduling")
        End If

        'add today, we just made a move soo
        iTodayDate = GetToday()
        webui.setRightWindowRegion(iTodayDate)

        'sidenav has been cleared, show the macro banner
        If iTeam = 0 Then
            ShowLeagueBanner(1000, "Scheduling")
        Else
            ShowTeamBanner(iTeam, "Scheduling")
        End If
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/" & getBackgroundAssetOverride("bg.png")
    End Function

    ''' <summary>
    ''' Returns three Y/N flags: active when a team was found, isMP for a multiplayer league, and
    ''' advance. In a non-MP league advance is always Y. In an MP league it is Y only when
    ''' UserLoaded is 0. It also resets iTeam using the same rule as OnLoadEnd.
    ''' </summary>
    Public Function returnItems(webui As WebUI, jsonObj As Object) As Object
        Dim objvalues As New Dictionary(Of String, Object)

        'figure out which team set this stuff up... 
        If UserLoaded = 0 Then
            iTeam = 0
        ElseIf CoachList.Item(UserLoaded).TeamID > 0 Then
            iTeam = CoachList.Item(UserLoaded).TeamID
        Else
            iTeam = League.TeamLoaded
        End If

        'send back teamloaded, or 0 if not
        If iTeam > 0 Then
            objvalues.Add("active", "Y")
        Else
            objvalues.Add("active", "N")
        End If

        'send back league type
        If League.IsMPLeague Then
            objvalues.Add("isMP", "Y")
            'if zero (no coaches using the game currently, then show the advance link, otherwise show backout link
            If UserLoaded = 0 Then
                objvalues.Add("advance", "Y")
            Else
                objvalues.Add("advance", "N")
            End If
        Else
            objvalues.Add("isMP", "N")
            objvalues.Add("advance", "Y")
        End If

        Return objvalues
    End Function

    ''' <summary>
    ''' Builds the table HTML for every game the loaded team plays, scanning days 1 through 142 in
    ''' order so the rows come out by day. The last four columns hold raw values (game number, day,
    ''' opponent ID, locked flag) rather than display text.
    ''' </summary>
    Public Function loadShowSchedule(webui As WebUI, jsonObj As Object) As Object
        Dim a As Integer
        Dim b As Integer
        Dim szOpp As String
        Dim iOpp As Integer
        Dim sb As New StringBuilder

        sb.Append("<thead><tr><th>Date</th><th>Opponent</th><th>gameid</th><th>gameday</th><th>oppid</th><th>locked</th></tr></thead>")
        sb.Append("<tbody>")
        For a = 1 To 142
            For b = 1 To ScheduleList(a).Count
                ' Matches on League.TeamLoaded rather than iTeam. The opposing slot must also be
                ' above 0, so a game with an empty side is skipped.
                If ((ScheduleList(a).Item(b).Home = League.TeamLoaded And ScheduleList(a).Item(b).Visitor > 0) _
                    Or (ScheduleList(a).Item(b).Visitor = League.TeamLoaded And ScheduleList(a).Item(b).Home > 0)) Then
                    'we have a schedule entry, format it
                    If ScheduleList(a).Item(b).HomeScore > 0 Then
                        If ScheduleList(a).Item(b).Home = League.TeamLoaded Then
                            If ScheduleList(a).Item(b).VisitorRank > 0 Then
                                szOpp = "#" & ScheduleList(a).Item(b).VisitorRank & " " & UCase(TeamList.Item(ScheduleList(a).Item(b).Visitor).GetSchoolName() & " " & TeamList.Item(ScheduleList(a).Item(b).Visitor).GetMascotName())
                            Else
                                szOpp = UCase(TeamList.Item(ScheduleList(a).Item(b).Visitor).GetSchoolName() & " " & TeamList.Item(ScheduleList(a).Item(b).Visitor).GetMascotName())
                            End If
                            iOpp = ScheduleList(a).Item(b).Visitor
                        Else
                            If ScheduleList(a).Item(b).HomeRank > 0 Then
                                szOpp = "@ #" & ScheduleList(a).Item(b).HomeRank & " " & TeamList.Item(ScheduleList(a).Item(b).Home).GetSchoolName() & " " & TeamList.Item(ScheduleList(a).Item(b).Home).GetMascotName()
                            Else
                                szOpp = "@ " & TeamList.Item(ScheduleList(a).Item(b).Home).GetSchoolName() & " " & TeamList.Item(ScheduleList(a).Item(b).Home).GetMascotName()
                            End If
                            iOpp = ScheduleList(a).Item(b).Home
                        End If
                    Else
                        If ScheduleList(a).Item(b).Home = League.TeamLoaded Then
                            If TeamList.Item(ScheduleList(a).Item(b).Visitor).Rank > 0 Then
                                szOpp = "#" & TeamList.Item(ScheduleList(a).Item(b).Visitor).Rank & " " & UCase(TeamList.Item(ScheduleList(a).Item(b).Visitor).GetSchoolName() & " " & TeamList.Item(ScheduleList(a).Item(b).Visitor).GetMascotName())
                            Else
                                szOpp = UCase(TeamList.Item(ScheduleList(a).Item(b).Visitor).GetSchoolName() & " " & TeamList.Item(ScheduleList(a).Item(b).Visitor).GetMascotName())
                            End If
                            iOpp = ScheduleList(a).Item(b).Visitor
                        Else
                            If TeamList.Item(ScheduleList(a).Item(b).Home).Rank > 0 Then
                                szOpp = "@ #" & TeamList.Item(ScheduleList(a).Item(b).Home).Rank & " " & TeamList.Item(ScheduleList(a).Item(b).Home).GetSchoolName() & " " & TeamList.Item(ScheduleList(a).Item(b).Home).GetMascotName()
                            Else
                                szOpp = "@ " & TeamList.Item(ScheduleList(a).Item(b).Home).GetSchoolName() & " " & TeamList.Item(ScheduleList(a).Item(b).Home).GetMascotName()
                            End If
                            iOpp = ScheduleList(a).Item(b).Home
                        End If
                    End If

                    ' For tournament games the whole label is replaced by the tournament name and
                    ' the opponent's abbreviation, as "Name (vs. ABC)", and no conference star is
                    ' added. Other games get "*" when the opponent shares the loaded team's
                    ' ConferenceID.
                    If ScheduleList(a).Item(b).Tournament = True Then
                        If ScheduleList(a).Item(b).Home = League.TeamLoaded Then
                            szOpp = ShowTournamentName(ScheduleList(a).Item(b).TournamentNumber) & " (vs. " & TeamList.Item(ScheduleList(a).Item(b).Visitor).GetTeamAbbrev & ")"
                        Else
                            szOpp = ShowTournamentName(ScheduleList(a).Item(b).TournamentNumber) & " (vs. " & TeamList.Item(ScheduleList(a).Item(b).Home).GetTeamAbbrev & ")"
                        End If
                    Else
                        If TeamList.Item(League.TeamLoaded).ConferenceID = TeamList.Item(iOpp).ConferenceID Then
                            szOpp = szOpp & "*"
                        End If
                    End If

                    ' Locked and unlocked rows differ only in the grey of the date and opponent
                    ' cells: #666666 when locked, #CCCCCC otherwise. The shown date adds 196 to
                    ' GameDate before ConvertFullDate, while the gameday column keeps the raw
                    ' GameDate.
                    If ScheduleList(a).Item(b).Locked Then
                        sb.Append("<tr><td><font color=#666666>" & ConvertFullDate(ScheduleList(a).Item(b).GameDate + 196, False) & "</font></td><td><font color=#666666>" & szOpp & "</font></td><td>" & ScheduleList(a).Item(b).GameNo & "</td><td>" & ScheduleList(a).Item(b).GameDate & "</td><td>" & iOpp & "</td><td>" & ScheduleList(a).Item(b).Locked & "</td></tr>")
                    Else
                        sb.Append("<tr><td><font color=#CCCCCC>" & ConvertFullDate(ScheduleList(a).Item(b).GameDate + 196, False) & "</font></td><td><font color=#CCCCCC>" & szOpp & "</font></td><td>" & ScheduleList(a).Item(b).GameNo & "</td><td>" & ScheduleList(a).Item(b).GameDate & "</td><td>" & iOpp & "</td><td>" & ScheduleList(a).Item(b).Locked & "</td></tr>")
                    End If
                End If
            Next b
        Next a

        sb.Append("</tbody>")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Returns the table of teams that could replace the loaded team's opponent on day iDayPicked,
    ''' and also fills the opponent panel for iOrigOpp. The list is built only when isLocked is
    ''' false and sActive is "Y". In any other case the table body is empty, but the panel is still
    ''' filled.
    ''' </summary>
    Public Function loadShowOpponents(webui As WebUI, jsonObj As Object) As Object
        Dim sb As New StringBuilder
        Dim iGameDate As Integer
        Dim iPrestigeTot As Integer
        Dim bIsHome As Boolean
        Dim x As Integer
        Dim iOldPrestigeTot As Integer
        Dim szOpp As String
        Dim szRatingCode As String
        Dim szOppColor As String
        Dim szOppColor2 As String

        iGameDate = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iDayPicked", Nothing))
        Dim szLock As Boolean = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "isLocked", Nothing))
        Dim szActive As String = CStr(HelperLib.getValueFromJSDataObject(jsonObj, "sActive", Nothing)) 'game locked?
        Dim iGameNum As Integer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iGameNum", Nothing))
        Dim iOrigOpp As Integer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iOrigOpp", Nothing))

        sb.Append("<thead><tr><th>Opponent</th><th>Prestige</th><th>gameid</th><th>gameday</th><th>oppid</th><th>teamid</th><th>locate</th></tr></thead>")
        sb.Append("<tbody>")
        If Not szLock And szActive = "Y" Then
            'List Possible Opponents
            iPrestigeTot = TeamList.Item(League.TeamLoaded).CurrentPrestige + TeamList.Item(League.TeamLoaded).HistoricalPrestige
            ' bIsHome becomes True if the loaded team is the home side in any game that day, not
            ' only in game iGameNum. It decides which side of the other games is offered.
            bIsHome = False
            For x = 1 To ScheduleList(iGameDate).Count
                If ScheduleList(iGameDate).Item(x).Home = League.TeamLoaded Then bIsHome = True
            Next x
            For x = 1 To ScheduleList(iGameDate).Count
                ' Candidates come from every other game that day that is neither a tournament game
                ' nor locked.
                If ScheduleList(iGameDate).Item(x).GameNo <> iGameNum And Not ScheduleList(iGameDate).Item(x).Tournament And Not ScheduleList(iGameDate).Item(x).Locked Then
                    ' When the loaded team is away, each candidate is that game's home team. It is
                    ' dropped when its total is more than 60 above or below the loaded team's, or
                    ' when it is in the same conference. For example, with a loaded total of 100,
                    ' a candidate at 160 passes (difference 60) but one at 161 is dropped. These
                    ' rows get locate 1, with the game's visitor in oppid and the home team in
                    ' teamid.
                    If Not bIsHome Then
                        iOldPrestigeTot = TeamList.Item(ScheduleList(iGameDate).Item(x).Home).CurrentPrestige + TeamList.Item(ScheduleList(iGameDate).Item(x).Home).HistoricalPrestige
                        If Not (iOldPrestigeTot - iPrestigeTot > 60 Or TeamList.Item(ScheduleList(iGameDate).Item(x).Home).CurrentPrestige + TeamList.Item(ScheduleList(iGameDate).Item(x).Home).HistoricalPrestige - iPrestigeTot < -60 Or TeamList.Item(ScheduleList(iGameDate).Item(x).Home).ConferenceID = TeamList.Item(League.TeamLoaded).ConferenceID) Then
                            If TeamList.Item(ScheduleList(iGameDate).Item(x).Home).Rank > 0 Then
                                szOpp = "#" & TeamList.Item(ScheduleList(iGameDate).Item(x).Home).Rank & " " & TeamList.Item(ScheduleList(iGameDate).Item(x).Home).GetSchoolName() & " " & TeamList.Item(ScheduleList(iGameDate).Item(x).Home).GetMascotName()
                            Else
                                szOpp = TeamList.Item(ScheduleList(iGameDate).Item(x).Home).GetSchoolName() & " " & TeamList.Item(ScheduleList(iGameDate).Item(x).Home).GetMascotName()
                            End If
                            szRatingCode = GetPrestigeSmallStarCode(iOldPrestigeTot)
                            ' The prestige cell shows the star code but sorts by the numeric total
                            ' through data-sort.
                            sb.Append("<tr><td>" & szOpp & "</td><td data-sort=" & CStr(iOldPrestigeTot) & ">" & szRatingCode & "</td><td>" & ScheduleList(iGameDate).Item(x).GameNo & "</td><td>" & ScheduleList(iGameDate).Item(x).GameDate & "</td><td>" & ScheduleList(iGameDate).Item(x).Visitor & "</td><td>" & ScheduleList(iGameDate).Item(x).Home & "</td><td>1</td></tr>")
                        End If
                    Else
                        ' When the loaded team is home, each candidate is that game's visitor, and
                        ' the upper bound is tighter. A candidate more than 20 above is dropped;
                        ' more than 60 below or in the same conference is still dropped. For
                        ' example, with a loaded total of 100, a visitor at 125 is dropped here,
                        ' although it would pass as a home team. These rows get locate 2, with the
                        ' game's home team in oppid and the visitor in teamid.
                        iOldPrestigeTot = TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).CurrentPrestige + TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).HistoricalPrestige
                        If Not (iOldPrestigeTot - iPrestigeTot > 20 Or TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).CurrentPrestige + TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).HistoricalPrestige - iPrestigeTot < -60 Or TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).ConferenceID = TeamList.Item(League.TeamLoaded).ConferenceID) Then
                            If TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).Rank > 0 Then
                                szOpp = "#" & TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).Rank & " " & TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).GetSchoolName() & " " & TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).GetMascotName()
                            Else
                                szOpp = TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).GetSchoolName() & " " & TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).GetMascotName()
                            End If
                            szRatingCode = GetPrestigeSmallStarCode(TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).CurrentPrestige + TeamList.Item(ScheduleList(iGameDate).Item(x).Visitor).HistoricalPrestige)
                            sb.Append("<tr><td>" & szOpp & "</td><td data-sort=" & CStr(iOldPrestigeTot) & ">" & szRatingCode & "</td><td>" & ScheduleList(iGameDate).Item(x).GameNo & "</td><td>" & ScheduleList(iGameDate).Item(x).GameDate & "</td><td>" & ScheduleList(iGameDate).Item(x).Home & "</td><td>" & ScheduleList(iGameDate).Item(x).Visitor & "</td><td>2</td></tr>")
                        End If
                    End If
                End If  'not this game
            Next  'x
        End If


        sb.Append("</tbody>")

        'show their current opp (cheap way to do this....)
        With TeamList.Item(iOrigOpp)
            szOppColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
            szOppColor2 = ColorTranslator.ToHtml(ColorTranslator.FromOle(.SecondColor))

            webui.html("#opp_logo", "<img src=disk://graphics/logos/" & .GetLogoPath() & ">", False)
            webui.html("#opp_name", "<div class='ui huge fluid label' style='background-color:" & szOppColor & "; color:" & szOppColor2 & "'>" & .GetSchoolName() & " " & .GetMascotName() & "</div>", False)
            webui.html("#opp_prestige", "Prestige : &nbsp; &nbsp;" & GetPrestigeStarCode(.CurrentPrestige + .HistoricalPrestige), False)
            webui.html("#opp_location", "<i class='compass icon' style='color:#F5F5F5'></i><div class='content'>" & .GetCityName() & ", " & .GetState() & "</div>", False)
            webui.html("#opp_conf", "<i class='atom icon' style='color:#F5F5F5'></i><div class='content'>" & ConferenceList.Item(.ConferenceID).GetConfName() & "</div>", False)
            ' The "0,000" format groups thousands, so a Capacity of 12500 shows as "12,500".
            webui.html("#opp_arena", "<i class='school icon' style='color:#F5F5F5'></i><div class='content'>" & .GetArena() & " (" & Format(.Capacity, "0,000") & ")</div>", False)
        End With

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Refills the opponent panel for team iNewOpp with the same markup loadShowOpponents uses for
    ''' the original opponent. There is no Return, so the caller gets Nothing.
    ''' </summary>
    Public Function loadUpdateNext(webui As WebUI, jsonObj As Object) As Object
        Dim iCurrOpp As Integer
        Dim szOppColor As String
        Dim szOppColor2 As String

        iCurrOpp = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iNewOpp", Nothing))

        'update opp-specific items when they call for it
        With TeamList.Item(iCurrOpp)
            szOppColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
            szOppColor2 = ColorTranslator.ToHtml(ColorTranslator.FromOle(.SecondColor))

            webui.html("#opp_logo", "<img src=disk://graphics/logos/" & .GetLogoPath() & ">", False)
            webui.html("#opp_name", "<div class='ui huge fluid label' style='background-color:" & szOppColor & "; color:" & szOppColor2 & "'>" & .GetSchoolName() & " " & .GetMascotName() & "</div>", False)
            webui.html("#opp_prestige", "Prestige : &nbsp; &nbsp;" & GetPrestigeStarCode(.CurrentPrestige + .HistoricalPrestige), False)
            webui.html("#opp_location", "<i class='compass icon' style='color:#F5F5F5'></i><div class='content'>" & .GetCityName() & ", " & .GetState() & "</div>", False)
            webui.html("#opp_conf", "<i class='atom icon' style='color:#F5F5F5'></i><div class='content'>" & ConferenceList.Item(.ConferenceID).GetConfName() & "</div>", False)
            webui.html("#opp_arena", "<i class='school icon' style='color:#F5F5F5'></i><div class='content'>" & .GetArena() & " (" & Format(.Capacity, "0,000") & ")</div>", False)
        End With

    End Function

    ''' <summary>
    ''' Rewrites two games on day iDayPicked. Game iGameNum becomes the loaded team against iNewOpp,
    ''' and game iOtherGameNum becomes iOldOpp against iNewPossSwap. iLocation 1 keeps the loaded
    ''' team as visitor and 2 keeps it as home, the same 1/2 codes loadShowOpponents puts in each
    ''' row's locate column.
    ''' </summary>
    Public Function loadChangeGame(webui As WebUI, jsonObj As Object) As Object
        Dim iGameDate As Integer
        Dim iOldOpp As Integer
        Dim iNewOpp As Integer
        Dim iNewPossSwap As Integer
        Dim iLoc As Integer
        Dim x As Integer
        ' The arrays are sized 0 to 2, and only slots 1 and 2 are used, one for each game being
        ' rewritten.
        Dim iHomeTeam(2) As Integer
        Dim iVisitorTeam(2) As Integer
        Dim iGameNo(2) As Integer

        iGameDate = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iDayPicked", Nothing))
        iOldOpp = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iOrigOpp", Nothing))
        iNewOpp = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iNewOpp", Nothing))
        iNewPossSwap = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iNewPossSwap", Nothing))
        iLoc = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iLocation", Nothing))
        iGameNo(1) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iGameNum", Nothing))
        iGameNo(2) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iOtherGameNum", Nothing))

        ' Example with iLoc 1: loaded team L was away at O, and the other game has H hosting V,
        ' with iNewOpp H and iNewPossSwap V. Game 1 becomes H hosting L and game 2 becomes O
        ' hosting V, so L and V trade places. iLoc 2 mirrors this with L at home.
        If iLoc = 1 Then
            iHomeTeam(1) = iNewOpp
            iVisitorTeam(1) = League.TeamLoaded
        ElseIf iLoc = 2 Then
            iHomeTeam(1) = League.TeamLoaded
            iVisitorTeam(1) = iNewOpp
        End If

        If iLoc = 1 Then
            iVisitorTeam(2) = iNewPossSwap
            iHomeTeam(2) = iOldOpp
        ElseIf iLoc = 2 Then
            iVisitorTeam(2) = iOldOpp
            iHomeTeam(2) = iNewPossSwap
        End If

        ' Both game numbers are tested on every entry without leaving the loop, so one pass
        ' rewrites both games. If a game number is not found that day, that game is left
        ' untouched.
        For x = 1 To ScheduleList(iGameDate).Count 'find the two games to swap
            If ScheduleList(iGameDate).Item(x).GameNo = iGameNo(1) Then
                ScheduleList(iGameDate).Item(x).Home = iHomeTeam(1)
                ScheduleList(iGameDate).Item(x).Visitor = iVisitorTeam(1)
            End If
            If ScheduleList(iGameDate).Item(x).GameNo = iGameNo(2) Then
                ScheduleList(iGameDate).Item(x).Home = iHomeTeam(2)
                ScheduleList(iGameDate).Item(x).Visitor = iVisitorTeam(2)
            End If
        Next x
        Return Nothing
    End Function

    ''' <summary>
    ''' Leaves scheduling and starts recruiting. EmptyBackStack is set first. sActiveForm is set to
    ''' "NO" before sLastForm copies it, so both end up as "NO". InitializeRecruiting then runs on a
    ''' new CRecruiting.
    ''' </summary>
    Public Function loadAdvance(webui As WebUI, jsonObj As Object) As Object 'advance to recruiting
        Dim newRecruit As New CRecruiting

        EmptyBackStack = True
        sActiveForm = "NO"
        sLastForm = sActiveForm

        newRecruit.InitializeRecruiting(True)

        Return Nothing
    End Function

End Class
