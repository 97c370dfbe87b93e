' Two page-include handlers build HTML fragments from the shared league data and push them into an
' ElectricUI page once it finishes loading. teamtopmenu ranks the loaded team against every other
' team in four per-game stats. It builds a banner with the record, streak, menu links, those ranks
' and the conference details, writes it into #teambanner, and then asks the page's script to
' refresh the top menu. ticker assembles a scrolling list from the previous day's scores, the
' current day's MediaNews rows and the top-25 rankings, writes it into #tickerarea and starts the
' page's ticker at TickerLocation. loadTickerPos is the only shown code that sets TickerLocation,
' so the position it stores is handed back on the next ticker rebuild.
Imports System.Collections.Specialized
Imports ElectricUI

''' <summary>
''' Fills the team banner at the top of team pages; only OnLoadEnd does any work, and the other
''' interface members are left empty.
''' </summary>
Public Class teamtopmenu
    Implements ElectricUI.IPageIncludeHandler

    ''' <summary>
    ''' Required by IPageIncludeHandler; nothing is prepared before the page finishes loading.
    ''' </summary>
    Public Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadStart

    End Sub

    Public Sub JavaScriptContextCreated(ByVal webui As WebUI) Implements ElectricUI.IPageIncludeHandler.JavaScriptContextCreated

    End Sub

    ''' <summary>
    ''' Every value here is read from the global lists at call time, so the banner reflects the
    ''' stats as of this page load. The four ranking passes must run before the HTML is built,
    ''' because MyStats(1) to MyStats(4) are embedded in it.
    ''' </summary>
    Public Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadEnd
        Dim sRecord As String
        Dim sRank As String
        Dim sRPI As String
        Dim sBannerHtml As String
        Dim dPPG As Double
        Dim dOPPG As Double
        Dim dAPG As Double
        Dim dRPG As Double
        Dim sOurStreak As String
        Dim s_Col As String
        Dim MyStats(4) As String
        Dim dValue As Double
        Dim HighRank As Integer
        Dim y As Integer


        'Assume page will load a specific team
        If League.TeamLoaded <= 0 Then
            ' Falls back to team 1 so the TeamStatsList and TeamList lookups below always get an
            ' index of at least 1.
            League.TeamLoaded = 1
        End If

        Dim myStat As clsTeamStat
        Dim myTeam As clsTeam
        Dim LeagueTopStat As Double

        ' myStat is reused for the four ranking passes and then cleared; the display values
        ' further down are read again through TeamList's TeamID.
        myStat = TeamStatsList.Item(League.TeamLoaded)

        ' Guards the division: a team with no games gets 0 rather than a divide-by-zero result.
        If myStat.TeamG > 0 Then
            LeagueTopStat = myStat.TeamPoints / myStat.TeamG
        Else
            LeagueTopStat = 0
        End If

        ' Rank starts at 1 and rises once for each other team with a strictly higher average, so
        ' tied teams share a rank. For example, with averages 80, 75, 75 and 70 and the loaded
        ' team at 75, the result is 2. Teams with no games are skipped, so they never push the
        ' rank down.
        HighRank = 1

        For y = 1 To League.NumTeams
            If y <> League.TeamLoaded Then
                If TeamStatsList.Item(y).TeamG > 0 Then
                    dValue = TeamStatsList.Item(y).TeamPoints / TeamStatsList.Item(y).TeamG

                    ' Strictly greater: equal averages do not count against the loaded team. If
                    ' the loaded team has no games its average is 0, so every other team with
                    ' points outranks it.
                    If dValue > LeagueTopStat Then
                        HighRank = HighRank + 1
                    End If

                End If

            End If
        Next y

        ' MyStats is used from index 1 to 4, and index 0 is left empty; addsuffix turns the
        ' numeric rank into the text shown in the banner.
        MyStats(1) = addsuffix(HighRank)


        ' Points allowed per game, where a lower value is better.
        If myStat.TeamG > 0 Then
            LeagueTopStat = myStat.OpponentPoints / myStat.TeamG
        Else
            LeagueTopStat = 0
        End If

        HighRank = 1

        For y = 1 To League.NumTeams
            If y <> League.TeamLoaded Then
                If TeamStatsList.Item(y).TeamG > 0 Then
                    dValue = TeamStatsList.Item(y).OpponentPoints / TeamStatsList.Item(y).TeamG

                    ' The comparison is reversed here: only teams allowing fewer points push the
                    ' rank down. A loaded team with no games therefore sits at 0 and ranks 1st,
                    ' since no average is below 0.
                    If dValue < LeagueTopStat Then
                        HighRank = HighRank + 1
                    End If

                End If

            End If
        Next y

        MyStats(2) = addsuffix(HighRank)


        ' Assists per game, ranked like points with a higher value being better.
        If myStat.TeamG > 0 Then
            LeagueTopStat = myStat.TeamAssists / myStat.TeamG
        Else
            LeagueTopStat = 0
        End If

        HighRank = 1

        For y = 1 To League.NumTeams
            If y <> League.TeamLoaded Then
                If TeamStatsList.Item(y).TeamG > 0 Then
                    dValue = TeamStatsList.Item(y).TeamAssists / TeamStatsList.Item(y).TeamG

                    If dValue > LeagueTopStat Then
                        HighRank = HighRank + 1
                    End If

                End If

            End If
        Next y

        MyStats(3) = addsuffix(HighRank)

        ' Rebounds per game count offensive plus defensive boards, both here and for every other
        ' team in the loop.
        If myStat.TeamG > 0 Then
            LeagueTopStat = (myStat.TeamDefRebounds + myStat.TeamOffRebounds) / myStat.TeamG
        Else
            LeagueTopStat = 0
        End If

        HighRank = 1

        For y = 1 To League.NumTeams
            If y <> League.TeamLoaded Then
                If TeamStatsList.Item(y).TeamG > 0 Then
                    dValue = (TeamStatsList.Item(y).TeamDefRebounds + TeamStatsList.Item(y).TeamOffRebounds) / TeamStatsList.Item(y).TeamG

                    If dValue > LeagueTopStat Then
                        HighRank = HighRank + 1
                    End If

                End If

            End If
        Next y

        MyStats(4) = addsuffix(HighRank)

        myStat = Nothing
        ' Team details come from TeamList under the same loaded index used for the stats.
        myTeam = TeamList.Item(League.TeamLoaded)

        ' PrimeColor is stored as an OLE color value and converted to an HTML color string for the
        ' gradient background.
        s_Col = (ColorTranslator.ToHtml(ColorTranslator.FromOle(myTeam.PrimeColor)))
        ' Produces "wins-losses (conference wins-conference losses)", for example 20-5 (10-3).
        sRecord = myTeam.Wins & "-" & myTeam.Losses & " (" & myTeam.ConfWins & "-" & myTeam.ConfLosses & ")"
        ' Only a ranked team gets a "#n " prefix before the school name; a rank of 0 or below
        ' leaves the prefix empty.
        If myTeam.Rank > 0 Then
            sRank = "#" & myTeam.Rank & " "
        Else
            sRank = ""
        End If

        ' The ".000" pattern shows three decimals with no digit forced before the point, so an RPI
        ' of 0.6123 is shown as .612 after the RPIRank.
        sRPI = myTeam.RPIRank & " (" & Format(myTeam.RPI, ".000") & ")"

        ' The raw per-game values are computed again for display under the ranks; a team with no
        ' games shows 0.0 in each one, and its streak shows as "-".
        If TeamStatsList.Item(myTeam.TeamID).TeamG > 0 Then
            dPPG = TeamStatsList.Item(myTeam.TeamID).TeamPoints / TeamStatsList.Item(myTeam.TeamID).TeamG
            dOPPG = TeamStatsList.Item(myTeam.TeamID).OpponentPoints / TeamStatsList.Item(myTeam.TeamID).TeamG
            dAPG = TeamStatsList.Item(myTeam.TeamID).TeamAssists / TeamStatsList.Item(myTeam.TeamID).TeamG
            dRPG = (TeamStatsList.Item(myTeam.TeamID).TeamOffRebounds + TeamStatsList.Item(myTeam.TeamID).TeamDefRebounds) / TeamStatsList.Item(myTeam.TeamID).TeamG

            ' GetStreak is called only once at least one game is played; otherwise the "-"
            ' placeholder is used.
            sOurStreak = GetStreak(myTeam.TeamID)
        Else
            dPPG = 0
            dOPPG = 0
            dAPG = 0
            dRPG = 0
            sOurStreak = "-"
        End If

        ' The banner is a fixed-size block whose background fades from the team color to
        ' semi-transparent black, left to right.
        sBannerHtml = "<div class='column' style='height:114px; width:1717px; border-radius: 10px 10px 0 0; background-color:" & s_Col & "; background-image: linear-gradient(to right, " & s_Col & " , rgba(0,0,0,0.5));'>"
        sBannerHtml = sBannerHtml & "<div style='overflow:hidden; position:relative; left:920px; top:-15px; width:600px; height:114px'>"
        ' A large faint copy of the logo is shifted up inside a 114px container with overflow
        ' hidden, so only a slice shows as a watermark.
        sBannerHtml = sBannerHtml & "<img style='position:absolute; opacity:0.1; left:0px; top:-250px; width:600px' src=disk://graphics/logos/" & myTeam.GetLogoPath() & ">"
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "<div class='ui two column grid' style='margin-top:-118px'>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:120px'><img class='ui image' style='margin-top:-13px; margin-left:15px' src='disk://graphics/logos/" & myTeam.GetLogoPath() & "'></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:1595px; margin-top:-22px'>"
        ' The school name is bold and the mascot plain, both upper-cased, with the optional rank
        ' prefix in front.
        sBannerHtml = sBannerHtml & "<font style='color:#ffffff; font-family:Sessions; font-size:80px; letter-spacing: 1px'><b>" & sRank & UCase(myTeam.GetSchoolName()) & "</b> " & UCase(myTeam.GetMascotName()) & "</font>"
        sBannerHtml = sBannerHtml & "<div class='ui divider' style='margin-top:-15px'></div>"
        ' Thirteen columns follow: record, streak, then eleven menu links, each a fixed pixel
        ' width.
        sBannerHtml = sBannerHtml & "<div class='ui thirteen column grid' style='margin-top:-22px'>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:235px'>"
        sBannerHtml = sBannerHtml & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sRecord & "</div><div class='label' style='color:white'>Record</div></div></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:155px'>"
        sBannerHtml = sBannerHtml & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sOurStreak & "</div><div class='label' style='color:white'>Streak</div></div></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:130px'>"
        ' Each menu link carries an mnu id and points to its own page file.
        sBannerHtml = sBannerHtml & "<a class='ui small label' style='background-color:transparent; color:white; margin-left:-15px' href='dashboard.html' id='mnuDashboard'><i class='tachometer alternate icon'></i>DASHBOARD</a></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:90px'>"
        sBannerHtml = sBannerHtml & "<a class='ui small label' style='background-color:transparent; color:white; margin-left:-15px' href='staff.html' id='mnuStaff'><i class='clipboard icon'></i>STAFF</a></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:95px'>"
        sBannerHtml = sBannerHtml & "<a class='ui small label' style='background-color:transparent; color:white; margin-left:-15px' href='teamroster.html' id='mnuRoster'><i class='users icon'></i>ROSTER</a></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:90px'>"
        sBannerHtml = sBannerHtml & "<a class='ui small label' style='background-color:transparent; color:white; margin-left:-15px' href='teamstats.html' id='mnuStats'><i class='chart bar icon'></i>STATS</a></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:110px'>"
        sBannerHtml = sBannerHtml & "<a class='ui small label' style='background-color:transparent; color:white; margin-left:-15px' href='incomingrecruits.html' id ='mnuIncomingRecruits'><i class='user graduate icon'></i>RECRUITS</a></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:90px'>"
        sBannerHtml = sBannerHtml & "<a class='ui small label' style='background-color:transparent; color:white; margin-left:-15px' href='depth.html' id='mnuDepth'><i class='sitemap icon'></i>DEPTH</a></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:115px'>"
        sBannerHtml = sBannerHtml & "<a class='ui small label' style='background-color:transparent; color:white; margin-left:-15px' href='strategy.html' id='mnuStrategy'><i class='chess icon'></i>STRATEGY</a></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:115px'>"
        sBannerHtml = sBannerHtml & "<a class='ui small label' style='background-color:transparent; color:white; margin-left:-15px' href='insights.html' id='mnuInsights'><i class='lightbulb icon'></i>INSIGHTS</a></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:115px'>"
        sBannerHtml = sBannerHtml & "<a class='ui small label' style='background-color:transparent; color:white; margin-left:-15px' href='teamschedule.html' id='mnuTeamSchedule'><i class='calendar icon'></i>SCHEDULE</a></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:130px'>"
        sBannerHtml = sBannerHtml & "<a class='ui small label' style='background-color:transparent; color:white; margin-left:-15px' href='teaminfo.html' id='mnuTeamInfo'><i class='info circle icon'></i>SCHOOL INFO</a></div>"
        sBannerHtml = sBannerHtml & "<div class='column' style='width:120px'>"
        sBannerHtml = sBannerHtml & "<a class='ui small label' style='background-color:transparent; color:white; margin-left:-15px' href='teamhistory.html' id='mnuTeamHistory'><i class='archive icon'></i>HISTORY</a></div>"
        ' Closes the grids and columns opened from the banner's first block onward.
        sBannerHtml = sBannerHtml & "</div></div></div></div></div>"

        ' A separate absolutely positioned grid overlays the four stat blocks at the right side of
        ' the banner.
        sBannerHtml = sBannerHtml & "<div class='ui four column grid' style='position:absolute; left:1000px; top:-12px; width:400px'>"

        sBannerHtml = sBannerHtml & "<div class='ui column'>"
        sBannerHtml = sBannerHtml & "<div class='ui mini statistic'>"
        sBannerHtml = sBannerHtml & "<div class='label' style='color:#F8F8F8; font-size:11px'>"
        sBannerHtml = sBannerHtml & "PPG"
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "<div class='value' style='color:#FFFFFF'>"
        ' The league rank is the large value and the raw per-game number is the small label below
        ' it, formatted to one decimal.
        sBannerHtml = sBannerHtml & MyStats(1)
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "<div class='label' style='color:#F8F8F8; font-size:10px'>"
        sBannerHtml = sBannerHtml & Format(dPPG, "0.0")
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "</div>"

        sBannerHtml = sBannerHtml & "<div class='ui column'>"
        sBannerHtml = sBannerHtml & "<div class='ui mini statistic'>"
        sBannerHtml = sBannerHtml & "<div class='label' style='color:#F8F8F8; font-size:11px'>"
        sBannerHtml = sBannerHtml & "OPPG"
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "<div class='value' style='color:#FFFFFF'>"
        sBannerHtml = sBannerHtml & MyStats(2)
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "<div class='label' style='color:#F8F8F8; font-size:10px'>"
        sBannerHtml = sBannerHtml & Format(dOPPG, "0.0")
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "</div>"

        sBannerHtml = sBannerHtml & "<div class='ui column'>"
        sBannerHtml = sBannerHtml & "<div class='ui mini statistic'>"
        sBannerHtml = sBannerHtml & "<div class='label' style='color:#F8F8F8; font-size:11px'>"
        sBannerHtml = sBannerHtml & "APG"
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "<div class='value' style='color:#FFFFFF'>"
        sBannerHtml = sBannerHtml & MyStats(3)
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "<div class='label' style='color:#F8F8F8; font-size:10px'>"
        sBannerHtml = sBannerHtml & Format(dAPG, "0.0")
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "</div>"

        sBannerHtml = sBannerHtml & "<div class='ui column'>"
        sBannerHtml = sBannerHtml & "<div class='ui mini statistic'>"
        sBannerHtml = sBannerHtml & "<div class='label' style='color:#F8F8F8; font-size:11px'>"
        sBannerHtml = sBannerHtml & "RPG"
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "<div class='value' style='color:#FFFFFF'>"
        sBannerHtml = sBannerHtml & MyStats(4)
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "<div class='label' style='color:#F8F8F8; font-size:10px'>"
        sBannerHtml = sBannerHtml & Format(dRPG, "0.0")
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "</div>"

        sBannerHtml = sBannerHtml & "</div>"


        ' A second overlay shows the conference name, the NET line built from sRPI, and the
        ' conference logo.
        sBannerHtml = sBannerHtml & "<div class='ui two column grid' style='position:absolute; left:1375px; top:-30px; width:350px; height:80px'>"
        sBannerHtml = sBannerHtml & "<div class='ui column' style='width:250px'>"
        sBannerHtml = sBannerHtml & "<div class='label' style='color:#F8F8F8; font-size:9pt'>"
        ' The conference is found through the loaded team's ConferenceID in ConferenceList.
        sBannerHtml = sBannerHtml & ConferenceList.Item(TeamList.Item(League.TeamLoaded).ConferenceID).GetConfName()
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "<div class='label' style='color:#F8F8F8; font-size:12pt'>"
        sBannerHtml = sBannerHtml & "NET Rank : " & sRPI
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "<div class='ui column' style='width:70px'>"
        sBannerHtml = sBannerHtml & "<image style='width:60px; margin-top:-15px' src='disk://graphics/logos/assn/" & ConferenceList.Item(TeamList.Item(League.TeamLoaded).ConferenceID).GetLogoPath() & "'>"
        sBannerHtml = sBannerHtml & "</div>"
        sBannerHtml = sBannerHtml & "</div>"

        ' The whole banner is written in one call into the #teambanner element.
        webui.html("#teambanner", sBannerHtml, False)

        myTeam = Nothing

        'Reset Main Menu for reload of page
        webui.executeJavaScript("_e.include.updateTopMenuStatus('" & sActiveForm & "')")
    End Sub


    Public Sub CloseDown(ByVal webui As WebUI) Implements ElectricUI.IPageIncludeHandler.CloseDown

    End Sub
