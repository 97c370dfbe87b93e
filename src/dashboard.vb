' Builds the dashboard page for the loaded team (League.TeamLoaded). OnLoadStart and OnLoadEnd set
' the active form and the window header. returnDashboard fills every panel by writing HTML
' fragments into page elements through g_webUI.html, and it also returns a dictionary of chart
' values keyed by name. Along the way it calls UpdatePIE and GetLeaders to fill the class-level
' leader arrays before copying them out, GetWinChance for the next-game split, SetupConfStandings
' (which orders the shared standings arrays with OrderTeams), and finally ShowNews and
' ShowRosterCards. sColor and iOpponentID are shared state: returnDashboard stores the next
' opponent that loadOppDashboard later switches to. loadShowRoster returns a roster table, and
' loadSortPosition and loadSortName save the card sort choice in the settings database and reload
' the page.
Imports ElectricUI
Imports System.Data.SQLite
Imports System.Globalization
Imports System.Text
Imports System.Text.Encoding
Public Class dashboard
  Inherits BasePageHandler
  Implements ICustomPageBackground
  ''' <summary>
  ''' Class-level result arrays read from index 1; index 0 is never used. UpdatePIE fills sPIEPlayer
  ''' and dPIEPct (name and percent share) for depth-chart slots 1–7. GetLeaders fills sPts/dPts and
  ''' sAst/dAst with the top four last names and per-game values. Because these are fields, a slot
  ''' that a later call does not write keeps the value from an earlier call.
  ''' </summary>
  Dim sPIEPlayer(7) As String, dPIEPct(7) As Double, sPts(4) As String, dPts(4) As Double, sAst(4) As String, dAst(4) As Double
  ''' <summary>
  ''' Rebound, block and steal leaders use the same layout: slots 1–4 hold a last name and its
  ''' per-game value, as written by GetLeaders.
  ''' </summary>
  Dim sReb(4) As String, dReb(4) As Double, sBlk(4) As String, dBlk(4) As Double, sStl(4) As String, dStl(4) As Double
  ''' <summary>
  ''' sColor caches the loaded team's primary color as an HTML color string. returnDashboard fills
  ''' it only when it is blank, and ShowNews and ShowRosterCards reassign it from the team's color.
  ''' iOpponentID is the next opponent found by returnDashboard. It is reset to 0 before each search
  ''' on a nonzero game date, and loadOppDashboard reads it.
  ''' </summary>
  Dim sColor As String, iOpponentID As Integer
  ''' <summary>
  ''' Parallel standings arrays indexed by display position. SetupConfStandings fills team ID, wins,
  ''' losses and integer win percent from index 1, and OrderTeams adds varGB and iTiePoints and
  ''' reorders all of them together. Index 50 of each array is OrderTeams' swap slot, so a group
  ''' being ordered must fit in indexes 1–49.
  ''' </summary>
  Dim intTeamID(50) As Integer, intWins(50) As Integer, intLosses(50) As Integer, intWinPct(50) As Integer, varGB(50) As Double, iTiePoints(50) As Integer

  ''' <summary>
  ''' Stores the previous form in sLastForm before marking this page active, so these two
  ''' assignments must stay in this order. It also sets UseCardOrder, which pairs with the CardOrder
  ''' array that ShowRosterCards and loadShowRoster fill.
  ''' </summary>
  Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
    sLastForm = sActiveForm
    sActiveForm = "Dashboard"
    UseCardOrder = True
  End Sub
  Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    Exit Sub
  End Sub
  ''' <summary>
  ''' After the page loads, this optionally clears navigation history. It then puts the league name,
  ''' with its logo when the logo file exists, in the center title region and the GetToday text in
  ''' the right region.
  ''' </summary>
  Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
    Dim sTeamName As String, sTeamLogo As String, sToday As String

    ' EmptyBackStack acts once per request: history is cleared, sLastForm becomes "NO", and the
    ' flag is reset so later loads keep their history.
    If EmptyBackStack = True Then
      sLastForm = "NO"
      webui.clearHistory()
      EmptyBackStack = False
    End If

    sTeamName = League.GetLeagueName()
    ' The logo file is checked on disk first. When it is missing, the title is the league name
    ' alone rather than an img pointing at a missing file.
    If fileExists(League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath()) Then
      sTeamLogo = "<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> " & sTeamName
    Else
      sTeamLogo = sTeamName
    End If

    webui.setCenterWindowRegion(sTeamLogo)

    sToday = GetToday()

    webui.setRightWindowRegion(sToday)

  End Sub
  Public Overrides Sub CloseDown(webui As WebUI)
    Exit Sub
  End Sub
  Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    Exit Sub
  End Sub
  Public Overrides Function GetBackgroundURL() As String
    Return "app://backgrounds/bg.png"
  End Function

  ''' <summary>
  ''' Rebuilds every dashboard panel for League.TeamLoaded and returns chart data. Panels are pushed
  ''' straight into page elements (#dashstandings, #dashleaders, #dashattitude, #dashinjuries and
  ''' others). The returned dictionary carries the values for the PIE chart, the five leader charts
  ''' and the next-game comparison. For the PIE and leader data, both branches add the same keys,
  ''' with empty names and zeros when there are no stats. The game keys are added only on a nonzero
  ''' game date, and team2colorprime only when an opponent is found.
  ''' </summary>
  Public Function returnDashboard(webui As WebUI, jsonObj As Object) As Object
    'Returns values for the Dashboard Screen based on changes after every game
    Dim dictReturn As New Dictionary(Of String, Object), bHome As Boolean, sTodayDate As String, sDashBox As String
    Dim dGameDay As Double
    Dim iMyself As Integer
    Dim sOppColor As String

    ' Current is the en-US decimal separator, a period. Format follows the running culture, so the
    ' values below have both "." and "," replaced with it. Under a comma-decimal culture "12,5"
    ' therefore reaches the page as "12.5". The "0.00" and "0.0" formats produce no group
    ' separators, so only the decimal mark is affected.
    Dim Current As String = CultureInfo.GetCultureInfo("en-US").NumberFormat.NumberDecimalSeparator
    Dim tempString As String

    ' sColor is computed only when it is empty, a single space or Nothing (VB compares Nothing as
    ' equal to an empty string). With no team loaded it falls back to black.
    If sColor = "" Or sColor = " " Or sColor = Nothing Then
      If League.TeamLoaded > 0 Then
        sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
      Else
        sColor = "#000000"
      End If
    End If

    'Current Standings
    Dim A As Integer, tempTeam As clsTeam, iPos As Integer, dWinPct(25) As Double, dMyPct As Double, iInConf As Integer, iInState As Integer
    ' First pass over the conference: each team's conference win fraction is stored by its
    ' position in the conference list. A team with no conference games gets 0. Example: 6 wins and
    ' 2 losses gives 0.75. dMyPct keeps the loaded team's own fraction, and dWinPct has room for
    ' index 25.
    For A = 1 To ConferenceList.Item(TeamList.Item(League.TeamLoaded).ConferenceID).NumTeams
      tempTeam = TeamList.Item(ConferenceList.Item(TeamList.Item(League.TeamLoaded).ConferenceID).GetTeams(A))
      If (tempTeam.ConfWins + tempTeam.ConfLosses) > 0 Then
        dWinPct(A) = (tempTeam.ConfWins / (tempTeam.ConfWins + tempTeam.ConfLosses))
      Else
        dWinPct(A) = 0
      End If
      If tempTeam.TeamID = League.TeamLoaded Then dMyPct = dWinPct(A)
      tempTeam = Nothing
    Next A
    ' The conference place is 1 plus the number of other teams with a strictly higher fraction, so
    ' tied teams share a place. Example: other teams at 0.80, 0.75 and 0.50 with the loaded team
    ' at 0.75 gives a place of 2.
    iInConf = 1
    For A = 1 To ConferenceList.Item(TeamList.Item(League.TeamLoaded).ConferenceID).NumTeams
      If TeamList.Item(ConferenceList.Item(TeamList.Item(League.TeamLoaded).ConferenceID).GetTeams(A)).TeamID <> League.TeamLoaded Then
        If dWinPct(A) > dMyPct Then iInConf += 1
      End If
    Next A
    ' The standings box is tinted with the team color passed through LightenColor with 0.15. It
    ' shows conference place, NET rank taken from RPIRank, and poll rank, linking to
    ' standings.html and leaguemedia_daily.html.
    sDashBox = "<div class='ui column' style='width:350px; height:250px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sColor, 0.15) & "'>"
    sDashBox = sDashBox & "<div class='ui one column grid'>"
    sDashBox = sDashBox & "<div class='ui column'>"
    sDashBox = sDashBox & "<h5 class='ui header' style='color:#F2F2F4; margin-top:-5px; margin-left:10px'>"
    sDashBox = sDashBox & "<i class='signal icon'></i>"
    sDashBox = sDashBox & "<div class='content'>"
    sDashBox = sDashBox & "STANDINGS"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "</h5>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<div class='ui column'>"
    sDashBox = sDashBox & "<div class='ui horizontal large statistics' style='margin-left:40px; margin-top:-30px'>"

    ' A conference whose abbreviation is "Ind" shows N/A in place of the computed conference
    ' place.
    If ConferenceList.Item(TeamList.Item(League.TeamLoaded).ConferenceID).GetConfAbbrev = "Ind" Then
      sDashBox = sDashBox & "<div class='statistic' style='cursor: pointer'><div class='value' style='color:white'><a href='standings.html'>N/A</div><div class='label' style='color:white'>In Conference</div></a></div>"
    Else
      sDashBox = sDashBox & "<div class='statistic' style='cursor: pointer'><div class='value' style='color:white'><a href='standings.html'>" & addsuffix(iInConf) & "</div><div class='label' style='color:white'>In Conference</div></a></div>"
    End If
    ' addsuffix turns the number into its ordinal label; the same helper formats the conference
    ' place and poll rank.
    sDashBox = sDashBox & "<div class='statistic' style='margin-top:-9px'><div class='value' style='color:white'>" & addsuffix(TeamList.Item(League.TeamLoaded).RPIRank) & "</div><div class='label' style='color:white'>NET Rank</div></div>"
    ' A Rank of 0 or below is shown as NR.
    If TeamList.Item(League.TeamLoaded).Rank > 0 Then
      sDashBox = sDashBox & "<div class='statistic' style='margin-top:-9px; cursor: pointer'><div class='value' style='color:white'><a href='leaguemedia_daily.html'>" & addsuffix(TeamList.Item(League.TeamLoaded).Rank) & "</div><div class='label' style='color:white'>Top 25 Rank</div></a></div>"
    Else
      sDashBox = sDashBox & "<div class='statistic' style='margin-top:-9px; cursor: pointer'><div class='value' style='color:white'><a href='leaguemedia_daily.html'>NR</div><div class='label' style='color:white'>Top 25 Rank</div></a></div>"
    End If
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<button class='ui right labeled right floated icon inverted mini button' style='margin-top:-25px; margin-right:5px' id='btnshowconfstandings'><i class='arrow alternate circle up icon'></i>Conf. Standings</button>" & vbCrLf
    sDashBox = sDashBox & "</div>"
    ' The summary box is written before SetupConfStandings. That routine fills the separate
    ' #dashstandingsheader and #confstandingsarea elements, not this box.
    g_webUI.html("#dashstandings", sDashBox, False)
    SetupConfStandings()

    'Player Stats (Leaders)
    sDashBox = "<div class='column' >"
    ' Five leader panels, each with one canvas (ptschart, astchart, rebchart, blkchart, stlchart).
    ' Only the points panel starts visible; the other four have display:none. The five buttons
    ' below carry ids for switching between panels. The chart data itself travels in the returned
    ' dictionary, not in this HTML.
    sDashBox = sDashBox & "<h5 class='ui header' style='color:#F2F2F4' id='pointsbox'>"
    sDashBox = sDashBox & "<img class='ui image' style='width:30px; height:30px' src='disk://graphics/logos/" & TeamList.Item(League.TeamLoaded).GetLogoPath() & "'>"
    sDashBox = sDashBox & "<div class='content'>"
    sDashBox = sDashBox & "TEAM LEADERS - POINTS PER GAME"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<canvas id='ptschart'></canvas>"
    sDashBox = sDashBox & "</h5>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<div class='column' style='height:256px; display:none' id='assistbox'>"
    sDashBox = sDashBox & "<h5 class='ui header' style='color:#F2F2F4'>"
    sDashBox = sDashBox & "<img class='ui image' style='width:30px; height:30px' src='disk://graphics/logos/" & TeamList.Item(League.TeamLoaded).GetLogoPath() & "'>"
    sDashBox = sDashBox & "<div class='content'>"
    sDashBox = sDashBox & "TEAM LEADERS - ASSISTS PER GAME"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<canvas id='astchart'></canvas>"
    sDashBox = sDashBox & "</h5>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<div class='column' style='height:256px; display:none' id='reboundbox'>"
    sDashBox = sDashBox & "<h5 class='ui header' style='color:#F2F2F4'>"
    sDashBox = sDashBox & "<img class='ui image' style='width:30px; height:30px' src='disk://graphics/logos/" & TeamList.Item(League.TeamLoaded).GetLogoPath() & "'>"
    sDashBox = sDashBox & "<div class='content'>"
    sDashBox = sDashBox & "TEAM LEADERS - REBOUNDS PER GAME"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<canvas id='rebchart'></canvas>"
    sDashBox = sDashBox & "</h5>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<div class='column' style='height:256px; display:none' id='blocksbox'>"
    sDashBox = sDashBox & "<h5 class='ui header' style='color:#F2F2F4'>"
    sDashBox = sDashBox & "<img class='ui image' style='width:30px; height:30px' src='disk://graphics/logos/" & TeamList.Item(League.TeamLoaded).GetLogoPath() & "'>"
    sDashBox = sDashBox & "<div class='content'>"
    sDashBox = sDashBox & "TEAM LEADERS - BLOCKS PER GAME"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<canvas id='blkchart'></canvas>"
    sDashBox = sDashBox & "</h5>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<div class='column' style='height:256px; display:none' id='stealsbox'>"
    sDashBox = sDashBox & "<h5 class='ui header' style='color:#F2F2F4'>"
    sDashBox = sDashBox & "<img class='ui image' style='width:30px; height:30px' src='disk://graphics/logos/" & TeamList.Item(League.TeamLoaded).GetLogoPath() & "'>"
    sDashBox = sDashBox & "<div class='content'>"
    sDashBox = sDashBox & "TEAM LEADERS - STEALS PER GAME"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<canvas id='stlchart'></canvas>"
    sDashBox = sDashBox & "</h5>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<br />"
    sDashBox = sDashBox & "<div class='ui mini buttons' style='position:absolute; top:250px; left:2px'>"
    sDashBox = sDashBox & "<button class='ui inverted button' id='showpoints'>Points</button>"
    sDashBox = sDashBox & "<button class='ui inverted button' id='showassists'>Assists</button>"
    sDashBox = sDashBox & "<button class='ui inverted button' id='showrebounds'>Rebounds</button>"
    sDashBox = sDashBox & "<button class='ui inverted button' id='showblocks'>Blocks</button>"
    sDashBox = sDashBox & "<button class='ui inverted button' id='showsteals'>Steals</button>"
    sDashBox = sDashBox & "</div>"
    g_webUI.html("#dashleaders", sDashBox, False)

    'Player Attitudes and Injuries
    Dim iInjuries As Integer, iBadMoral As Integer, iOKMoral As Integer, tempPlayer As clsPlayer
    ' Counts morale concerns and injuries across the current roster. A player with Experience 1
    ' counts only from game date 246 on, using thresholds 10 and 40. A player with Experience
    ' above 1 uses 50 and 80. Either attitude at or below the low threshold counts as bad;
    ' otherwise either attitude below the high threshold counts as OK. First-year players before
    ' 246 and players with Experience 0 or less add nothing.
    For A = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
      tempPlayer = PlayerList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(A))
      If tempPlayer.Experience = 1 And League.GameDate >= 246 Then
        If tempPlayer.AttitudeC <= 10 Or tempPlayer.AttitudeT <= 10 Then
          iBadMoral = iBadMoral + 1
        ElseIf tempPlayer.AttitudeC < 40 Or tempPlayer.AttitudeT < 40 Then
          iOKMoral = iOKMoral + 1
        End If
      ElseIf tempPlayer.Experience > 1 Then
        If tempPlayer.AttitudeC <= 50 Or tempPlayer.AttitudeT <= 50 Then
          iBadMoral = iBadMoral + 1
        ElseIf tempPlayer.AttitudeC < 80 Or tempPlayer.AttitudeT < 80 Then
          iOKMoral = iOKMoral + 1
        End If
      End If
      ' Injuries are counted for every player, apart from the morale rules above.
      If tempPlayer.InjuryID > 0 Then iInjuries = iInjuries + 1
      tempPlayer = Nothing
    Next A
    ' Red when there are two or more bad, five or more OK, or one bad with three or more OK.
    ' Yellow when bad plus OK reaches three. Green otherwise. Example: 1 bad and 2 OK totals 3, so
    ' yellow; 1 bad and 3 OK is red. The heading below repeats the same test, so both conditions
    ' must change together.
    If iBadMoral >= 2 Or iOKMoral >= 5 Or (iBadMoral = 1 And iOKMoral >= 3) Then 'Attitude is stressed or problematic (Orange, Red)
      sDashBox = "<div class='ui column' style='width:188px; height:200px; border-radius: 10px; margin:-14px; background-color: " & LightenColor("#CC0000", 0.15) & "'>"
    ElseIf (iBadMoral + iOKMoral) >= 3 Then 'Some team attitude concerns exit (Yellow)
      sDashBox = "<div class='ui column' style='width:188px; height:200px; border-radius: 10px; margin:-14px; background-color: " & LightenColor("#FAC937", 0.15) & "'>"
    Else 'Team attitudes are good (Green)
      sDashBox = "<div class='ui column' style='width:188px; height:200px; border-radius: 10px; margin:-14px; background-color: " & LightenColor("#00CC00", 0.15) & "'>"
    End If
    sDashBox = sDashBox & "<div class='ui one column grid'>"
    sDashBox = sDashBox & "<div class='ui column' style='margin-top:30px'>"
    If iBadMoral >= 2 Or iOKMoral >= 5 Or (iBadMoral = 1 And iOKMoral >= 3) Then
      sDashBox = sDashBox & "<h2 class='ui center aligned icon header' style='color:white'><i class='angry icon'></i>Morale : Low</h2>"
    ElseIf (iBadMoral + iOKMoral) >= 3 Then
      sDashBox = sDashBox & "<h2 class='ui center aligned icon header' style='color:white'><i class='meh icon'></i>Morale : OK</h2>"
    Else
      sDashBox = sDashBox & "<h2 class='ui center aligned icon header' style='color:white'><i class='smile icon'></i>Morale : Good</h2>"
    End If
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "</div>"
    g_webUI.html("#dashattitude", sDashBox, False)

    ' With no injuries the panel gets only a disabled-style heading and no colored wrapper.
    ' Otherwise it gets a red box with "1 Injury" or "n Injuries".
    If iInjuries = 0 Then
      sDashBox = "<div class='ui one column grid'>"
      sDashBox = sDashBox & "<div class='ui column' style='margin-top:30px'>"
      sDashBox = sDashBox & "<h2 class='ui center aligned icon disabled header' style='color:white'><i class='user injured icon'></i>No Injuries</h2>"
      sDashBox = sDashBox & "</div>"
      sDashBox = sDashBox & "</div>"
      g_webUI.html("#dashinjuries", sDashBox, False)
    Else
      sDashBox = "<div class='ui column' style='width:188px; height:200px; border-radius: 10px; margin:-14px; background-color: " & LightenColor("#CC0000", 0.15) & "'>"
      sDashBox = sDashBox & "<div class='ui one column grid'>"
      sDashBox = sDashBox & "<div class='ui column' style='margin-top:30px'>"
      If iInjuries = 1 Then
        sDashBox = sDashBox & "<h2 class='ui center aligned icon header' style='color:white'><i class='user injured icon'></i>1 Injury</h2>"
      Else
        sDashBox = sDashBox & "<h2 class='ui center aligned icon header' style='color:white'><i class='user injured icon'></i>" & iInjuries & " Injuries</h2>"
      End If
      sDashBox = sDashBox & "</div>"
      sDashBox = sDashBox & "</div>"
      sDashBox = sDashBox & "</div>"
      g_webUI.html("#dashinjuries", sDashBox, False)
    End If

    'Roster Spots
    sDashBox = "<div class='ui column' style='width:188px; height:200px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sColor, 0.15) & "'>"
    sDashBox = sDashBox & "<div class='ui one column grid'>"
    sDashBox = sDashBox & "<div class='ui column' style='margin-top:0px'>"
    sDashBox = sDashBox & "<img class='ui image' style='width:100px; height:100px; margin-left:44px; margin-top:-5px' src='disk://graphics/logos/" & TeamList.Item(League.TeamLoaded).GetLogoPath() & "'>"
    ' Roster size is shown against a fixed 15, the same count that ShowRosterCards and
    ' loadShowRoster pad their arrays to.
    sDashBox = sDashBox & "<center><div class='ui large label' style='color:white; background-color:transparent'>" & TeamList.Item(League.TeamLoaded).NumPlayers & " / 15 PLAYERS</div></center>"
    sDashBox = sDashBox & "<center style='margin-top:-15px'><div class='ui large label' style='color:white; background-color:transparent'>" & TeamList.Item(League.TeamLoaded).NumRedshirt & " REDSHIRTED PLAYERS</div></center>"
    sDashBox = sDashBox & "<button class='ui right labeled right floated icon inverted mini button' style='margin-top:10px; margin-right:5px' id='btnshowcards'><i class='arrow alternate circle up icon'></i>View Team</button>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "</div>"
    g_webUI.html("#dashrosterspot", sDashBox, False)

    'Quad Records
    Dim iQuadWins(4) As Integer, iQuadLosses(4) As Integer, x As Integer, iNextGame As Integer, strTeamType As String, strResult As String
    Dim iQuad As Integer, iGames As Integer, tempSchedule As clsSchedule
    ' Quad records use indexes 1–4 for Quads 1–4; index 0 is not used.
    For A = 1 To 4
      iQuadWins(A) = 0
      iQuadLosses(A) = 0
    Next A
    ' Scans schedule days 1 to 120. A game counts only when the loaded team is in it against a
    ' real opponent (the other side's ID is above 0). It must also have a HomeScore above 0, which
    ' is taken to mean the game was played.
    For A = 1 To 120
      iGames = ScheduleList(A).Count
      For x = 1 To iGames
        tempSchedule = ScheduleList(A).Item(x)
        If (tempSchedule.Home = League.TeamLoaded And tempSchedule.Visitor > 0) Or (tempSchedule.Visitor = League.TeamLoaded And tempSchedule.Home > 0) Then 'We are participating in the game
          If tempSchedule.HomeScore > 0 Then
            ' Tournament games are treated as neutral site. The side the loaded team is listed on
            ' decides only which score is its own. A score that does not beat the opponent's,
            ' including a tie, is recorded as a loss.
            If tempSchedule.Tournament = True Then
              If tempSchedule.Home = League.TeamLoaded Then
                strTeamType = "N_H"
                If tempSchedule.HomeScore > tempSchedule.VisitorScore Then
                  strResult = "W"
                Else
                  strResult = "L"
                End If
              Else
                strTeamType = "N_A"
                If tempSchedule.VisitorScore > tempSchedule.HomeScore Then
                  strResult = "W"
                Else
                  strResult = "L"
                End If
              End If
            Else
              If tempSchedule.Home = League.TeamLoaded Then
                strTeamType = "H"
                If tempSchedule.HomeScore > tempSchedule.VisitorScore Then
                  strResult = "W"
                Else
                  strResult = "L"
                End If
              Else
                strTeamType = "A"
                If tempSchedule.VisitorScore > tempSchedule.HomeScore Then
                  strResult = "W"
                Else
                  strResult = "L"
                End If
              End If
            End If
            ' The quadrant comes from the opponent's RPIRank, with cutoffs that widen from home to
            ' neutral to away: home 30/75/160, neutral 50/100/200, away 75/135/240. Example: an
            ' opponent ranked 100 is Quad 3 at home and Quad 2 on a neutral court or away. Ranked
            ' 60, it is Quad 2 at home or neutral and Quad 1 away.
            iQuad = 0
            If strTeamType = "H" Then
              If TeamList.Item(tempSchedule.Visitor).RPIRank <= 30 Then
                iQuad = 1
              ElseIf TeamList.Item(tempSchedule.Visitor).RPIRank <= 75 Then
                iQuad = 2
              ElseIf TeamList.Item(tempSchedule.Visitor).RPIRank <= 160 Then
                iQuad = 3
              Else
                iQuad = 4
              End If
            ElseIf strTeamType = "A" Then
              ' In road and neutral-away games the loaded team is the visitor, so the opponent's
              ' rank is read from the Home team.
              If TeamList.Item(tempSchedule.Home).RPIRank <= 75 Then
                iQuad = 1
              ElseIf TeamList.Item(tempSchedule.Home).RPIRank <= 135 Then
                iQuad = 2
              ElseIf TeamList.Item(tempSchedule.Home).RPIRank <= 240 Then
                iQuad = 3
              Else
                iQuad = 4
              End If
            ElseIf strTeamType = "N_H" Then
              If TeamList.Item(tempSchedule.Visitor).RPIRank <= 50 Then
                iQuad = 1
              ElseIf TeamList.Item(tempSchedule.Visitor).RPIRank <= 100 Then
                iQuad = 2
              ElseIf TeamList.Item(tempSchedule.Visitor).RPIRank <= 200 Then
                iQuad = 3
              Else
                iQuad = 4
              End If
            ElseIf strTeamType = "N_A" Then
              If TeamList.Item(tempSchedule.Home).RPIRank <= 50 Then
                iQuad = 1
              ElseIf TeamList.Item(tempSchedule.Home).RPIRank <= 100 Then
                iQuad = 2
              ElseIf TeamList.Item(tempSchedule.Home).RPIRank <= 200 Then
                iQuad = 3
              Else
                iQuad = 4
              End If
            End If
            ' strTeamType is always one of the four types set above, so iQuad is 1–4 here and
            ' index 0 is never incremented.
            If strResult = "W" Then
              iQuadWins(iQuad) = iQuadWins(iQuad) + 1
            ElseIf strResult = "L" Then
              iQuadLosses(iQuad) = iQuadLosses(iQuad) + 1
            End If
          End If
        End If
        tempSchedule = Nothing
      Next x
    Next A
    ' The whole quad panel is a link to quads.html. Each record prints as wins-losses, for example
    ' "3-2".
    sDashBox = "<a href='quads.html'><div class='ui one column grid'>"
    sDashBox = sDashBox & "<div class='ui column'>"
    sDashBox = sDashBox & "<h5 class='ui header' style='color:#F2F2F4; margin-top:-5px; margin-left:0px'>"
    sDashBox = sDashBox & "<i class='table icon'></i>"
    sDashBox = sDashBox & "<div class='content'>"
    sDashBox = sDashBox & "QUAD RECORDS"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "</h5>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "<div class='ui column' style='margin-top:-15px'>"
    sDashBox = sDashBox & "<center><div class='ui tiny horizontal statistics'>"
    sDashBox = sDashBox & "<div class='ui tiny statistic'><div class='value' style='color:white'>" & iQuadWins(1) & "-" & iQuadLosses(1) & "</div><div class='label' style='color:white'>Quad 1</div></div>"
    sDashBox = sDashBox & "<div class='ui tiny statistic' style='margin-top:-15px'><div class='value' style='color:white'>" & iQuadWins(2) & "-" & iQuadLosses(2) & "</div><div class='label' style='color:white'>Quad 2</div></div>"
    sDashBox = sDashBox & "<div class='ui tiny statistic' style='margin-top:-15px'><div class='value' style='color:white'>" & iQuadWins(3) & "-" & iQuadLosses(3) & "</div><div class='label' style='color:white'>Quad 3</div></div>"
    sDashBox = sDashBox & "<div class='ui mini statistic' style='margin-top:-15px'><div class='value' style='color:white'>" & iQuadWins(4) & "-" & iQuadLosses(4) & "</div><div class='label' style='color:white'>Quad 4</div></div>"
    sDashBox = sDashBox & "</div></center>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "</div></a>"
    g_webUI.html("#dashquads", sDashBox, False)

    'Recruiting
    Dim tempRecruit As clsRecruit, iRecruitRank As Integer, iTeamRank As Integer
    ' Recruiting ranks are recomputed only when RRLastDate differs from the current game date, so
    ' repeat loads on one day reuse them. RRTeam maps a class rank to a team ID, so the loop index
    ' where the loaded team is found is its rank. If the team is not found, #dashrec1 keeps its
    ' previous content.
    If RRLastDate <> League.GameDate Then GetRecruitingRanks()
    For iTeamRank = 1 To TeamList.Count
      If RRTeam(iTeamRank) = League.TeamLoaded Then
        sDashBox = "<a href='recruitrankings.html'><div class='ui one column grid'>"
        sDashBox = sDashBox & "<div class='ui column' style='margin-top:-15px'>"
        sDashBox = sDashBox & "<br><center><div class='ui big statistic'><div class='value' style='color:white'>" & iTeamRank & "</div><div class='label' style='color:white; margin-top:10px'>Recruiting<br>Class Rank</div></div></center><br>"
        sDashBox = sDashBox & "</div>"
        sDashBox = sDashBox & "</div></a>"
        sDashBox = sDashBox & "<button class='ui right labeled right floated icon inverted mini button' style='margin-top:0px; margin-right:-10px' id='btnshowrecruits'><i class='arrow alternate circle up icon'></i>View Recruits</button>"
        g_webUI.html("#dashrec1", sDashBox, False)
      End If
    Next iTeamRank
    sDashBox = "<div style='margin-top:5px'>"
    ' Every recruit whose CommittedTeam is the loaded team is listed as a recruit-link carrying
    ' its RecruitID.
    For iRecruitRank = 1 To RecruitList.Count
      If RecruitList.Item(iRecruitRank).CommittedTeam = League.TeamLoaded Then
        sDashBox = sDashBox & "<div class='ui label' style='background-color:transparent; color:white'><a recruitID=" & RecruitList.Item(iRecruitRank).RecruitID & " class='recruit-link'>" & RecruitList.Item(iRecruitRank).GetFirstName & " " & RecruitList.Item(iRecruitRank).GetLastName & "</a></div>"
      End If
    Next iRecruitRank
    sDashBox = sDashBox & "</div>"
    g_webUI.html("#recruitarea", sDashBox, False)

    sDashBox = "<div class='ui one column grid'>"
    sDashBox = sDashBox & "<div class='ui column' style='margin-top:5px'>"
    sDashBox = sDashBox & "<br><center><div class='ui big statistic'><div class='value' style='color:white'>" & TeamList.Item(League.TeamLoaded).ScholarshipsAvail & "</div><div class='label' style='color:white; margin-top:10px'>Available Scholarships</div></div></center><br>"
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "</div>"
    g_webUI.html("#dashrec2", sDashBox, False)

    sDashBox = "<div class='ui one column grid'>"
    sDashBox = sDashBox & "<div class='ui column' style='margin-top:20px'>"
    ' One million or more shows millions to one decimal (1,240,000 becomes $1.2m). A thousand or
    ' more shows whole thousands cut down by Int (45,800 becomes $45k). Any other positive amount
    ' shows as is. Zero or a negative budget shows $0 in red.
    If TeamList.Item(League.TeamLoaded).CurrentBudget >= 1000000 Then
      sDashBox = sDashBox & "<br><center><div class='ui small statistic'><div class='value' style='color:white'>$" & Format(TeamList.Item(League.TeamLoaded).CurrentBudget / 1000000, "0.0") & "m</div><div class='label' style='color:white; margin-top:10px'>Recruiting<br>Budget Left</div></div></center><br>"
    ElseIf TeamList.Item(League.TeamLoaded).CurrentBudget >= 1000 Then
      sDashBox = sDashBox & "<br><center><div class='ui small statistic'><div class='value' style='color:white'>$" & Int(TeamList.Item(League.TeamLoaded).CurrentBudget / 1000) & "k</div><div class='label' style='color:white; margin-top:10px'>Recruiting<br>Budget Left</div></div></center><br>"
    ElseIf TeamList.Item(League.TeamLoaded).CurrentBudget > 0 Then
      sDashBox = sDashBox & "<br><center><div class='ui small statistic'><div class='value' style='color:white'>$" & TeamList.Item(League.TeamLoaded).CurrentBudget & "</div><div class='label' style='color:white; margin-top:10px'>Recruiting<br>Budget Left</div></div></center><br>"
    Else
      sDashBox = sDashBox & "<br><center><div class='ui small statistic'><div class='value' style='color:red'>$0</div><div class='label' style='color:white; margin-top:10px'>Recruiting<br>Budget Left</div></div></center><br>"
    End If
    sDashBox = sDashBox & "</div>"
    sDashBox = sDashBox & "</div>"
    g_webUI.html("#dashrec3", sDashBox, False)

    'Game Assignments
    If UpdatePIE() = True Then
      ' UpdatePIE returns True only from game date 197 on and when the team has games; its arrays
      ' are read right after it returns. The eighth slice is the remainder, 100 minus the seven
      ' shares. Shares summing to 82.5 give "17.50".
      dictReturn.Add("player1", sPIEPlayer(1))
      dictReturn.Add("player2", sPIEPlayer(2))
      dictReturn.Add("player3", sPIEPlayer(3))
      dictReturn.Add("player4", sPIEPlayer(4))
      dictReturn.Add("player5", sPIEPlayer(5))
      dictReturn.Add("player6", sPIEPlayer(6))
      dictReturn.Add("player7", sPIEPlayer(7))
      dictReturn.Add("player8", "Rest of Team")
      tempString = Format(dPIEPct(1), "0.00").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pie1", tempString)
      tempString = Format(dPIEPct(2), "0.00").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pie2", tempString)
      tempString = Format(dPIEPct(3), "0.00").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pie3", tempString)
      tempString = Format(dPIEPct(4), "0.00").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pie4", tempString)
      tempString = Format(dPIEPct(5), "0.00").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pie5", tempString)
      tempString = Format(dPIEPct(6), "0.00").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pie6", tempString)
      tempString = Format(dPIEPct(7), "0.00").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pie7", tempString)
      tempString = Format(100 - dPIEPct(1) - dPIEPct(2) - dPIEPct(3) - dPIEPct(4) - dPIEPct(5) - dPIEPct(6) - dPIEPct(7), "0.00").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pie8", tempString)
      dictReturn.Add("showpie", "Y")
      ' GetLeaders runs only in this branch, so the leader arrays refresh only once the team has
      ' played. It must run before the sPts through dStl values are copied into the dictionary.
      GetLeaders()
      dictReturn.Add("ptsplayer1", sPts(1))
      dictReturn.Add("ptsplayer2", sPts(2))
      dictReturn.Add("ptsplayer3", sPts(3))
      dictReturn.Add("ptsplayer4", sPts(4))
      tempString = Format(dPts(1), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pts1", tempString)
      tempString = Format(dPts(2), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pts2", tempString)
      tempString = Format(dPts(3), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pts3", tempString)
      tempString = Format(dPts(4), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("pts4", tempString)
      dictReturn.Add("astplayer1", sAst(1))
      dictReturn.Add("astplayer2", sAst(2))
      dictReturn.Add("astplayer3", sAst(3))
      dictReturn.Add("astplayer4", sAst(4))
      tempString = Format(dAst(1), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("ast1", tempString)
      tempString = Format(dAst(2), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("ast2", tempString)
      tempString = Format(dAst(3), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("ast3", tempString)
      tempString = Format(dAst(4), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("ast4", tempString)
      dictReturn.Add("rebplayer1", sReb(1))
      dictReturn.Add("rebplayer2", sReb(2))
      dictReturn.Add("rebplayer3", sReb(3))
      dictReturn.Add("rebplayer4", sReb(4))
      tempString = Format(dReb(1), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("reb1", tempString)
      tempString = Format(dReb(2), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("reb2", tempString)
      tempString = Format(dReb(3), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("reb3", tempString)
      tempString = Format(dReb(4), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("reb4", tempString)
      dictReturn.Add("blkplayer1", sBlk(1))
      dictReturn.Add("blkplayer2", sBlk(2))
      dictReturn.Add("blkplayer3", sBlk(3))
      dictReturn.Add("blkplayer4", sBlk(4))
      tempString = Format(dBlk(1), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("blk1", tempString)
      tempString = Format(dBlk(2), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("blk2", tempString)
      tempString = Format(dBlk(3), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("blk3", tempString)
      tempString = Format(dBlk(4), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("blk4", tempString)
      dictReturn.Add("stlplayer1", sStl(1))
      dictReturn.Add("stlplayer2", sStl(2))
      dictReturn.Add("stlplayer3", sStl(3))
      dictReturn.Add("stlplayer4", sStl(4))
      tempString = Format(dStl(1), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("stl1", tempString)
      tempString = Format(dStl(2), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("stl2", tempString)
      tempString = Format(dStl(3), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("stl3", tempString)
      tempString = Format(dStl(4), "0.0").Replace(".", Current).Replace(",", Current)
      dictReturn.Add("stl4", tempString)
    Else
      ' No stats yet: the same keys are sent with empty names and numeric zeros, and showpie is N.
      dictReturn.Add("player1", "")
      dictReturn.Add("player2", "")
      dictReturn.Add("player3", "")
      dictReturn.Add("player4", "")
      dictReturn.Add("player5", "")
      dictReturn.Add("player6", "")
      dictReturn.Add("player7", "")
      dictReturn.Add("player8", "")
      dictReturn.Add("pie1", 0)
      dictReturn.Add("pie2", 0)
      dictReturn.Add("pie3", 0)
      dictReturn.Add("pie4", 0)
      dictReturn.Add("pie5", 0)
      dictReturn.Add("pie6", 0)
      dictReturn.Add("pie7", 0)
      dictReturn.Add("pie8", 0)
      dictReturn.Add("showpie", "N")
      dictReturn.Add("ptsplayer1", "")
      dictReturn.Add("ptsplayer2", "")
      dictReturn.Add("ptsplayer3", "")
      dictReturn.Add("ptsplayer4", "")
      dictReturn.Add("pts1", 0)
      dictReturn.Add("pts2", 0)
      dictReturn.Add("pts3", 0)
      dictReturn.Add("pts4", 0)
      dictReturn.Add("astplayer1", "")
      dictReturn.Add("astplayer2", "")
      dictReturn.Add("astplayer3", "")
      dictReturn.Add("astplayer4", "")
      dictReturn.Add("ast1", 0)
      dictReturn.Add("ast2", 0)
      dictReturn.Add("ast3", 0)
      dictReturn.Add("ast4", 0)
      dictReturn.Add("rebplayer1", "")
      dictReturn.Add("rebplayer2", "")
      dictReturn.Add("rebplayer3", "")
      dictReturn.Add("rebplayer4", "")
      dictReturn.Add("reb1", 0)
      dictReturn.Add("reb2", 0)
      dictReturn.Add("reb3", 0)
      dictReturn.Add("reb4", 0)
      dictReturn.Add("blkplayer1", "")
      dictReturn.Add("blkplayer2", "")
      dictReturn.Add("blkplayer3", "")
      dictReturn.Add("blkplayer4", "")
      dictReturn.Add("blk1", 0)
      dictReturn.Add("blk2", 0)
      dictReturn.Add("blk3", 0)
      dictReturn.Add("blk4", 0)
      dictReturn.Add("stlplayer1", "")
      dictReturn.Add("stlplayer2", "")
      dictReturn.Add("stlplayer3", "")
      dictReturn.Add("stlplayer4", "")
      dictReturn.Add("stl1", 0)
      dictReturn.Add("stl2", 0)
      dictReturn.Add("stl3", 0)
      dictReturn.Add("stl4", 0)
    End If

    ' A game date of 0 skips the next-game search and shows No Game Scheduled in both
    ' next-opponent panels.
    If League.GameDate <> 0 Then
      iOpponentID = 0
      ' Searches schedule days 1 to 142 for a game with the loaded team whose own score is still
      ' 0, taken as unplayed. Within one day the last matching game wins. Setting A to 142 after a
      ' day with a match makes Next A end the loop, so the earliest such day is used. A match
      ' whose other side is 0 leaves iOpponentID at 0, and the search goes on.
      For A = 1 To 142
        For x = 1 To ScheduleList(A).Count
          If ScheduleList(A).Item(x).Home = League.TeamLoaded And ScheduleList(A).Item(x).HomeScore = 0 Then
            iNextGame = A
            iOpponentID = ScheduleList(A).Item(x).Visitor
            bHome = True
          ElseIf ScheduleList(A).Item(x).Visitor = League.TeamLoaded And ScheduleList(A).Item(x).VisitorScore = 0 Then
            iNextGame = A
            iOpponentID = ScheduleList(A).Item(x).Home
            bHome = False
          End If
        Next x
        If iOpponentID > 0 Then A = 142
      Next A
      If iOpponentID > 0 Then
        ' dGameDay is the loaded team's win chance in percent; the opponent's share is sent as 100
        ' minus it.
        dGameDay = GetWinChance(iOpponentID, bHome)

        dictReturn.Add("team1", TeamList.Item(League.TeamLoaded).GetTeamAbbrev())
        dictReturn.Add("team2", TeamList.Item(iOpponentID).GetTeamAbbrev())
        dictReturn.Add("team1pct", dGameDay)
        dictReturn.Add("team2pct", 100 - dGameDay)
        tempString = ConvertHexColor(TeamList.Item(League.TeamLoaded).PrimeColor)
        dictReturn.Add("team1color", tempString)
        tempString = ConvertHexColor(TeamList.Item(League.TeamLoaded).SecondColor)
        dictReturn.Add("team1colortwo", tempString)
        tempString = ConvertHexColor(TeamList.Item(iOpponentID).PrimeColor)
        dictReturn.Add("team2colorprime", tempString)
        ' When both teams share a primary color, the opponent's chart color switches to its second
        ' color so the two sides are not drawn in the same primary. team2colorprime still carries
        ' the opponent's primary.
        If TeamList.Item(League.TeamLoaded).PrimeColor = TeamList.Item(iOpponentID).PrimeColor Then
          tempString = ConvertHexColor(TeamList.Item(iOpponentID).SecondColor)
          dictReturn.Add("team2color", tempString)
        Else
          tempString = ConvertHexColor(TeamList.Item(iOpponentID).PrimeColor)
          dictReturn.Add("team2color", tempString)
        End If
        dictReturn.Add("showgame", "Y")
        ' Per-game team averages, guarded against a zero game count. Example: 780 points over 10
        ' games is "78.0". These values use Format without the separator swap applied to the PIE
        ' and leader values.
        If TeamStatsList.Item(League.TeamLoaded).TeamG > 0 Then
          dictReturn.Add("team1pts", Format(TeamStatsList.Item(League.TeamLoaded).TeamPoints / TeamStatsList.Item(League.TeamLoaded).TeamG, "0.0"))
          dictReturn.Add("team1ast", Format(TeamStatsList.Item(League.TeamLoaded).TeamAssists / TeamStatsList.Item(League.TeamLoaded).TeamG, "0.0"))
          dictReturn.Add("team1reb", Format((TeamStatsList.Item(League.TeamLoaded).TeamOffRebounds + TeamStatsList.Item(League.TeamLoaded).TeamDefRebounds) / TeamStatsList.Item(League.TeamLoaded).TeamG, "0.0"))
          dictReturn.Add("team1blk", Format(TeamStatsList.Item(League.TeamLoaded).TeamBlocks / TeamStatsList.Item(League.TeamLoaded).TeamG, "0.0"))
          dictReturn.Add("team1stl", Format(TeamStatsList.Item(League.TeamLoaded).TeamSteals / TeamStatsList.Item(League.TeamLoaded).TeamG, "0.0"))
        Else
          dictReturn.Add("team1pts", 0)
          dictReturn.Add("team1ast", 0)
          dictReturn.Add("team1reb", 0)
          dictReturn.Add("team1blk", 0)
          dictReturn.Add("team1stl", 0)
        End If
        If TeamStatsList.Item(iOpponentID).TeamG > 0 Then
          dictReturn.Add("team2pts", Format(TeamStatsList.Item(iOpponentID).TeamPoints / TeamStatsList.Item(iOpponentID).TeamG, "0.0"))
          dictReturn.Add("team2ast", Format(TeamStatsList.Item(iOpponentID).TeamAssists / TeamStatsList.Item(iOpponentID).TeamG, "0.0"))
          dictReturn.Add("team2reb", Format((TeamStatsList.Item(iOpponentID).TeamOffRebounds + TeamStatsList.Item(iOpponentID).TeamDefRebounds) / TeamStatsList.Item(iOpponentID).TeamG, "0.0"))
          dictReturn.Add("team2blk", Format(TeamStatsList.Item(iOpponentID).TeamBlocks / TeamStatsList.Item(iOpponentID).TeamG, "0.0"))
          dictReturn.Add("team2stl", Format(TeamStatsList.Item(iOpponentID).TeamSteals / TeamStatsList.Item(iOpponentID).TeamG, "0.0"))
        Else
          dictReturn.Add("team2pts", 0)
          dictReturn.Add("team2ast", 0)
          dictReturn.Add("team2reb", 0)
          dictReturn.Add("team2blk", 0)
          dictReturn.Add("team2stl", 0)
        End If

        ' The next-opponent box is tinted from the opponent's primary color, while the standings
        ' box uses sColor.
        sOppColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iOpponentID).PrimeColor))
        sDashBox = "<div class='ui column' style='width:350px; height:250px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sOppColor, 0.15) & "'>"
        sDashBox = sDashBox & "<div class='ui one column grid'>"
        sDashBox = sDashBox & "<div class='ui column'>"
        sDashBox = sDashBox & "<h5 class='ui header' style='color:#F2F2F4; margin-top:-5px; margin-left:10px'>"
        sDashBox = sDashBox & "<i class='basketball ball icon'></i>"
        sDashBox = sDashBox & "<div class='content'>"
        sDashBox = sDashBox & "NEXT OPPONENT"
        sDashBox = sDashBox & "</div>"
        sDashBox = sDashBox & "</h5>"
        sDashBox = sDashBox & "</div>"
        sDashBox = sDashBox & "<div class='ui column'>"
        sDashBox = sDashBox & "<img class='ui image' style='width:150px; height:150px; margin-top:-15px; margin-left:95px' src='disk://graphics/logos/" & TeamList.Item(iOpponentID).GetLogoPath() & "'>"
        If bHome = True Then
          ' The schedule day is turned into a date by adding 196, so day 1 maps to game date 197,
          ' the date from which UpdatePIE reports data. "vs." marks a home game and "@" a road
          ' game; the opponent's overall record follows.
          sDashBox = sDashBox & "<center><div class='ui large label' style='background-color:transparent; color:white'>" & ConvertShortDate(iNextGame + 196) & " vs. " & TeamList.Item(iOpponentID).GetSchoolName() & " (" & TeamList.Item(iOpponentID).Wins & " - " & TeamList.Item(iOpponentID).Losses & ")</div></center>"
        Else
          sDashBox = sDashBox & "<center><div class='ui large label' style='background-color:transparent; color:white'>" & ConvertShortDate(iNextGame + 196) & " @ " & TeamList.Item(iOpponentID).GetSchoolName() & " (" & TeamList.Item(iOpponentID).Wins & " - " & TeamList.Item(iOpponentID).Losses & ")</div></center>"
        End If
        sDashBox = sDashBox & "</div>"
        sDashBox = sDashBox & "</div>"
        sDashBox = sDashBox & "</div>"
        g_webUI.html("#dashnextopp", sDashBox, False)

        Dim strPlayerPhoto As String, iBestCredits As Integer, iPlayerID As Integer, strPlayerTeam As String, iBestPlayer As Integer
        ' Picks the opponent's featured player from depth-chart slots 1–5: the one with the most
        ' Credits above 0. The strict comparison keeps the earlier slot on ties, and iBestPlayer
        ' stays 0 if no slot holds a player with positive Credits.
        iBestCredits = 0
        iBestPlayer = 0
        For A = 1 To 5
          If TeamList.Item(iOpponentID).GetDepthChart(A) > 0 Then
            If PlayerList.Item(TeamList.Item(iOpponentID).GetDepthChart(A)).Credits > iBestCredits Then
              iBestCredits = PlayerList.Item(TeamList.Item(iOpponentID).GetDepthChart(A)).Credits
              iBestPlayer = PlayerList.Item(TeamList.Item(iOpponentID).GetDepthChart(A)).PlayerID
            End If
          End If
        Next A

        If iBestPlayer > 0 Then
          ' A photo whose path starts with "fac/" or equals default.png gets a jersey image
          ' layered through imgJersey. The jersey is named after the team's logo file, with FA.png
          ' used when that file is missing. Any other photo gets no jersey. Or evaluates both
          ' sides, so Substring runs on every photo.
          If PlayerList.Item(iBestPlayer).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList.Item(iBestPlayer).GetPhoto = "default.png" Then
            If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList.Item(iOpponentID).GetLogoPath()) Then
              strPlayerTeam = "disk://graphics/players/jerseys/" & TeamList.Item(iOpponentID).GetLogoPath()
            Else
              strPlayerTeam = "disk://graphics/players/jerseys/FA.png"
            End If
          Else
            strPlayerTeam = ""
          End If

          sDashBox = "<div class='ui one column grid'>"
          sDashBox = sDashBox & "<div class='ui column' style='margin-left:-10px; margin-top:-5px'>"
          sDashBox = sDashBox & "<h5 class='ui header' style='color:#F2F2F4; margin-top:-5px; margin-left:10px'>"
          sDashBox = sDashBox & "<img class='ui image' style='width:30px; height:30px' src='disk://graphics/logos/" & TeamList.Item(iOpponentID).GetLogoPath() & "'>"
          sDashBox = sDashBox & "<div class='content' style='text-transform:uppercase'>"
          sDashBox = sDashBox & TeamList.Item(iOpponentID).GetSchoolName() & " " & TeamList.Item(iOpponentID).GetMascotName()
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</h5>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='ui two column grid' style='margin-top:-20px'>"
          sDashBox = sDashBox & "<div class='ui column' style='width:200px'>"
          sDashBox = sDashBox & "<div class='parent' style='margin-left:10px'>"
          sDashBox = sDashBox & "<div class='imgPhoto'>"
          sDashBox = sDashBox & "<image src='disk://graphics/players/" & PlayerList.Item(iBestPlayer).GetPhoto() & "' style='max-width:145px; max-height:106px'>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='imgJersey'>"
          sDashBox = sDashBox & "<image src='" & strPlayerTeam & "' style='max-width:145px; max-height:106px'>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<center><a playerID=" & iBestPlayer & " class='player-link' style='color:white;text-decoration: none'><div class='ui label' style='color:#FFFFFF; background-color:transparent; width:145px'>" & PlayerList.Item(iBestPlayer).GetFirstName() & " " & PlayerList.Item(iBestPlayer).GetLastName() & "</div></a></center>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='ui column' style='width:120px'>"
          sDashBox = sDashBox & "<div class='ui tiny horizontal statistics'>"
          sDashBox = sDashBox & "<div class='statistic'>"
          sDashBox = sDashBox & "<div class='value' style='color:white'>"
          sDashBox = sDashBox & Format(CurrentStatsList.Item(iBestPlayer).PPG, "0.0")
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='label' style='color:white'>"
          sDashBox = sDashBox & "PPG"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='statistic' style='margin-top:-10px'>"
          sDashBox = sDashBox & "<div class='value' style='color:white'>"
          sDashBox = sDashBox & Format(CurrentStatsList.Item(iBestPlayer).APG, "0.0")
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='label' style='color:white'>"
          sDashBox = sDashBox & "APG"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='statistic' style='margin-top:-10px'>"
          sDashBox = sDashBox & "<div class='value' style='color:white'>"
          sDashBox = sDashBox & Format(CurrentStatsList.Item(iBestPlayer).RPG, "0.0")
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='label' style='color:white'>"
          sDashBox = sDashBox & "RPG"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='ui column'>"
          sDashBox = sDashBox & "<button class='ui right labeled right floated icon inverted mini button' style='margin-top:-15px; margin-right:0px' id='btnoppdashboard'><i class='arrow alternate circle right icon'></i>" & TeamList.Item(iOpponentID).GetTeamAbbrev() & " Dashboard</button>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</div>"
          ' dGameDay prints as returned by GetWinChance, a whole number between 10 and 90,
          ' followed by the loaded team's abbreviation.
          sDashBox = sDashBox & "<div class='ui label' style='color:#9B9B9B; background-color:transparent; position:absolute; top:210px; left:60px'>" & dGameDay & "% " & TeamList.Item(League.TeamLoaded).GetTeamAbbrev() & " win chance</div>"
        Else
          ' Without a featured player, the same layout is written with empty images and no stat
          ' column. The button shows the school name instead of the abbreviation.
          strPlayerTeam = ""

          sDashBox = "<div class='ui one column grid'>"
          sDashBox = sDashBox & "<div class='ui column' style='margin-left:-10px; margin-top:-5px'>"
          sDashBox = sDashBox & "<h5 class='ui header' style='color:#F2F2F4; margin-top:-5px; margin-left:10px'>"
          sDashBox = sDashBox & "<img class='ui image' style='width:30px; height:30px' src='disk://graphics/logos/" & TeamList.Item(iOpponentID).GetLogoPath() & "'>"
          sDashBox = sDashBox & "<div class='content' style='text-transform:uppercase'>"
          sDashBox = sDashBox & TeamList.Item(iOpponentID).GetSchoolName() & " " & TeamList.Item(iOpponentID).GetMascotName()
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</h5>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='ui two column grid' style='margin-top:-20px'>"
          sDashBox = sDashBox & "<div class='ui column' style='width:200px'>"
          sDashBox = sDashBox & "<div class='parent' style='margin-left:10px'>"
          sDashBox = sDashBox & "<div class='imgPhoto'>"
          sDashBox = sDashBox & "<image src=''>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='imgJersey'>"
          sDashBox = sDashBox & "<image src='" & strPlayerTeam & "' style='max-width:145px; max-height:106px'>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & ""
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='ui column' style='width:120px'>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='ui column'>"
          sDashBox = sDashBox & "<button class='ui right labeled right floated icon inverted mini button' style='margin-top:-15px; margin-right:0px' id='btnoppdashboard'><i class='arrow alternate circle right icon'></i>" & TeamList.Item(iOpponentID).GetSchoolName() & "</button>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "</div>"
          sDashBox = sDashBox & "<div class='ui label' style='color:#9B9B9B; background-color:transparent; position:absolute; top:210px; left:60px'>" & dGameDay & "% " & TeamList.Item(League.TeamLoaded).GetTeamAbbrev() & " win chance</div>"
        End If
        g_webUI.html("#dashnextoppleaders", sDashBox, False)

      Else
        ' Reached when a nonzero date finds no unplayed game against a real opponent. The game
        ' keys are zeroed and showgame is N. team1 colors still come from the loaded team, and
        ' team2colorprime is not added here.
        dictReturn.Add("team1", "")
        dictReturn.Add("team2", "")
        dictReturn.Add("team1pct", 0)
        dictReturn.Add("team2pct", 0)
        dictReturn.Add("team1color", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor)))
        dictReturn.Add("team1colortwo", System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).SecondColor)))
        dictReturn.Add("team2color", "")
        dictReturn.Add("showgame", "N")
        dictReturn.Add("team1pts", 0)
        dictReturn.Add("team2pts", 0)
        dictReturn.Add("team1ast", 0)
        dictReturn.Add("team2ast", 0)
        dictReturn.Add("team1reb", 0)
        dictReturn.Add("team2reb", 0)
        dictReturn.Add("team1blk", 0)
        dictReturn.Add("team2blk", 0)
        dictReturn.Add("team1stl", 0)
        dictReturn.Add("team2stl", 0)

        ' The same placeholder box goes into both #dashnextopp and #dashnextoppleaders.
        sDashBox = "<div class='ui column' style='width:350px; height:250px; border-radius: 10px; margin:-14px'>"
        sDashBox = sDashBox & "<div class='ui one column grid'>"
        sDashBox = sDashBox & "<div class='ui column' style='margin-top:35px'>"
        If iOpponentID > 0 Then
          sDashBox = sDashBox & "<h2 class='ui center aligned icon disabled header' style='color:#cccccc'><i class='basketball ball icon'></i>Next Opponent TBD</h2>"
        Else
          sDashBox = sDashBox & "<h2 class='ui center aligned icon disabled header' style='color:#cccccc'><i class='basketball ball icon'></i>No Game Scheduled</h2>"
        End If
        sDashBox = sDashBox & "</div>"
        sDashBox = sDashBox & "</div>"
        sDashBox = sDashBox & "</div>"
        g_webUI.html("#dashnextopp", sDashBox, False)
        g_webUI.html("#dashnextoppleaders", sDashBox, False)
      End If
    Else
      sDashBox = "<div class='ui column' style='width:350px; height:250px; border-radius: 10px; margin:-14px'>"
      sDashBox = sDashBox & "<div class='ui one column grid'>"
      sDashBox = sDashBox & "<div class='ui column' style='margin-top:35px'>"
      sDashBox = sDashBox & "<h2 class='ui center aligned icon disabled header' style='color:#cccccc'><i class='basketball ball icon'></i>No Game Scheduled</h2>"
      sDashBox = sDashBox & "</div>"
      sDashBox = sDashBox & "</div>"
      sDashBox = sDashBox & "</div>"
      g_webUI.html("#dashnextopp", sDashBox, False)
      g_webUI.html("#dashnextoppleaders", sDashBox, False)
    End If

    'News Feed
    ShowNews()

    'Roster View
    ShowRosterCards()

    ' ShowNews and ShowRosterCards have already rewritten their areas and reset sColor from the
    ' team's primary color. The dictionary is returned last.
    Return dictReturn

  End Function

  ''' <summary>
  ''' Computes each depth-chart player's share of team production for slots 1–7 and reports whether
  ''' there was data. A weighted box-score total for the player is divided by the same total for the
  ''' team, scaled to the games that player appeared in. Results go into sPIEPlayer and dPIEPct as
  ''' percentages. Slots without a player are skipped and leave those entries unchanged.
  ''' </summary>
  Private Function UpdatePIE() As Boolean
    Dim iPlayer As Integer, dPIE As Double, iPoints(7) As Integer, iFGM(7) As Integer, iFTM(7) As Integer, iFGA(7) As Integer
    Dim iFTA(7) As Integer, iDRebs(7) As Integer, iORebs(7) As Integer, iAssists(7) As Integer, iSteals(7) As Integer
    Dim iBlocks(7) As Integer, iFouls(7) As Integer, iDisqs(7) As Integer, iTurns(7) As Integer
    Dim iMyGames(7) As Integer, iNumR As Integer, iPtsR As Integer, iFGMR As Integer, iFTMR As Integer, iFGAR As Integer, iFTAR As Integer
    Dim iDRebR As Integer, iORebR As Integer, iAstR As Integer, iStlR As Integer, iBlkR As Integer, iFoulR As Integer
    Dim iDisqR As Integer, iTurnR As Integer
    Dim iNumT As Integer, iPtsT As Integer, iFGMT As Integer, iFTMT As Integer, iFGAT As Integer, iFTAT As Integer, iMVP As Integer
    Dim iDRebT As Integer, iORebT As Integer, iAstT As Integer, iStlT As Integer, iBlkT As Integer, iFoulT As Integer
    Dim iDisqT As Integer, iTurnT As Integer
    Dim iPlayers(7) As Integer

    ' Totals and per-slot arrays are zeroed explicitly so every sum below starts from 0.
    iNumT = 0
    iPtsT = 0
    iFGMT = 0
    iFTMT = 0
    iFGAT = 0
    iFTAT = 0
    iDRebT = 0
    iORebT = 0
    iAstT = 0
    iStlT = 0
    iBlkT = 0
    iFoulT = 0
    iDisqT = 0
    iTurnT = 0
    iMVP = 0

    For iPlayer = 1 To 7
      iPoints(iPlayer) = 0
      iFGM(iPlayer) = 0
      iFTM(iPlayer) = 0
      iFGA(iPlayer) = 0
      iFTA(iPlayer) = 0
      iDRebs(iPlayer) = 0
      iORebs(iPlayer) = 0
      iAssists(iPlayer) = 0
      iSteals(iPlayer) = 0
      iBlocks(iPlayer) = 0
      iFouls(iPlayer) = 0
      iDisqs(iPlayer) = 0
      iTurns(iPlayer) = 0
      iMyGames(iPlayer) = 0
    Next iPlayer

    ' Returns False before game date 197 or when the team has no games. This guard also keeps
    ' iNumT above 0 for every division below.
    If League.GameDate < 197 Or TeamStatsList.Item(League.TeamLoaded).TeamG = 0 Then
      UpdatePIE = False
      Exit Function
    Else
      UpdatePIE = True
      ' Team season totals from TeamStatsList; the foul and disqualification totals stay 0.
      With TeamStatsList.Item(League.TeamLoaded)
        iPtsT = .TeamPoints
        iFGMT = .TeamFGM
        iFTMT = .TeamFTM
        iFGAT = .TeamFGA
        iFTAT = .TeamFTA
        iDRebT = .TeamDefRebounds
        iORebT = .TeamOffRebounds
        iAstT = .TeamAssists
        iStlT = .TeamSteals
        iBlkT = .TeamBlocks
        iFoulT = 0
        iTurnT = .TeamTurnovers
        iNumT = .TeamG
      End With
      ' Empty depth-chart slots (0 or negative) are stored as 0 and skipped in both loops below.
      For iPlayer = 1 To 7
        If TeamList.Item(League.TeamLoaded).GetDepthChart(iPlayer) > 0 Then
          iPlayers(iPlayer) = TeamList.Item(League.TeamLoaded).GetDepthChart(iPlayer)
        Else
          iPlayers(iPlayer) = 0
        End If
      Next iPlayer

      For iPlayer = 1 To 7
        If iPlayers(iPlayer) > 0 Then
          With CurrentStatsList.Item(iPlayers(iPlayer))
            iPoints(iPlayer) = .Points
            iFGM(iPlayer) = .FGM
            iFTM(iPlayer) = .FTM
            iFGA(iPlayer) = .FGA
            iFTA(iPlayer) = .FTA
            iDRebs(iPlayer) = .DRebs
            iORebs(iPlayer) = .ORebs
            iAssists(iPlayer) = .Assists
            iSteals(iPlayer) = .Steals
            iBlocks(iPlayer) = .Blocks
            iFouls(iPlayer) = 0
            ' iDisqs receives the player's Turnovers value, and the formula subtracts iDisqs.
            ' iTurns keeps its initial 0.
            iDisqs(iPlayer) = .Turnovers
            iMyGames(iPlayer) = .G
          End With
        End If
      Next iPlayer

      For iPlayer = 1 To 7
        If iPlayers(iPlayer) > 0 Then
          ' Every team total is scaled by the share of team games the player appeared in, so the
          ' denominator covers only those games. Example: 700 team points in 10 games with the
          ' player in 5 gives iPtsR = 700 × 0.5 = 350. Each result is stored in an Integer, so
          ' fractions are rounded.
          iNumR = iNumT * (iMyGames(iPlayer) / iNumT)
          iPtsR = iPtsT * (iMyGames(iPlayer) / iNumT)
          iFGMR = iFGMT * (iMyGames(iPlayer) / iNumT)
          iFTMR = iFTMT * (iMyGames(iPlayer) / iNumT)
          iFGAR = iFGAT * (iMyGames(iPlayer) / iNumT)
          iFTAR = iFTAT * (iMyGames(iPlayer) / iNumT)
          iDRebR = iDRebT * (iMyGames(iPlayer) / iNumT)
          iORebR = iORebT * (iMyGames(iPlayer) / iNumT)
          iAstR = iAstT * (iMyGames(iPlayer) / iNumT)
          iStlR = iStlT * (iMyGames(iPlayer) / iNumT)
          iBlkR = iBlkT * (iMyGames(iPlayer) / iNumT)
          iFoulR = iFoulT * (iMyGames(iPlayer) / iNumT)
          iDisqR = iDisqT * (iMyGames(iPlayer) / iNumT)
          iTurnR = iTurnT * (iMyGames(iPlayer) / iNumT)

          ' Both sides use the same weights: points plus made field goals and free throws, minus
          ' attempts, plus defensive rebounds, half of offensive rebounds, assists, steals and
          ' half of blocks. Turnovers are then subtracted, held in iDisqs on the player side and
          ' iTurnR on the team side. Example: a player total of 120 against a scaled team total of
          ' 600 gives 0.2, stored as 20.
          dPIE = (iPoints(iPlayer) + iFGM(iPlayer) + iFTM(iPlayer) - iFGA(iPlayer) - iFTA(iPlayer) + iDRebs(iPlayer) + 0.5 * iORebs(iPlayer) + iAssists(iPlayer) + iSteals(iPlayer) + 0.5 * iBlocks(iPlayer) - iDisqs(iPlayer) - iTurns(iPlayer)) / (iPtsR + iFGMR + iFTMR - iFGAR - iFTAR + iDRebR + 0.5 * iORebR + iAstR + iStlR + 0.5 * iBlkR - iDisqR - iTurnR)
          ' The full first and last name are stored here, while GetLeaders stores last names only.
          sPIEPlayer(iPlayer) = PlayerList.Item(iPlayers(iPlayer)).GetFirstName() & " " & PlayerList.Item(iPlayers(iPlayer)).GetLastName()
          dPIEPct(iPlayer) = dPIE * 100
        End If
      Next iPlayer
    End If
  End Function
  ''' <summary>
  ''' Estimates the loaded team's win chance against iOpp from depth-chart strength. For slots 1–9,
  ''' the loaded team's players add their credits and the opponent's players subtract theirs.
  ''' Scouted values from GetScoutedCredits(1) replace raw Credits only when a user is loaded and
  ''' that user's coach has TeamID equal to the loaded team.
  ''' </summary>
  Private Function GetWinChance(iOpp As Integer, bHome As Boolean) As Double
    Dim X As Integer, iSum As Integer, bScouted As Boolean

    iSum = 0
    If UserLoaded > 0 Then
      If League.TeamLoaded = CoachList.Item(UserLoaded).TeamID Then
        bScouted = True
      Else
        bScouted = False
      End If
    Else
      bScouted = False
    End If

    If bScouted = True Then
      For X = 1 To 9
        If TeamList.Item(League.TeamLoaded).GetDepthChart(X) > 0 Then iSum = iSum + PlayerList.Item(TeamList.Item(League.TeamLoaded).GetDepthChart(X)).GetScoutedCredits(1)
        If TeamList.Item(iOpp).GetDepthChart(X) > 0 Then iSum = iSum - Int(PlayerList.Item(TeamList.Item(iOpp).GetDepthChart(X)).GetScoutedCredits(1))
      Next
    Else
      For X = 1 To 9
        If TeamList.Item(League.TeamLoaded).GetDepthChart(X) > 0 Then iSum = iSum + PlayerList.Item(TeamList.Item(League.TeamLoaded).GetDepthChart(X)).Credits
        If TeamList.Item(iOpp).GetDepthChart(X) > 0 Then iSum = iSum - Int(PlayerList.Item(TeamList.Item(iOpp).GetDepthChart(X)).Credits)
      Next
    End If
    ' The difference is held within ±1999 and then mapped at 50 points per percent. Int rounds
    ' toward negative infinity. Examples: +420 gives 50 + 8 = 58; −420 gives 50 + (−9) = 41; +1999
    ' gives 89; −1999 gives 10.
    If iSum > 1999 Then
      iSum = 1999
    ElseIf iSum < -1999 Then
      iSum = -1999
    End If
    GetWinChance = 50 + Int(iSum / 50)
    ' The result is kept between 10 and 90.
    If GetWinChance > 90 Then
      GetWinChance = 90
    ElseIf GetWinChance < 10 Then
      GetWinChance = 10
    End If
  End Function

  ''' <summary>
  ''' Ranks the current roster by points, assists, rebounds, blocks and steals per game. For each
  ''' stat it writes the top four last names and values into the class arrays. All five blocks
  ''' repeat the same steps with a different stat field: fill 20 slots with ID 0 and value −1, load
  ''' the roster, sort descending, then copy slots 1–4 that hold a player.
  ''' </summary>
  Private Sub GetLeaders()
    Dim X As Integer, Y As Integer, iPointsL(20) As Integer, dPointsL(20) As Double, iTemp As Integer, dTemp As Double

    ' −1 marks an empty slot so it sorts below any value of 0 or more. The arrays hold at most 20
    ' players.
    For X = 1 To 20
      iPointsL(X) = 0
      dPointsL(X) = -1
    Next X

    'Points
    For X = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
      iPointsL(X) = TeamList.Item(League.TeamLoaded).GetCurrentPlayers(X)
      dPointsL(X) = CurrentStatsList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(X)).PPG
    Next X

    ' Bubble sort over all 20 slots with 20 passes, swapping value and player ID together so they
    ' stay paired. The strict less-than keeps players with equal values in roster order.
    For Y = 1 To 20
      For X = 1 To 19
        If dPointsL(X) < dPointsL(X + 1) Then
          dTemp = dPointsL(X)
          dPointsL(X) = dPointsL(X + 1)
          dPointsL(X + 1) = dTemp
          iTemp = iPointsL(X)
          iPointsL(X) = iPointsL(X + 1)
          iPointsL(X + 1) = iTemp
        End If
      Next X
    Next Y
    ' Only slots holding a player are written, so a roster of fewer than four leaves the remaining
    ' sPts and dPts entries as they were.
    If iPointsL(1) > 0 Then
      sPts(1) = PlayerList.Item(iPointsL(1)).GetLastName
      dPts(1) = dPointsL(1)
    End If
    If iPointsL(2) > 0 Then
      sPts(2) = PlayerList.Item(iPointsL(2)).GetLastName
      dPts(2) = dPointsL(2)
    End If
    If iPointsL(3) > 0 Then
      sPts(3) = PlayerList.Item(iPointsL(3)).GetLastName
      dPts(3) = dPointsL(3)
    End If
    If iPointsL(4) > 0 Then
      sPts(4) = PlayerList.Item(iPointsL(4)).GetLastName
      dPts(4) = dPointsL(4)
    End If

    'Assists
    For X = 1 To 20
      ' Assists: the slots are reset to the empty markers before reuse, otherwise leftover points
      ' values would mix into the sort.
      iPointsL(X) = 0
      dPointsL(X) = -1
    Next X
    ' Same load, sort and copy as for points, using APG.
    For X = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
      iPointsL(X) = TeamList.Item(League.TeamLoaded).GetCurrentPlayers(X)
      dPointsL(X) = CurrentStatsList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(X)).APG
    Next X

    For Y = 1 To 20
      For X = 1 To 19
        If dPointsL(X) < dPointsL(X + 1) Then
          dTemp = dPointsL(X)
          dPointsL(X) = dPointsL(X + 1)
          dPointsL(X + 1) = dTemp
          iTemp = iPointsL(X)
          iPointsL(X) = iPointsL(X + 1)
          iPointsL(X + 1) = iTemp
        End If
      Next X
    Next Y
    If iPointsL(1) > 0 Then
      sAst(1) = PlayerList.Item(iPointsL(1)).GetLastName
      dAst(1) = dPointsL(1)
    End If
    If iPointsL(2) > 0 Then
      sAst(2) = PlayerList.Item(iPointsL(2)).GetLastName
      dAst(2) = dPointsL(2)
    End If
    If iPointsL(3) > 0 Then
      sAst(3) = PlayerList.Item(iPointsL(3)).GetLastName
      dAst(3) = dPointsL(3)
    End If
    If iPointsL(4) > 0 Then
      sAst(4) = PlayerList.Item(iPointsL(4)).GetLastName
      dAst(4) = dPointsL(4)
    End If

    'Rebounds
    For X = 1 To 20
      iPointsL(X) = 0
      dPointsL(X) = -1
    Next X
    ' Rebounds use RPG with the same steps.
    For X = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
      iPointsL(X) = TeamList.Item(League.TeamLoaded).GetCurrentPlayers(X)
      dPointsL(X) = CurrentStatsList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(X)).RPG
    Next X

    For Y = 1 To 20
      For X = 1 To 19
        If dPointsL(X) < dPointsL(X + 1) Then
          dTemp = dPointsL(X)
          dPointsL(X) = dPointsL(X + 1)
          dPointsL(X + 1) = dTemp
          iTemp = iPointsL(X)
          iPointsL(X) = iPointsL(X + 1)
          iPointsL(X + 1) = iTemp
        End If
      Next X
    Next Y
    If iPointsL(1) > 0 Then
      sReb(1) = PlayerList.Item(iPointsL(1)).GetLastName
      dReb(1) = dPointsL(1)
    End If
    If iPointsL(2) > 0 Then
      sReb(2) = PlayerList.Item(iPointsL(2)).GetLastName
      dReb(2) = dPointsL(2)
    End If
    If iPointsL(3) > 0 Then
      sReb(3) = PlayerList.Item(iPointsL(3)).GetLastName
      dReb(3) = dPointsL(3)
    End If
    If iPointsL(4) > 0 Then
      sReb(4) = PlayerList.Item(iPointsL(4)).GetLastName
      dReb(4) = dPointsL(4)
    End If

    'Blocks
    For X = 1 To 20
      iPointsL(X) = 0
      dPointsL(X) = -1
    Next X
    ' Blocks use BPG with the same steps.
    For X = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
      iPointsL(X) = TeamList.Item(League.TeamLoaded).GetCurrentPlayers(X)
      dPointsL(X) = CurrentStatsList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(X)).BPG
    Next X

    For Y = 1 To 20
      For X = 1 To 19
        If dPointsL(X) < dPointsL(X + 1) Then
          dTemp = dPointsL(X)
          dPointsL(X) = dPointsL(X + 1)
          dPointsL(X + 1) = dTemp
          iTemp = iPointsL(X)
          iPointsL(X) = iPointsL(X + 1)
          iPointsL(X + 1) = iTemp
        End If
      Next X
    Next Y
    If iPointsL(1) > 0 Then
      sBlk(1) = PlayerList.Item(iPointsL(1)).GetLastName
      dBlk(1) = dPointsL(1)
    End If
    If iPointsL(2) > 0 Then
      sBlk(2) = PlayerList.Item(iPointsL(2)).GetLastName
      dBlk(2) = dPointsL(2)
    End If
    If iPointsL(3) > 0 Then
      sBlk(3) = PlayerList.Item(iPointsL(3)).GetLastName
      dBlk(3) = dPointsL(3)
    End If
    If iPointsL(4) > 0 Then
      sBlk(4) = PlayerList.Item(iPointsL(4)).GetLastName
      dBlk(4) = dPointsL(4)
    End If

    'Steals
    For X = 1 To 20
      iPointsL(X) = 0
      dPointsL(X) = -1
    Next X
    ' Steals use SPG with the same steps.
    For X = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
      iPointsL(X) = TeamList.Item(League.TeamLoaded).GetCurrentPlayers(X)
      dPointsL(X) = CurrentStatsList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(X)).SPG
    Next X

    For Y = 1 To 20
      For X = 1 To 19
        If dPointsL(X) < dPointsL(X + 1) Then
          dTemp = dPointsL(X)
          dPointsL(X) = dPointsL(X + 1)
          dPointsL(X + 1) = dTemp
          iTemp = iPointsL(X)
          iPointsL(X) = iPointsL(X + 1)
          iPointsL(X + 1) = iTemp
        End If
      Next X
    Next Y
    ' The steals top four go into sStl and dStl, which returnDashboard reads after this Sub
    ' returns.
    If iPointsL(1) > 0 Then
      sStl(1) = PlayerList.Item(iPointsL(1)).GetLastName
      dStl(1) = dPointsL(1)
    End If
    If iPointsL(2) > 0 Then
      sStl(2) = PlayerList.Item(iPointsL(2)).GetLastName
      dStl(2) = dPointsL(2)
    End If
    If iPointsL(3) > 0 Then
      sStl(3) = PlayerList.Item(iPointsL(3)).GetLastName
      dStl(3) = dPointsL(3)
    End If
    If iPointsL(4) > 0 Then
      sStl(4) = PlayerList.Item(iPointsL(4)).GetLastName
      dStl(4) = dPointsL(4)
    End If
  End Sub
  ''' <summary>
  ''' Writes the loaded team's news items into #newsarea, newest first. Each item is a narrow column
  ''' with a date label and a wide column with the headline and story text.
  ''' </summary>
  Private Sub ShowNews()
    Dim sFirstBox As String, lstrSelect As New List(Of Dictionary(Of String, Object)), dictLine As Dictionary(Of String, Object)
    Dim strPlayer As New System.Text.StringBuilder
    Dim strSQL As String

    ' sColor is reset from the team's primary color here, and the date labels use it as their
    ' background.
    sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))

    sFirstBox = "<div class='ui two column grid'>"

    ' Rows are filtered by MainTeam and ordered by Day descending. loadDataListSQL returns each
    ' row as a dictionary keyed by column name.
    strSQL = "SELECT * FROM MediaNews WHERE MainTeam = " & League.TeamLoaded & " ORDER BY Day DESC"
    lstrSelect = g_gameDB.loadDataListSQL(strSQL)

    For Each dictLine In lstrSelect
      ' Only rows with StoryValue 1 or more are shown, and rows with PersonType R are left out.
      If dictLine("StoryValue") >= 1 And dictLine("PersonType") <> "R" Then
        sFirstBox = sFirstBox & "<div class='ui column' style='width:50px'>"
        ' The Day column is shown through ConvertShortDate, the same date helper used for the next
        ' game.
        sFirstBox = sFirstBox & "<div class='ui tiny label' style='color:white; background-color:" & sColor & "'>" & ConvertShortDate(dictLine("Day")) & "</div>"
        sFirstBox = sFirstBox & "</div>"
        sFirstBox = sFirstBox & "<div class='ui column' style='width:660px'>"
        ' PersonType picks the link class and ID attribute on the headline: P player-link, C
        ' coach-link, T team-link. Any other type gets a plain heading.
        If dictLine("PersonType") = "P" Then
          sFirstBox = sFirstBox & "<h4 style='color:white'><a playerID=" & dictLine("RefID") & " class='player-link' style='color:white ;text-decoration: none'>" & dictLine("Title") & "</a></h4>"
        ElseIf dictLine("PersonType") = "R" Then
          sFirstBox = sFirstBox & "<h4 style='color:white'><a recruitID=" & dictLine("RefID") & " class='recruit-link' style='color:white ;text-decoration: none'>" & dictLine("Title") & "</a></h4>"
        ElseIf dictLine("PersonType") = "C" Then
          sFirstBox = sFirstBox & "<h4 style='color:white'><a coachID=" & dictLine("RefID") & " class='coach-link' style='color:white ;text-decoration: none'>" & dictLine("Title") & "</a></h4>"
        ElseIf dictLine("PersonType") = "T" Then
          sFirstBox = sFirstBox & "<h4 style='color:white'><a teamID=" & dictLine("RefID") & " class='team-link' style='color:white ;text-decoration: none'>" & dictLine("Title") & "</a></h4>"
        Else
          sFirstBox = sFirstBox & "<h4 style='color:white'>" & dictLine("Title") & "</h4>"
        End If
        ' The story text goes into a muted h5 pulled up under the headline.
        sFirstBox = sFirstBox & "<h5 style='color:#7E8084; margin-top:-15px''>" & dictLine("Story") & "</h5>"
        sFirstBox = sFirstBox & "</div>"
      End If
    Next
    sFirstBox = sFirstBox & "</div>"
    g_webUI.html("#newsarea", sFirstBox, False)
  End Sub
  ''' <summary>
  ''' Builds one card per roster player into #cardarea and records the display order in CardOrder.
  ''' The order is by last-plus-first name or by position, depending on g_UseDashboardName. Each
  ''' card has a photo with an optional jersey overlay, a faded team logo behind number, position
  ''' and name, bio lines, and a five-icon footer. A fixed extra card offers the sort options.
  ''' </summary>
  Private Sub ShowRosterCards()
    Dim sPicBox As String, sJerseyPic As String, sImage As String, X As Integer, sMotivation As String
    Dim A As Integer, tempString As String
    Dim iRoster(15) As Integer, sLast(15) As String, iPos(15) As Integer, iTemp As Integer, iNumPlayers As Integer
    Dim sTempLast As String, sFlagCode As String, sCardTopText As String, sRatingText As String, sClass As String
    Dim sInjury As String, sScholarship As String, sMilesLeft As String, sMoraleText As String, sTopText As String
    Dim ssPlayer As clsPlayer

    'Setup lists
    ClearCardOrder()

    ' Roster entries are copied into 15-slot arrays with two sort keys: last name joined directly
    ' to first name, and the Position value.
    iNumPlayers = TeamList.Item(League.TeamLoaded).NumPlayers
    For A = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
      iRoster(A) = TeamList.Item(League.TeamLoaded).GetCurrentPlayers(A)
      sLast(A) = PlayerList.Item(iRoster(A)).GetLastName & PlayerList.Item(iRoster(A)).GetFirstName
      iPos(A) = PlayerList.Item(iRoster(A)).Position
    Next A
    ' Unused slots get ID 0, name key "zzzzzzz" and position 100, so they compare after ordinary
    ' name keys and position values below 100. Only the first iNumPlayers entries are drawn.
    If iNumPlayers < 15 Then
      For A = iNumPlayers + 1 To 15
        iRoster(A) = 0
        sLast(A) = "zzzzzzz"
        iPos(A) = 100
      Next A
    End If

    ' Name order uses 15 passes of bubble sort on the name key, moving IDs with it. The other
    ' branch runs the same sort on iPos.
    If g_UseDashboardName = True Then
      For A = 1 To 15
        For X = 1 To 14
          If sLast(X) > sLast(X + 1) Then
            tempString = sLast(X)
            sLast(X) = sLast(X + 1)
            sLast(X + 1) = tempString
            iTemp = iRoster(X)
            iRoster(X) = iRoster(X + 1)
            iRoster(X + 1) = iTemp
          End If
        Next X
      Next A
    Else
      For A = 1 To 15
        For X = 1 To 14
          If iPos(X) > iPos(X + 1) Then
            iTemp = iPos(X)
            iPos(X) = iPos(X + 1)
            iPos(X + 1) = iTemp
            iTemp = iRoster(X)
            iRoster(X) = iRoster(X + 1)
            iRoster(X + 1) = iTemp
          End If
        Next X
      Next A
    End If

    ' Card backgrounds use the team's primary color, fading to half-transparent black.
    If League.TeamLoaded > 0 Then
      sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
    End If

    sPicBox = "<div class='ui six inverted cards'>"
    For A = 1 To iNumPlayers
      ssPlayer = PlayerList.Item(iRoster(A))
      ' CardOrder gets player IDs in display order from index 1, after ClearCardOrder reset it at
      ' the top.
      CardOrder(A) = ssPlayer.PlayerID
      ' Same jersey rule as the opponent panel: generic photos get the jersey named after the
      ' player's team logo, or FA.png when that file is missing or the player has no team.
      If ssPlayer.GetPhoto.Substring(0, 4) = "fac/" Or ssPlayer.GetPhoto = "default.png" Then
        If ssPlayer.TeamID > 0 Then
          If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList.Item(ssPlayer.TeamID).GetLogoPath()) Then
            sJerseyPic = "disk://graphics/players/jerseys/" & TeamList.Item(ssPlayer.TeamID).GetLogoPath()
          Else
            sJerseyPic = "disk://graphics/players/jerseys/FA.png"
          End If
        Else
          sJerseyPic = "disk://graphics/players/jerseys/FA.png"
        End If
      Else
        sJerseyPic = ""
      End If

      'Redshirt, scholarship
      If ssPlayer.RedshirtUsed = True Then
        ' With RedshirtUsed set, the class line carries "(R)". The footer shirt icon is red only
        ' while Redshirt is currently set.
        If ssPlayer.Redshirt = True Then
          sRatingText = "<div data-tooltip='Redshirted' data-position='top right' data-inverted=''><i class='tshirt red icon'></i></div>"
          sCardTopText = ConvertFullYear(ssPlayer.Experience) & " (R) [" & Format(ssPlayer.GPA, "0.0") & " GPA]"
        Else
          sRatingText = "<i class='tshirt grey icon'></i>"
          sCardTopText = ConvertFullYear(ssPlayer.Experience) & " (R) [" & Format(ssPlayer.GPA, "0.0") & " GPA]"
        End If
      Else
        ' The class line joins ConvertFullYear of Experience with GPA to one decimal, for example
        ' a GPA of 3.25 shown through Format "0.0".
        sCardTopText = ConvertFullYear(ssPlayer.Experience) & " [" & Format(ssPlayer.GPA, "0.0") & " GPA]"
        sRatingText = "<i class='tshirt grey icon'></i>"
      End If

      'Player Flag
      sFlagCode = GetFlagCode(ssPlayer.PlayerID, 1)

      'Player Name
      If Len(ssPlayer.GetFirstName() & " " & ssPlayer.GetLastName()) > 19 Then
        tempString = Trim(Mid(ssPlayer.GetFirstName(), 1, 1)) & ". " & ssPlayer.GetLastName()
      End If

      'Scholarship
      If ssPlayer.Scholarship Then
        ' sTopText and sInjury hold the scholarship and walk-on icons. A scholarship player gets
        ' an orange cap and a grey walker; any other player gets a grey cap and a blue walker.
        sTopText = "<div data-tooltip='Scholarship' data-position='top right' data-inverted=''><i class='graduation cap orange icon'></i></div>"
        sInjury = "<div data-tooltip='Walk-On' data-position='top right' data-inverted=''><i class='walking grey icon'></i></div>"
      Else
        sTopText = "<div data-tooltip='Scholarship' data-position='top right' data-inverted=''><i class='graduation cap grey icon'></i></div>"
        sInjury = "<div data-tooltip='Walk-On' data-position='top right' data-inverted=''><i class='walking blue icon'></i></div>"
      End If

      ' sMilesLeft holds the points, assists and rebounds per game line from current season stats.
      sMilesLeft = Format(CurrentStatsList.Item(iRoster(A)).PPG, "0.0") & " PPG - " & Format(CurrentStatsList.Item(iRoster(A)).APG, "0.0") & " APG - " & Format(CurrentStatsList.Item(iRoster(A)).RPG, "0.0") & " RPG"


      'Attitude
      If ssPlayer.Experience > 1 Then
        ' sScholarship holds the mood icon. Experience above 1 uses thresholds 50 and 80. Younger
        ' players use 10 and 40 from date 246. Before that date they are red only when both
        ' attitudes are exactly 0, yellow when either is below 40, and green otherwise.
        If ssPlayer.AttitudeC <= 50 Or ssPlayer.AttitudeT <= 50 Then
          sScholarship = "<i class='angry red icon'></i>"
        ElseIf ssPlayer.AttitudeC < 80 Or ssPlayer.AttitudeT < 80 Then
          sScholarship = "<i class='meh yellow icon'></i>"
        Else
          sScholarship = "<i class='smile green icon'></i>"
        End If
      Else
        If League.GameDate >= 246 Then
          If ssPlayer.AttitudeC <= 10 Or ssPlayer.AttitudeT <= 10 Then
            sScholarship = "<i class='angry red icon'></i>"
          ElseIf ssPlayer.AttitudeC < 40 Or ssPlayer.AttitudeT < 40 Then
            sScholarship = "<i class='meh yellow icon'></i>"
          Else
            sScholarship = "<i class='smile green icon'></i>"
          End If
        Else
          If ssPlayer.AttitudeC = 0 And ssPlayer.AttitudeT = 0 Then
            sScholarship = "<i class='angry red icon'></i>"
          ElseIf ssPlayer.AttitudeC < 40 Or ssPlayer.AttitudeT < 40 Then
            sScholarship = "<i class='meh yellow icon'></i>"
          Else
            sScholarship = "<i class='smile green icon'></i>"
          End If
        End If
      End If

      'Injury Popup
      If ssPlayer.InjuryID > 0 Then
        ' sMoraleText holds the injury icon and tooltip. Injury IDs below 55 use the injured-user
        ' icon and higher IDs the slashed-user icon. Below 55, an InjuryCode above 4 shows OUT
        ' while TimeInjured is at least a tenth of InjuryLength. Otherwise the tooltip shows a
        ' percentage and TimeInjured in days.
        If ssPlayer.InjuryID < 55 Then
          If InjuryList.Item(ssPlayer.InjuryID).InjuryCode <= 4 Then
            ' The percentage works out to Int(EffEndurance / 2) + Int(EffScoring / 2).
            ' EffEndurance 30 and EffScoring 21 give 15 + 10 = 25%.
            sMoraleText = "<div data-tooltip='" & InjuryList.Item(ssPlayer.InjuryID).GetInjuryName & " (" & Int(100 * (InjuryList.Item(ssPlayer.InjuryID).EffEndurance / 100) / 2) + Int((InjuryList.Item(ssPlayer.InjuryID).EffScoring / 2)) & "% - " & ssPlayer.TimeInjured & " days)' data-position='top right' data-inverted=''><i class='user injured red icon'></i></div>"
          Else
            ' Floating division: 3 days of TimeInjured against an InjuryLength of 20 gives 0.15,
            ' so OUT is shown.
            If (ssPlayer.TimeInjured / ssPlayer.InjuryLength) >= 0.1 Then
              sMoraleText = "<div data-tooltip='" & InjuryList.Item(ssPlayer.InjuryID).GetInjuryName & " (OUT - " & ssPlayer.TimeInjured & " days)' data-position='top right' data-inverted=''><i class='user injured red icon'></i></div>"
            Else
              sMoraleText = "<div data-tooltip='" & InjuryList.Item(ssPlayer.InjuryID).GetInjuryName & " (" & Int(100 * (InjuryList.Item(ssPlayer.InjuryID).EffEndurance / 100) / 2) + Int((InjuryList.Item(ssPlayer.InjuryID).EffScoring / 2)) & "% - " & ssPlayer.TimeInjured & " days)' data-position='top right' data-inverted=''><i class='user injured red icon'></i></div>"
            End If
          End If
        Else
          sMoraleText = "<div data-tooltip='" & InjuryList.Item(ssPlayer.InjuryID).GetInjuryName & " (" & Int(100 * (InjuryList.Item(ssPlayer.InjuryID).EffEndurance / 100) / 2) + Int((InjuryList.Item(ssPlayer.InjuryID).EffScoring / 2)) & "% - " & ssPlayer.TimeInjured & " days)' data-position='top right' data-inverted=''><i class='user alternate slash red icon'></i></div>"
        End If
      Else
        ' An uninjured player gets a grey injured-user icon with no tooltip.
        sMoraleText = "<i class='user injured grey icon'></i>"
      End If

      ' Country 1 shows hometown and state; any other country shows only the GetHomeState value.
      If ssPlayer.Country = 1 Then
        sTempLast = ssPlayer.GetHomeTown & ", " & ssPlayer.GetHomeState
      Else
        sTempLast = ssPlayer.GetHomeState
      End If

      ' sClass holds the star markup from GetRating through GetRatingStarCode, not an academic
      ' class.
      sClass = GetRatingStarCode(GetRating(ssPlayer.PlayerID))

      'Build cards
      sPicBox = sPicBox & "<div class='card'>"

      'Photos
      sPicBox = sPicBox & "<div class='image' style='background-color:" & sColor & "; background-image: linear-gradient(to right, " & sColor & " , rgba(0,0,0,0.5))'>"
      sPicBox = sPicBox & "<div class='ui two column grid'>"
      sPicBox = sPicBox & "<div class='ui column'>"
      sPicBox = sPicBox & "<div class='parent'>"
      sPicBox = sPicBox & "<div class='imgPhoto'>"
      sPicBox = sPicBox & "<image src='disk://graphics/players/" & ssPlayer.GetPhoto & "' style='max-width:93px; max-height:68px'>"
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "<div class='imgJersey'>"
      sPicBox = sPicBox & "<image src='" & sJerseyPic & "' style='max-width:93px; max-height:68px'>"
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "<div class='ui column' style='overflow:hidden; width:95px; height:82px; margin-left:-5px'>"
      sPicBox = sPicBox & "<a playerID=" & ssPlayer.PlayerID & " class='player-link'>"
      ' The team logo sits behind the name text at 10% opacity and is looked up by the player's
      ' TeamID.
      sPicBox = sPicBox & "<img src='disk://graphics/logos/" & TeamList.Item(ssPlayer.TeamID).GetLogoPath() & "' style='max-width:120px; max-height:120px; opacity:0.1; margin-left:-40px'>"
      sPicBox = sPicBox & "</a>"
      ' Last names longer than 13 characters drop from an 11px to a 9px font.
      If ssPlayer.GetLastName.Length <= 13 Then
        sPicBox = sPicBox & "<div style='margin-top:-110px; margin-left:-14px; font-size:11px'><a playerID=" & ssPlayer.PlayerID & " class='player-link' style='color:white;text-decoration: none'>#" & ssPlayer.JerseyNum & " | " & ConvertPosition(ssPlayer.Position) & "<br>" & ssPlayer.GetFirstName() & "<br><b>" & ssPlayer.GetLastName() & "</b></a></div>"
      Else
        sPicBox = sPicBox & "<div style='margin-top:-110px; margin-left:-14px; font-size:9px'><a playerID=" & ssPlayer.PlayerID & " class='player-link' style='color:white;text-decoration: none'>#" & ssPlayer.JerseyNum & " | " & ConvertPosition(ssPlayer.Position) & "<br>" & ssPlayer.GetFirstName() & "<br><b>" & ssPlayer.GetLastName() & "</b></a></div>"
      End If
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "</div>"

      sPicBox = sPicBox & "<div Class='content'>"
      sPicBox = sPicBox & "<div class='meta' style='font-size:11px'>"
      sPicBox = sPicBox & "<span class='bio'>" & ssPlayer.GetDisplayHeight & " / " & ssPlayer.Weight & " lbs. / Age : " & ssPlayer.Age & "<br>"
      sPicBox = sPicBox & sFlagCode & " " & sTempLast & "<br>"
      sPicBox = sPicBox & sClass & "<br>"
      sPicBox = sPicBox & sMilesLeft & "<br>"
      sPicBox = sPicBox & sCardTopText & "</span>"
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "<div class='extra content'>"
      ' The footer columns, left to right, hold mood, injury, scholarship, walk-on and redshirt
      ' icons, taken from the variables assigned above rather than their names.
      sPicBox = sPicBox & "<div class='ui five column grid'>"
      sPicBox = sPicBox & "<div class='column'>"
      sPicBox = sPicBox & sScholarship
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "<div class='column'>"
      sPicBox = sPicBox & sMoraleText
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "<div class='column'>"
      sPicBox = sPicBox & sTopText
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "<div class='column'>"
      sPicBox = sPicBox & sInjury
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "<div class='column'>"
      sPicBox = sPicBox & sRatingText
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "</div>"
      sPicBox = sPicBox & "</div>"

      sPicBox = sPicBox & "</div>"

    Next A

    sPicBox = sPicBox & "</div>"

    'Build icon card for loading card settings
    sPicBox = sPicBox & "<div class='ui inverted card' style='width:165px; height:220px; position:fixed; left:953px; top:510px'>"
    ' Fixed-position card whose icons carry ids optPosition and optLastName. loadSortPosition and
    ' loadSortName store the matching order and reload the page.
    sPicBox = sPicBox & "<div class='content'>"
    sPicBox = sPicBox & "<div class='header'>Viewing Cards</div>"
    sPicBox = sPicBox & "<div class='description' style='font-size:14px'>"
    sPicBox = sPicBox & "<p>Click an option below to change the sort order of the player cards.</p>"
    sPicBox = sPicBox & "</div>"
    sPicBox = sPicBox & "</div>"
    sPicBox = sPicBox & "<div class='extra content'>"
    sPicBox = sPicBox & "<span class='left floated'>"
    sPicBox = sPicBox & "<i class='sort numeric down icon' id='optPosition'></i>"
    sPicBox = sPicBox & "Position"
    sPicBox = sPicBox & "</span><br />"
    sPicBox = sPicBox & "<span class='left floated'>"
    sPicBox = sPicBox & "<i class='sort alphabet down icon' id='optLastName'></i>"
    sPicBox = sPicBox & "Last Name"
    sPicBox = sPicBox & "</span>"
    sPicBox = sPicBox & "</div>"
    sPicBox = sPicBox & "</div>"
    g_webUI.html("#cardarea", sPicBox, False)

  End Sub
  ''' <summary>
  ''' Returns the roster as HTML table header and body rows, always ordered by position, and refills
  ''' CardOrder in that order. Rows hold number, position, linked name, height, weight, class, GPA,
  ''' flag, hometown, scholarship status, star rating, mood and injury.
  ''' </summary>
  Public Function loadShowRoster(webui As WebUI, jsonObj As Object) As Object
    Dim sListBox As New System.Text.StringBuilder
    Dim X As Integer, Y As Integer, iRoster(15) As Integer, iRosterPos(15) As Integer, iTemp As Integer, iNumPlayers As Integer
    Dim sFlagCode As String, sRating As String, sClass As String, sMilesLeft As String, sCardTopText As String
    Dim sInjury As String, sScholarship As String, sMoraleText As String, sTopText As String

    'Setup lists
    ClearCardOrder()

    iNumPlayers = TeamList.Item(League.TeamLoaded).NumPlayers
    For X = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
      iRoster(X) = TeamList.Item(League.TeamLoaded).GetCurrentPlayers(X)
      iRosterPos(X) = PlayerList.Item(iRoster(X)).Position
    Next X
    ' Padding matches ShowRosterCards: empty slots get ID 0 and position 100 so they sort last and
    ' are not drawn.
    If iNumPlayers < 15 Then
      For X = iNumPlayers + 1 To 15
        iRoster(X) = 0
        iRosterPos(X) = 100
      Next X
    End If

    ' Bubble sort of the 15 slots by position, with 15 passes, moving IDs along.
    For X = 1 To 15
      For Y = 1 To 14
        If iRosterPos(Y) > iRosterPos(Y + 1) Then
          iTemp = iRosterPos(Y)
          iRosterPos(Y) = iRosterPos(Y + 1)
          iRosterPos(Y + 1) = iTemp
          iTemp = iRoster(Y)
          iRoster(Y) = iRoster(Y + 1)
          iRoster(Y + 1) = iTemp
        End If
      Next Y
    Next X

    'Heading
    sListBox.Append ("<thead><tr><th>Num</th><th>Pos</th><th>Player</th><th>HT</th><th>WT</th><th>Class</th><th>GPA</th><th>From</th><th>High School</th><th>Status</th><th>Overall Rating</th><th>Mood</th><th>Inj</th></tr></thead>")
    sListBox.Append ("<tbody>")

    For X = 1 To iNumPlayers
      Dim ssPlayer As clsPlayer
      ssPlayer = PlayerList.Item(iRoster(X))
      ' CardOrder follows table order from index 1, after ClearCardOrder reset it.
      CardOrder(X) = ssPlayer.PlayerID

      'Name
      sCardTopText = ssPlayer.GetFirstName & " " & ssPlayer.GetLastName

      ' The class cell shows a red shirt icon while redshirted, and "(R)" when a redshirt was used
      ' earlier.
      If ssPlayer.RedshirtUsed = True Then
        If ssPlayer.Redshirt = True Then
          sClass = ConvertToYear(ssPlayer.Experience) & " " & "<i class='tshirt red icon'></i>"
        Else
          sClass = ConvertToYear(ssPlayer.Experience) & " " & "(R)"
        End If
      Else
        sClass = ConvertToYear(ssPlayer.Experience)
      End If

      'Player Flag
      sFlagCode = GetFlagCode(ssPlayer.PlayerID, 1)

      'Attitude
      sRating = GetRatingStarCode(GetRating(ssPlayer.PlayerID))

      ' Mood here has no date-246 split. Players with Experience 1 or less are red only when both
      ' attitudes are 0 and yellow when either is below 40.
      If ssPlayer.Experience > 1 Then
        If ssPlayer.AttitudeC <= 50 Or ssPlayer.AttitudeT <= 50 Then
          sTopText = "<i class='angry red icon'></i>"
        ElseIf ssPlayer.AttitudeC < 80 Or ssPlayer.AttitudeT < 80 Then
          sTopText = "<i class='meh yellow icon'></i>"
        Else
          sTopText = "<i class='smile green icon'></i>"
        End If
      Else
        If ssPlayer.AttitudeC = 0 And ssPlayer.AttitudeT = 0 Then
          sTopText = "<i class='angry red icon'></i>"
        ElseIf ssPlayer.AttitudeC < 40 Or ssPlayer.AttitudeT < 40 Then
          sTopText = "<i class='meh yellow icon'></i>"
        Else
          sTopText = "<i class='smile green icon'></i>"
        End If
      End If

      'Scholarship
      If ssPlayer.Scholarship Then
        sScholarship = "<i class='graduation cap icon'></i>"
      Else
        sScholarship = "<i class='walking icon'></i>"
      End If

      'Injury Popup
      If ssPlayer.InjuryID > 0 Then
        ' The injury tooltip uses the same percentage as the cards, with no OUT case. Uninjured
        ' players get an empty cell.
        If ssPlayer.InjuryID < 55 Then
          sMoraleText = "<div data-tooltip='" & InjuryList.Item(ssPlayer.InjuryID).GetInjuryName & " (" & Int(100 * (InjuryList.Item(ssPlayer.InjuryID).EffEndurance / 100) / 2) + Int((InjuryList.Item(ssPlayer.InjuryID).EffScoring / 2)) & "% - " & ssPlayer.TimeInjured & " days)' data-position='bottom right'><i class='user injured red icon'></i></div>"
        Else
          sMoraleText = "<div data-tooltip='" & InjuryList.Item(ssPlayer.InjuryID).GetInjuryName & " (" & Int(100 * (InjuryList.Item(ssPlayer.InjuryID).EffEndurance / 100) / 2) + Int((InjuryList.Item(ssPlayer.InjuryID).EffScoring / 2)) & "% - " & ssPlayer.TimeInjured & " days)' data-position='bottom right'><i class='user alternate slash red icon'></i></div>"
        End If
      Else
        sMoraleText = ""
      End If

      'Build cards
      If ssPlayer.Country = 1 Then
        ' Country 1 rows show hometown and state in the High School column; other rows show only
        ' the state field there.
        sListBox.Append("<tr><td data-label='Num'>" & ssPlayer.JerseyNum & "</td><td data-label='Pos'>" & ConvertPosition(ssPlayer.Position) & "</td><td data-label='Player'><a playerID=" & ssPlayer.PlayerID & " class='player-link'>" & sCardTopText & "</a></td><td data-label='HT'>" & ssPlayer.GetDisplayHeight & "</td><td data-label='WT'>" & ssPlayer.Weight & " lbs</td><td data-label='Class'>" & sClass & "</td><td data-label='GPA'>" & Format(ssPlayer.GPA, "0.0") & "</td><td data-label='From'>" & sFlagCode & "</td><td data-label='HS'>" & ssPlayer.GetHomeTown & ", " & ssPlayer.GetHomeState & "</td><td data-label='Status'>" & sScholarship & "</td><td data-label='Overall Rating'>" & sRating & "</td><td data-label='Mood'>" & sTopText & "</td><td data-label='Inj'>" & sMoraleText & "</td></tr>")
      Else
        sListBox.Append("<tr><td data-label='Num'>" & ssPlayer.JerseyNum & "</td><td data-label='Pos'>" & ConvertPosition(ssPlayer.Position) & "</td><td data-label='Player'><a playerID=" & ssPlayer.PlayerID & " class='player-link'>" & sCardTopText & "</a></td><td data-label='HT'>" & ssPlayer.GetDisplayHeight & "</td><td data-label='WT'>" & ssPlayer.Weight & " lbs</td><td data-label='Class'>" & sClass & "</td><td data-label='GPA'>" & Format(ssPlayer.GPA, "0.0") & "</td><td data-label='From'>" & sFlagCode & "</td><td>" & ssPlayer.GetHomeState & "</td><td data-label='Status'>" & sScholarship & "</td><td data-label='Overall Rating'>" & sRating & "</td><td data-label='Mood'>" & sTopText & "</td><td data-label='Inj'>" & sMoraleText & "</td></tr>")
      End If
    Next X

    sListBox.Append("</tbody>")

    ' The HTML is returned to the caller instead of being written to an element, unlike the
    ' dashboard panels.
    Return sListBox.ToString
  End Function
  ''' <summary>
  ''' Makes the stored opponent the loaded team and reloads the dashboard, so every panel is rebuilt
  ''' from that team's side. It depends on returnDashboard having set iOpponentID. When no opponent
  ''' was found, that value is 0.
  ''' </summary>
  Public Function loadOppDashboard(webui As WebUI, jsonObj As Object) As Object
    League.TeamLoaded = iOpponentID
    webui.GoToPage("html/dashboard.html", True)
    Return Nothing

  End Function
  ''' <summary>
  ''' Switches the card order to position. g_UseDashboardName is set to False and written to the
  ''' Settings table in gamesettings.db, then the dashboard reloads so ShowRosterCards uses the new
  ''' order.
  ''' </summary>
  Public Function loadSortPosition(webui As WebUI, jsonObj As Object) As Object
    Dim sDBPath As String
    Dim cmd As SQLiteCommand

    'Change the settings to sort by position
    sDBPath = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
    cmd = New SQLite.SQLiteCommand

    ' The global changes before the write, so the reload sees the new order whether or not the
    ' database is read again.
    g_UseDashboardName = False

    cmd.Connection = New SQLiteConnection(sDBPath)
    cmd.Connection.Open()
    ' The Boolean is concatenated as its text, True or False, into an UPDATE with no WHERE clause,
    ' which sets every row of Settings.
    cmd.CommandText = "UPDATE Settings SET DashboardByName = " & g_UseDashboardName
    cmd.ExecuteNonQuery()
    ' The connection is closed and the command disposed before navigation starts.
    cmd.Connection.Close()
    cmd.Dispose()

    'Reload the cards
    webui.GoToPage("html/dashboard.html", True)
    ' Nothing is returned because the reload rebuilds the page.
    Return Nothing

  End Function
  ''' <summary>
  ''' Same steps as loadSortPosition but stores True, ordering cards by last name joined to first
  ''' name.
  ''' </summary>
  Public Function loadSortName(webui As WebUI, jsonObj As Object) As Object
    Dim sDBPath As String
    Dim cmd As SQLiteCommand

    'Change the settings to sort by name
    sDBPath = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
    cmd = New SQLite.SQLiteCommand

    g_UseDashboardName = True

    cmd.Connection = New SQLiteConnection(sDBPath)
    cmd.Connection.Open()
    cmd.CommandText = "UPDATE Settings SET DashboardByName = " & g_UseDashboardName
    cmd.ExecuteNonQuery()
    cmd.Connection.Close()
    cmd.Dispose()

    'Reload the cards
    webui.GoToPage("html/dashboard.html", True)
    Return Nothing

  End Function
  ''' <summary>
  ''' Fills #confstandingsarea with the loaded team's conference table: a header row, then one row
  ''' per team with a tinted, linked school label and two record columns. Before game date 239 the
  ''' heading reads TEAM RECORDS and the columns show overall wins and losses. From 239 on it reads
  ''' CONFERENCE STANDINGS and shows conference records. Teams go into the shared standings arrays
  ''' and are ordered by OrderTeams before the rows are drawn.
  ''' </summary>
  Private Sub SetupConfStandings()
    Dim iConf As Integer, iNumTeams As Integer, iCntCon As Integer
    Dim sStandings As String, sTeam As String
    Dim strColor As String

    iConf = TeamList.Item(League.TeamLoaded).ConferenceID
    If League.GameDate < 239 Then
      g_webUI.html("#dashstandingsheader", "TEAM RECORDS", False)
    Else
      g_webUI.html("#dashstandingsheader", "CONFERENCE STANDINGS", False)
    End If

    sStandings = "<div class='ui column' style='width:225px'><h5 style='color:white'>TEAM</h5></div>"
    sStandings = sStandings & "<div class='ui column' style='width:50px; margin-left:5px'><h5 style='color:white'>W</h5></div>"
    sStandings = sStandings & "<div class='ui column' style='width:50px'><h5 style='color:white'>L</h5></div>"

    ' A ConferenceID of 0 leaves only the header row.
    If iConf > 0 Then
      ' One division puts every conference team in one table. Otherwise two tables are built, for
      ' DivisionID 1 and 2, each under its division name.
      If ConferenceList.Item(iConf).NumDiv = 1 Then
        For iCntCon = 1 To ConferenceList.Item(iConf).NumTeams
          ' Arrays are filled from index 1 with the same record that will be displayed, so
          ' OrderTeams sorts on what the user sees.
          intTeamID(iCntCon) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).TeamID
          If League.GameDate < 239 Then
            intWins(iCntCon) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).Wins
            intLosses(iCntCon) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).Losses
          Else
            intWins(iCntCon) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).ConfWins
            intLosses(iCntCon) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).ConfLosses
          End If
          If (intWins(iCntCon) + intLosses(iCntCon)) > 0 Then
            ' Win percent is stored in an Integer, so VB rounds it: 2 wins and 1 loss gives 66.67,
            ' stored as 67. A team with no games gets 0.
            intWinPct(iCntCon) = ((intWins(iCntCon) / (intWins(iCntCon) + intLosses(iCntCon))) * 100)
          Else
            intWinPct(iCntCon) = 0
          End If
        Next iCntCon

        ' OrderTeams starts at index 1 and orders the whole conference.
        OrderTeams(ConferenceList.Item(iConf).NumTeams, 1)

        For iCntCon = 1 To ConferenceList.Item(iConf).NumTeams
          Dim clsTempTeam As clsTeam
          clsTempTeam = TeamList.Item(intTeamID(iCntCon))
          ' Ranked teams get a "#rank " prefix before the school name.
          If clsTempTeam.Rank > 0 Then
            sTeam = "#" & clsTempTeam.Rank & " " & clsTempTeam.GetSchoolName()
          Else
            sTeam = clsTempTeam.GetSchoolName()
          End If
          strColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(clsTempTeam.PrimeColor))
          ' Black, in any of the spellings ColorTranslator.ToHtml can return, is replaced by
          ' #333333 before LightenColor tints the label.
          If strColor = "Black" Or strColor = "black" Or strColor = "#000000" Then strColor = "#333333"
          sStandings = sStandings & "<div class='ui column' style='width:225px; margin-top:-20px'>"
          sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:" & LightenColor(strColor, 0.15) & "'><b><a teamID = " & clsTempTeam.TeamID & " class ='team-link' style='color:white ;text-decoration: none'> " & sTeam & "</b></a></div>"
          sStandings = sStandings & "</div>"
          If League.GameDate < 239 Then
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.Wins & "</b></div>"
            sStandings = sStandings & "</div>"
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.Losses & "</b></div>"
            sStandings = sStandings & "</div>"
          Else
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.ConfWins & "</b></div>"
            sStandings = sStandings & "</div>"
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.ConfLosses & "</b></div>"
            sStandings = sStandings & "</div>"
          End If
          clsTempTeam = Nothing
        Next iCntCon
      Else
        sStandings = sStandings & "<div class='ui column' style='width:225px; margin-top:-20px'>"
        sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & ConferenceList.Item(iConf).GetDivName(1) & "</b></div>"
        sStandings = sStandings & "</div>"
        sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
        sStandings = sStandings & "</div>"
        sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
        sStandings = sStandings & "</div>"
        ' iNumTeams restarts at 0 for each division, so both divisions reuse the arrays from index
        ' 1.
        iNumTeams = 0
        For iCntCon = 1 To ConferenceList.Item(iConf).NumTeams
          ' Only DivisionID 1 and 2 are collected. A team with any other DivisionID does not
          ' appear in the box. As in the one-table branch, the order follows the record shown:
          ' overall before date 239, conference from then on.
          If TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).DivisionID = 1 Then
            iNumTeams = iNumTeams + 1
            intTeamID(iNumTeams) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).TeamID
            If League.GameDate < 239 Then
              intWins(iNumTeams) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).Wins
              intLosses(iNumTeams) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).Losses
            Else
              intWins(iNumTeams) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).ConfWins
              intLosses(iNumTeams) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).ConfLosses
            End If
            If (intWins(iNumTeams) + intLosses(iNumTeams)) > 0 Then
              intWinPct(iNumTeams) = ((intWins(iNumTeams) / (intWins(iNumTeams) + intLosses(iNumTeams))) * 100)
            Else
              intWinPct(iNumTeams) = 0
            End If
          End If
        Next iCntCon

        ' Only the collected DivisionID 1 teams are ordered.
        OrderTeams(iNumTeams, 1)

        For iCntCon = 1 To iNumTeams
          Dim clsTempTeam As clsTeam
          clsTempTeam = TeamList.Item(intTeamID(iCntCon))
          strColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(clsTempTeam.PrimeColor))
          If strColor = "Black" Or strColor = "black" Or strColor = "#000000" Then strColor = "#333333"
          If clsTempTeam.Rank > 0 Then
            sTeam = "#" & clsTempTeam.Rank & " " & clsTempTeam.GetSchoolName()
          Else
            sTeam = clsTempTeam.GetSchoolName()
          End If
          sStandings = sStandings & "<div class='ui column' style='width:225px; margin-top:-20px'>"
          sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:" & LightenColor(strColor, 0.15) & "'><b><a teamID = " & clsTempTeam.TeamID & " class ='team-link' style='color:white ;text-decoration: none'> " & sTeam & "</b></a></div>"
          sStandings = sStandings & "</div>"
          If League.GameDate < 239 Then
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.Wins & "</b></div>"
            sStandings = sStandings & "</div>"
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.Losses & "</b></div>"
            sStandings = sStandings & "</div>"
          Else
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.ConfWins & "</b></div>"
            sStandings = sStandings & "</div>"
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.ConfLosses & "</b></div>"
            sStandings = sStandings & "</div>"
          End If
          clsTempTeam = Nothing
        Next iCntCon
        ' The second division gets its own name row with two empty record columns, matching the
        ' first.
        sStandings = sStandings & "<div class='ui column' style='width:225px; margin-top:-20px'>"
        sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & ConferenceList.Item(iConf).GetDivName(2) & "</b></div>"
        sStandings = sStandings & "</div>"
        sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
        sStandings = sStandings & "</div>"
        sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
        sStandings = sStandings & "</div>"
        iNumTeams = 0
        For iCntCon = 1 To ConferenceList.Item(iConf).NumTeams
          If TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).DivisionID = 2 Then
            iNumTeams = iNumTeams + 1
            intTeamID(iNumTeams) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).TeamID
            If League.GameDate < 239 Then
              intWins(iNumTeams) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).Wins
              intLosses(iNumTeams) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).Losses
            Else
              intWins(iNumTeams) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).ConfWins
              intLosses(iNumTeams) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCntCon)).ConfLosses
            End If
            If intWins(iNumTeams) + intLosses(iNumTeams) > 0 Then
              intWinPct(iNumTeams) = ((intWins(iNumTeams) / (intWins(iNumTeams) + intLosses(iNumTeams))) * 100)
            Else
              intWinPct(iNumTeams) = 0
            End If
          End If
        Next iCntCon

        ' The DivisionID 2 teams are ordered in the same arrays after the first table has already
        ' been written.
        OrderTeams(iNumTeams, 1)

        For iCntCon = 1 To iNumTeams
          Dim clsTempTeam As clsTeam
          clsTempTeam = TeamList.Item(intTeamID(iCntCon))
          strColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(clsTempTeam.PrimeColor))
          If strColor = "Black" Or strColor = "black" Or strColor = "#000000" Then strColor = "#333333"
          If clsTempTeam.Rank > 0 Then
            sTeam = "#" & clsTempTeam.Rank & " " & clsTempTeam.GetSchoolName()
          Else
            sTeam = clsTempTeam.GetSchoolName()
          End If
          sStandings = sStandings & "<div class='ui column' style='width:225px; margin-top:-20px'>"
          sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:" & LightenColor(strColor, 0.15) & "'><b><a teamID = " & clsTempTeam.TeamID & " class ='team-link' style='color:white ;text-decoration: none'> " & sTeam & "</b></a></div>"
          sStandings = sStandings & "</div>"
          If League.GameDate < 239 Then
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.Wins & "</b></div>"
            sStandings = sStandings & "</div>"
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.Losses & "</b></div>"
            sStandings = sStandings & "</div>"
          Else
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.ConfWins & "</b></div>"
            sStandings = sStandings & "</div>"
            sStandings = sStandings & "<div class='ui column' style='width:50px; margin-top:-20px'>"
            sStandings = sStandings & "<div class='ui small fluid label' style='color:white; background-color:transparent'><b>" & clsTempTeam.ConfLosses & "</b></div>"
            sStandings = sStandings & "</div>"
          End If
          clsTempTeam = Nothing
        Next iCntCon

      End If
    End If

    ' The finished table replaces #confstandingsarea in one write.
    g_webUI.html("#confstandingsarea", sStandings, False)

  End Sub
  ''' <summary>
  ''' Orders intTotalNum entries of the shared standings arrays, starting at intFirstNum. The order
  ''' is by games behind, then win percent, then wins minus losses; remaining ties in games behind
  ''' are settled by points scored in head-to-head games. Every swap moves team ID, wins, losses,
  ''' win percent and games behind together, using index 50 as the temporary slot. The calls here
  ''' all pass 1 as intFirstNum, which the tie pass relies on since it indexes from 1.
  ''' </summary>
  Private Sub OrderTeams(intTotalNum As Integer, intFirstNum As Integer)
    Dim X As Integer, Y As Integer, Z As Integer, iAway As Integer, iCurrentGame As Integer, iDate As Integer
    'Order teams based on conference standings

    varGB(intFirstNum) = 0
    ' Games behind are measured against the entry at intFirstNum before sorting: ((reference wins
    ' − wins) + (losses − reference losses)) / 2. Example: a 8-2 reference and a 6-4 team give (2
    ' + 2) / 2 = 2. A team better than the reference gets a negative value, which still orders
    ' correctly.
    For X = intFirstNum + 1 To intFirstNum + intTotalNum - 1
      varGB(X) = ((intWins(intFirstNum) - intWins(X)) / 2) + ((intLosses(X) - intLosses(intFirstNum)) / 2)
    Next X
    ' Bubble sort with intTotalNum passes, ascending by varGB. With equal varGB, the higher
    ' integer win percent moves first.
    For Y = 1 To intTotalNum
      For X = intFirstNum To intFirstNum + intTotalNum - 2
        If varGB(X) > varGB(X + 1) Then
          varGB(50) = varGB(X)
          varGB(X) = varGB(X + 1)
          varGB(X + 1) = varGB(50)
          intWinPct(50) = intWinPct(X)
          intWinPct(X) = intWinPct(X + 1)
          intWinPct(X + 1) = intWinPct(50)
          intTeamID(50) = intTeamID(X)
          intTeamID(X) = intTeamID(X + 1)
          intTeamID(X + 1) = intTeamID(50)
          intLosses(50) = intLosses(X)
          intLosses(X) = intLosses(X + 1)
          intLosses(X + 1) = intLosses(50)
          intWins(50) = intWins(X)
          intWins(X) = intWins(X + 1)
          intWins(X + 1) = intWins(50)
        ElseIf varGB(X) = varGB(X + 1) Then 'WinPct tiebreak
          If intWinPct(X) < intWinPct(X + 1) Then
            varGB(50) = varGB(X)
            varGB(X) = varGB(X + 1)
            varGB(X + 1) = varGB(50)
            intWinPct(50) = intWinPct(X)
            intWinPct(X) = intWinPct(X + 1)
            intWinPct(X + 1) = intWinPct(50)
            intTeamID(50) = intTeamID(X)
            intTeamID(X) = intTeamID(X + 1)
            intTeamID(X + 1) = intTeamID(50)
            intLosses(50) = intLosses(X)
            intLosses(X) = intLosses(X + 1)
            intLosses(X + 1) = intLosses(50)
            intWins(50) = intWins(X)
            intWins(X) = intWins(X + 1)
            intWins(X + 1) = intWins(50)
          End If
        End If
        ' This check runs after the comparison above, whatever that comparison decided. With equal
        ' win percent, the larger wins minus losses moves first. Example: 4-0 and 2-0 both store
        ' 100, so 4-0 goes ahead.
        If intWinPct(X) = intWinPct(X + 1) Then 'WinDiff tie Break
          If (intWins(X) - intLosses(X)) < (intWins(X + 1) - intLosses(X + 1)) Then
            varGB(50) = varGB(X)
            varGB(X) = varGB(X + 1)
            varGB(X + 1) = varGB(50)
            intWinPct(50) = intWinPct(X)
            intWinPct(X) = intWinPct(X + 1)
            intWinPct(X + 1) = intWinPct(50)
            intTeamID(50) = intTeamID(X)
            intTeamID(X) = intTeamID(X + 1)
            intTeamID(X + 1) = intTeamID(50)
            intLosses(50) = intLosses(X)
            intLosses(X) = intLosses(X + 1)
            intLosses(X + 1) = intLosses(50)
            intWins(50) = intWins(X)
            intWins(X) = intWins(X + 1)
            intWins(X + 1) = intWins(50)
          End If
        End If
      Next X
    Next Y

    'Check for ties
    varGB(intFirstNum) = 0
    ' varGB is recomputed from the new first entry so the tie scan compares values relative to the
    ' current leader.
    For X = intFirstNum + 1 To intFirstNum + intTotalNum - 1
      varGB(X) = ((intWins(intFirstNum) - intWins(X)) / 2) + ((intLosses(X) - intLosses(intFirstNum)) / 2)
    Next X

    For X = 1 To intTotalNum - 1
      If varGB(X) = varGB(X + 1) Then 'Ok, tie found.  Figure out who won H2H
        ' iAway is 1 plus the number of later entries with the same varGB as X. The block of that
        ' length starting at X is treated as the tied group.
        iAway = 1
        For Y = X + 1 To intTotalNum
          If varGB(X) = varGB(Y) Then iAway = iAway + 1
        Next
        ' iTiePoints is cleared for each tied group so totals from an earlier group do not carry
        ' over.
        For Y = 1 To 50
          iTiePoints(Y) = 0
        Next Y

        ' For each tied team, schedule entries 43 through 112 are scanned. When it is home against
        ' another tied team its HomeScore is added; when it is the visitor, its VisitorScore.
        ' Example: A scored 70 and 65 against B while B scored 68 and 72 against A, so A has 135
        ' and B has 140.
        For Y = 1 To iAway
          'Get points for the tied teams from schedule
          For iCurrentGame = 43 To 112
            For iDate = 1 To ScheduleList(iCurrentGame).Count
              If ScheduleList(iCurrentGame).Item(iDate).Home = intTeamID(X + Y - 1) Then
                For Z = 1 To iAway
                  If Not Z = Y Then 'Different team
                    If ScheduleList(iCurrentGame).Item(iDate).Visitor = intTeamID(X + Z - 1) Then
                      iTiePoints(X + Y - 1) = iTiePoints(X + Y - 1) + ScheduleList(iCurrentGame).Item(iDate).HomeScore
                    End If
                  End If
                Next Z
              ElseIf ScheduleList(iCurrentGame).Item(iDate).Visitor = intTeamID(X + Y - 1) Then
                For Z = 1 To iAway
                  If Not Z = Y Then 'Different team
                    If ScheduleList(iCurrentGame).Item(iDate).Home = intTeamID(X + Z - 1) Then
                      iTiePoints(X + Y - 1) = iTiePoints(X + Y - 1) + ScheduleList(iCurrentGame).Item(iDate).VisitorScore
                    End If
                  End If
                Next Z
              End If
            Next iDate
          Next iCurrentGame
        Next Y

        ' Reorders the tied block by tie points, highest first. Each entry Y is compared with
        ' every earlier position Z in the block and swapped when it has more points. In the
        ' example, B (140) moves ahead of A (135).
        For Y = X To X + iAway - 1
          For Z = X To Y
            If iTiePoints(Y) > iTiePoints(Z) Then
              iTiePoints(50) = iTiePoints(Y)
              iTiePoints(Y) = iTiePoints(Z)
              iTiePoints(Z) = iTiePoints(50)
              varGB(50) = varGB(Y)
              varGB(Y) = varGB(Z)
              varGB(Z) = varGB(50)
              intWinPct(50) = intWinPct(Y)
              intWinPct(Y) = intWinPct(Z)
              intWinPct(Z) = intWinPct(50)
              intTeamID(50) = intTeamID(Y)
              intTeamID(Y) = intTeamID(Z)
              intTeamID(Z) = intTeamID(50)
              intLosses(50) = intLosses(Y)
              intLosses(Y) = intLosses(Z)
              intLosses(Z) = intLosses(50)
              intWins(50) = intWins(Y)
              intWins(Y) = intWins(Z)
              intWins(Z) = intWins(50)
            End If
          Next Z
        Next Y

        ' X moves to the block's last entry so Next X resumes after the tied group; VB lets the
        ' loop variable change inside For.
        X = X + iAway - 1
      End If
    Next X

    'Redo gb
    varGB(intFirstNum) = 0
    ' varGB is recomputed from the final first entry, leaving the games-behind values that match
    ' the final order.
    For X = intFirstNum + 1 To intFirstNum + intTotalNum - 1
      varGB(X) = ((intWins(intFirstNum) - intWins(X)) / 2) + ((intLosses(X) - intLosses(intFirstNum)) / 2)
    Next X


  End Sub
End Class