End Class


''' <summary>
''' Builds the scrolling ticker shown on pages, and remembers the ticker position the page last
''' reported.
''' </summary>
Public Class ticker
    Implements ElectricUI.IPageIncludeHandler

    ''' <summary>
    ''' Required by IPageIncludeHandler; no setup is done before the page finishes loading.
    ''' </summary>
    Public Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadStart

    End Sub

    Public Sub JavaScriptContextCreated(ByVal webui As WebUI) Implements ElectricUI.IPageIncludeHandler.JavaScriptContextCreated

    End Sub


    ''' <summary>
    ''' The webui argument is not passed on; LoadTicker writes through ModGlobals.g_webUI instead.
    ''' </summary>
    Public Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadEnd
        LoadTicker()
    End Sub


    Public Sub CloseDown(ByVal webui As WebUI) Implements ElectricUI.IPageIncludeHandler.CloseDown

    End Sub

    ''' <summary>
    ''' Stores the page's "currentActive" value in TickerLocation, which LoadTicker sends back to
    ''' vbUpdateTicker. It returns Nothing, so the caller receives no value.
    ''' </summary>
    Public Function loadTickerPos(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        TickerLocation = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "currentActive", Nothing)
        Return Nothing
    End Function

    ''' <summary>
    ''' Read ticker data from database
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadTicker()
        ' Items are added in a fixed order: logo, the previous day's scores, today's news, then
        ' the rankings. All of them are concatenated into one HTML string.
        Dim sHtmlOutput As String
        Dim sScoreString As String

        Dim dsNews As New List(Of Dictionary(Of String, Object))
        Dim row As Dictionary(Of String, Object)
        Dim i As Integer
        Dim X As Integer

        Dim boxSel As Boolean

        Dim lastDate As Integer
        Dim bAddItem As Boolean

        Dim iPlayerTeam As Integer
        Dim sPlayerTeamAbbrev As String
        Dim MyGStat As Integer
        Dim NumGStat As Integer
        Dim s_Col As String
        Dim iMTeam As Integer

        Dim myGame As clsSchedule

        Dim VisTeamName As String
        Dim HomeTeamName As String

        Dim sTournament As String
        Dim iFilter As Integer
        Dim iDispStart As Integer
        Dim iDispStep As Integer
        Dim iDispTarget As Integer
        ' Maps rank to team index for ranks 1 to 25; index 0 is not filled by rank.
        Dim iStepCounters(25) As Integer

        ' The first item is the logo, and it is the only one marked active at the start.
        sHtmlOutput = "<a href='#' class='news-single active'>"
        sHtmlOutput = sHtmlOutput & "<img src='exe://wssnlogo_small.png' style='margin-top:-10px'>"
        sHtmlOutput = sHtmlOutput & "</a>"

        ' Scores come from the day before the current game date, since the current day's games are
        ' not in yet.
        lastDate = League.GameDate - 1

        ' Scores appear only when the previous day is 197 or later and the current date is at most
        ' 338. For example, GameDate 197 gives lastDate 196 and no scores, while GameDate 198
        ' gives lastDate 197.
        If lastDate < 197 Or League.GameDate > 338 Then
            bAddItem = False
        Else
            bAddItem = True
        End If

        If bAddItem = True Then

            ' TickerDisplay 1 shows every game. Any other setting filters to the conference of the
            ' user's team, and the filter falls back to 0 (all games) when there is no user or the
            ' coach has no team.
            If League.TickerDisplay = 1 Then
                iFilter = 0
            Else
                If UserLoaded > 0 Then
                    If CoachList.Item(UserLoaded).TeamID > 0 Then
                        iFilter = TeamList.Item(CoachList.Item(UserLoaded).TeamID).ConferenceID
                    Else
                        iFilter = 0
                    End If
                Else
                    iFilter = 0
                End If
            End If

            ' ScheduleList is indexed by day offset lastDate - 196, so day 197 maps to list 1;
            ' NumGStat is that day's game count.
            NumGStat = ScheduleList(lastDate - 196).Count()

            For X = 1 To NumGStat

                myGame = ScheduleList(lastDate - 196).Item(X)
                boxSel = False

                ' With no conference filter every game is selected, whatever the TickerDisplay
                ' value is.
                If iFilter = 0 Then
                    boxSel = True
                Else
                    If TeamList.Item(myGame.Home).ConferenceID = iFilter Or TeamList.Item(myGame.Visitor).ConferenceID = iFilter Then

                        boxSel = True

                    End If

                    ' Under TickerDisplay 2, a game outside the conference is still shown when
                    ' either team is currently ranked.
                    If League.TickerDisplay = 2 Then
                        If TeamList.Item(myGame.Home).Rank > 0 Or TeamList.Item(myGame.Visitor).Rank > 0 Then

                            boxSel = True

                        End If
                    End If
                End If

                If boxSel = True Then
                    ' The game number goes into a boxscoreID attribute, and the boxscore-link
                    ' class marks the item for box-score handling.
                    sHtmlOutput = sHtmlOutput & "<a boxscoreID = " & myGame.GameNo & " class='news-single boxscore-link'>"

                    ' POTG holds a player index, and both the team check and the stat line read
                    ' that player.
                    iPlayerTeam = myGame.POTG
                    sScoreString = ""

                    ' The player line is added only when the player has a team; otherwise
                    ' sScoreString stays empty and only the score is shown.
                    If PlayerList.Item(myGame.POTG).TeamID > 0 Then

                        ' The player's team is taken as the home team when it matches, otherwise
                        ' as the visitor, and its abbreviation and color are used.
                        If PlayerList.Item(myGame.POTG).TeamID = myGame.Home Then
                            sPlayerTeamAbbrev = TeamList.Item(myGame.Home).GetTeamAbbrev()
                            iMTeam = myGame.Home
                        Else
                            sPlayerTeamAbbrev = TeamList.Item(myGame.Visitor).GetTeamAbbrev()
                            iMTeam = myGame.Visitor
                        End If

                        'count past stats with data
                        MyGStat = PlayerList.Item(myGame.POTG).clsGameStatsList.Count()

                        ' The team color is lightened by 0.35 so it stays readable on the ticker
                        ' background.
                        s_Col = (ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iMTeam).PrimeColor)))
                        s_Col = LightenColor(s_Col, 0.35R)

                        ' The stat line uses the last entry in the player's game stats list, found
                        ' as Count. Because + binds tighter than &, DRebs + ORebs is added as a
                        ' number before being joined, so the rebound total is shown rather than
                        ' two digits side by side.
                        sScoreString = "<span style='color:" & s_Col & "'>" & UCase(sPlayerTeamAbbrev) & " >>>&nbsp; </span>" & PlayerList.Item(iPlayerTeam).GetFirstName & " " & PlayerList.Item(iPlayerTeam).GetLastName & " - " & PlayerList.Item(iPlayerTeam).clsGameStatsList.Item(MyGStat).Points & " PTS / " & PlayerList.Item(iPlayerTeam).clsGameStatsList.Item(MyGStat).Assists & " AST / " & PlayerList.Item(iPlayerTeam).clsGameStatsList.Item(MyGStat).DRebs + PlayerList.Item(iPlayerTeam).clsGameStatsList.Item(MyGStat).ORebs & " REB /  " & PlayerList.Item(iPlayerTeam).clsGameStatsList.Item(MyGStat).Blocks & " BLK / " & PlayerList.Item(iPlayerTeam).clsGameStatsList.Item(MyGStat).Steals & " STL"
                    End If

                    'Build Score String

                    If myGame.VisitorRank > 0 Then
                        ' Ranks come from the rank stored on the game (VisitorRank, HomeRank), not
                        ' from the team's current rank.
                        VisTeamName = "#" & myGame.VisitorRank & " " & TeamList.Item(myGame.Visitor).GetSchoolName()
                    Else
                        VisTeamName = TeamList.Item(myGame.Visitor).GetSchoolName()
                    End If
                    If myGame.HomeRank > 0 Then
                        HomeTeamName = "#" & myGame.HomeRank & " " & TeamList.Item(myGame.Home).GetSchoolName()
                    Else
                        HomeTeamName = TeamList.Item(myGame.Home).GetSchoolName()
                    End If

                    If myGame.Tournament = True Then
                        ' Tournament games get the tournament name in brackets after the score.
                        sTournament = "&nbsp;&nbsp;&nbsp;[" & ShowTournamentName(myGame.TournamentNumber) & "]"
                    Else
                        sTournament = ""
                    End If

                    ' The winner's name and score are colored blue. When the scores are equal, the
                    ' else branch colors the visitor.
                    If myGame.HomeScore > myGame.VisitorScore Then
                        sHtmlOutput = sHtmlOutput & VisTeamName & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & myGame.VisitorScore & "&nbsp;&nbsp; | &nbsp;&nbsp;<span style='color:#22a7f0'>" & HomeTeamName & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & myGame.HomeScore & "</span>" & sTournament & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & sScoreString
                    Else
                        sHtmlOutput = sHtmlOutput & "<span style='color:#22a7f0'>" & VisTeamName & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & myGame.VisitorScore & "</span>&nbsp;&nbsp; | &nbsp;&nbsp;" & HomeTeamName & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & myGame.HomeScore & sTournament & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & sScoreString

                    End If

                    ' Each selected game closes its own anchor, so every game is a separate ticker
                    ' item.
                    sHtmlOutput = sHtmlOutput & "</a>"
                End If


                ' Clears the reference before the next game is loaded.
                myGame = Nothing
            Next X
        End If

        'Build News Strings
        dsNews = ModGlobals.g_gameDB.loadDataListSQL("SELECT * FROM MediaNews WHERE Day = " & League.GameDate & " ORDER BY StoryValue DESC")

        ' Rows arrive highest StoryValue first, so the most important stories lead the news
        ' section.
        For Each row In dsNews


            ' Only stories with a StoryValue above 1 are shown.
            If row("StoryValue") > 1 Then

                ' PersonType picks the link attribute and class: P player, R recruit, C coach, T
                ' team. Any other value falls back to a player link with the same RefID.
                If row("PersonType") = "P" Then
                    sHtmlOutput = sHtmlOutput & "<a playerID=" & row("RefID") & " class='player-link news-single'>"
                ElseIf row("PersonType") = "R" Then
                    sHtmlOutput = sHtmlOutput & "<a recruitID=" & row("RefID") & " class='recruit-link news-single'>"
                ElseIf row("PersonType") = "C" Then
                    sHtmlOutput = sHtmlOutput & "<a coachID=" & row("RefID") & " class='coach-link news-single'>"
                ElseIf row("PersonType") = "T" Then
                    sHtmlOutput = sHtmlOutput & "<a teamID=" & row("RefID") & " class='team-link news-single'>"
                Else
                    sHtmlOutput = sHtmlOutput & "<a playerID=" & row("RefID") & " class='player-link news-single'>"
                End If
                ' A story tied to a team is prefixed with that team's upper-case abbreviation in
                ' its lightened color; otherwise only the story text is shown.
                If row("MainTeam") > 0 Then
                    s_Col = (ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(row("MainTeam")).PrimeColor)))
                    s_Col = LightenColor(s_Col, 0.35R)
                    sPlayerTeamAbbrev = TeamList.Item(row("MainTeam")).GetTeamAbbrev()
                    sHtmlOutput = sHtmlOutput & "<span style='color:" & s_Col & "'>" & UCase(sPlayerTeamAbbrev) & " >>>&nbsp; </span>" & row("Story")
                Else

                    sHtmlOutput = sHtmlOutput & row("Story")
                End If

                sHtmlOutput = sHtmlOutput & "</a>"
            End If
        Next

        If League.GameDate >= 197 Then      'Only display if Ranks have been released

            ' Each ranked team's index is written at its rank's slot. When two teams hold the same
            ' rank, the later team in TeamList is the one stored.
            For i = 1 To TeamList.Count()
                If TeamList.Item(i).Rank > 0 Then
                    iStepCounters(TeamList.Item(i).Rank) = i
                End If
            Next i

            'Build Rankings String
            For i = 1 To 5

                ' Rankings are shown as five items of five teams each: ranks 1 to 5, 6 to 10, and
                ' so on up to 25.
                sHtmlOutput = sHtmlOutput & "<a href='#' class='news-single'>"

                For iDispStart = 1 To 5
                    ' Maps the item and its position to a rank. For example, i = 3 and iDispStart
                    ' = 2 give ((3-1)*5)+2 = 12.
                    iDispTarget = ((i - 1) * 5) + iDispStart

                    ' The team is looked up through the rank map built above; each entry shows
                    ' rank, school, mascot and record in the lightened team color.
                    With TeamList.Item(iStepCounters(iDispTarget))
                        s_Col = (ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor)))
                        s_Col = LightenColor(s_Col, 0.35R)

                        sHtmlOutput = sHtmlOutput & "#" & iDispTarget & " - <span style='color:" & s_Col & "'>" & .GetSchoolName() & " " & .GetMascotName() & " (" & .Wins & "-" & .Losses & ")</span>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                    End With
                Next iDispStart

                sHtmlOutput = sHtmlOutput & "</a>"

            Next i
        End If

        'update ticker for display
        ModGlobals.g_webUI.html("#tickerarea", sHtmlOutput, False)
        ' Hands the page the position stored by loadTickerPos, so the ticker is positioned there
        ' after its content is replaced.
        ModGlobals.g_webUI.executeJavaScript("vbUpdateTicker(" & TickerLocation & ")")
    End Sub

End Class
