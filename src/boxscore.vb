' Shows the box score page for one basketball game and answers the page's follow-up requests.
' OnLoadStart records which page the user came from and which game to show. OnLoadEnd then locates
' that game in ScheduleList through FindGame and fills the host elements by id: the score banner,
' the player-of-the-game panel, the summary line, and four stat tables (visitor starters and
' bench, home starters and bench) with team totals and shooting percentages. returnCharts,
' loadGameLog and loadGoBack take the page's JSON object and rely on state OnLoadEnd leaves
' behind: the global gameLoc1/gameLoc2, BoxCameFrom and the sGameLog field.
Imports ElectricUI

Public Class boxscore
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Visitor primary color as an HTML color string, built in OnLoadEnd and used as the background
    ''' of the visitor banner columns.
    ''' </summary>
    Private sColorA As String
    ''' <summary>
    ''' Home primary color as an HTML color string, used the same way for the home banner columns.
    ''' </summary>
    Private sColorH As String
    ''' <summary>
    ''' Color of the player of the game's team in this game, used for the stat labels in that panel.
    ''' </summary>
    Private sColorPOG As String
    ''' <summary>
    ''' Full path of this game's log file, set in OnLoadEnd and later opened by loadGameLog. It is
    ''' empty until OnLoadEnd has run on this instance.
    ''' </summary>
    Private sGameLog As String

    ''' <summary>
    ''' Runs before the page content is built. It only sets globals that OnLoadEnd and loadGoBack
    ''' read later.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Must run before sActiveForm is overwritten below; otherwise the "back" target would
        ' always be this page.
        BoxCameFrom = sActiveForm
        ' A NameValueCollection returns Nothing for a missing key, so opening the page without a
        ' boxscoreID keeps whatever game was already selected.
        g_SelectedBox = If(queryStringParams("boxscoreID"), g_SelectedBox) ' boxscore-link: boxscore.html?boxscoreID=n
        sActiveForm = "BoxScore"
        UseCardOrder = False 'This is for the Player Card
    End Sub

    ''' <summary>
    ''' No work is needed when the script context is created; the page's requests are served by the
    ''' public functions further down.
    ''' </summary>
    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)

    End Sub

    ''' <summary>
    ''' Builds the whole page in one pass. The header and banner come first, then starters and bench
    ''' are sorted into slots, then the four tables are written with running team totals.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)

        Dim sTopper As String
        Dim sMiddle As String
        Dim sBottomer As String


        Dim X As Integer
        Dim Y As Integer

        ' Slots 1 to 5 hold the five starters in display order and slots 6 to 15 hold bench
        ' players. Slot 0 is never used, and a value of 0 in any slot means empty.
        Dim Starters(0 To 15) As Integer  'Team 2 (Home) players
        Dim Starters2(0 To 15) As Integer   'Team 1 (Visitor) players
        ' Each bench minute count sits at the same index as its player in Starters, so the sort
        ' below can keep each pair together.
        Dim TimePlayed(0 To 15) As Integer 'Team 2 (Home) bench minutes
        Dim TimePlayed2(0 To 15) As Integer 'Team 1 (Visitor) bench minutes

        ' Next free bench slot for each side. Both start at 6, so each side has room for ten bench
        ' players (slots 6 to 15).
        Dim Starter1 As Integer = 6
        Dim Starter2 As Integer = 6
        Dim PlayedGame As Boolean
        Dim TempTime As Integer


        Dim sPOGJersey As String

        ' These totals start at 0 and grow only by the rows actually printed. Bench players shown
        ' as DNP add nothing.
        Dim iVisitorFGM_Team As Integer
        Dim iVisitorFGA_Team As Integer
        Dim iVisitorFG3PM_Team As Integer
        Dim iVisitorFG3PA_Team As Integer
        Dim iVisitorFTM_Team As Integer
        Dim iVisitorFTA_Team As Integer
        Dim iVisitorORebs_Team As Integer
        Dim iVisitorDRebs_Team As Integer
        Dim iVisitorAssists_Team As Integer
        Dim iVisitorSteals_Team As Integer
        Dim iVisitorBlocks_Team As Integer
        Dim iVisitorTurnovers_Team As Integer
        Dim iVisitorFouls_Team As Integer
        Dim iVisitorPoints_Team As Integer
        Dim iHomeFGM_Team As Integer
        Dim iHomeFGA_Team As Integer
        Dim iHomeFG3PM_Team As Integer
        Dim iHomeFG3PA_Team As Integer
        Dim iHomeFTM_Team As Integer
        Dim iHomeFTA_Team As Integer
        Dim iHomeORebs_Team As Integer
        Dim iHomeDRebs_Team As Integer
        Dim iHomeAssists_Team As Integer
        Dim iHomeSteals_Team As Integer
        Dim iHomeBlocks_Team As Integer
        Dim iHomeTurnovers_Team As Integer
        Dim iHomeFouls_Team As Integer
        Dim iHomePoints_Team As Integer
        Dim sHomeFGP As String
        Dim sHome3PP As String
        Dim sHomeFTP As String
        Dim sVisitorFGP As String
        Dim sVisitor3PP As String
        Dim sVisitorFTP As String

        Dim sPlayer As String
        Dim sPM As String
        Dim sHeader As String
        Dim sHome As String
        Dim sAway As String


        ' Reads the game at gameLoc1/gameLoc2: cleared here, so the linked game (g_SelectedBox) is
        ' looked up again.
        gameLoc1 = 0 : gameLoc2 = 0 : FindGame()
        ' Everything up to End With reads the schedule entry that FindGame located.
        With ScheduleList(gameLoc1).Item(gameLoc2)

            ' The schedule day index plus the fixed offset 196 is passed to both ConvertFullDate
            ' and ConvertLogDate in this file. All these calls must use the same offset so that
            ' the shown date and the log file name agree.
            sHeader = ConvertFullDate(gameLoc1 + 196, False)

            ' A rank above 0 adds a prefix: for example, rank 3 gives "#3 " before the school
            ' name. Rank 0 or lower means the name is shown bare.
            If .HomeRank > 0 Then
                sHome = "#" & .HomeRank & " " & TeamList(.Home).GetSchoolName
            Else
                sHome = TeamList(.Home).GetSchoolName
            End If

            If .VisitorRank > 0 Then
                sAway = "#" & .VisitorRank & " " & TeamList(.Visitor).GetSchoolName
            Else
                sAway = TeamList(.Visitor).GetSchoolName
            End If

            ' The header reads "date - visitor @ home", with the visitor listed first.
            sHeader = sHeader & " - " & sAway & " @ " & sHome

            webui.html("#awayteam", "<img src=disk://graphics/logos/" & TeamList(.Visitor).GetLogoPath & " width=20px height=20px><b> " & sAway & " " & TeamList(.Visitor).GetMascotName & "</b>")
            webui.html("#hometeam", "<img src=disk://graphics/logos/" & TeamList(.Home).GetLogoPath & " width=20px height=20px><b> " & sHome & " " & TeamList(.Home).GetMascotName & "</b>")

            ' FromOle turns the stored OLE color integer into a Color, and ToHtml renders it. For
            ' a color that matches a named color, ToHtml returns the name (for example "Black")
            ' instead of a hex code; returnCharts checks for that case.
            sColorA = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(.Visitor).PrimeColor))
            sColorH = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(.Home).PrimeColor))

            webui.setCenterWindowRegion(sHeader)
            sMiddle = GetToday()
            webui.setRightWindowRegion(sMiddle)

            Dim sVisitorOT As String
            Dim sHomeOT As String

            ' VisitorOT holds the cumulative score after overtime, so the OT column is the
            ' difference from the second-half total. For example, H2 70 and OT 78 give 8. A value
            ' of 0 means the game had no overtime and shows "-".
            If .VisitorOT = 0 Then
                sVisitorOT = "-"
            Else
                sVisitorOT = .VisitorOT - .VisitorH2
            End If

            If .HomeOT = 0 Then
                sHomeOT = "-"
            Else
                sHomeOT = .HomeOT - .HomeH2
            End If

            Dim VLog As Boolean

            VLog = False

            ' The log file name combines the save folder, the converted game date and both team
            ' abbreviations, visitor first. It must match the name under which the log was
            ' written, or the link is never offered.
            sGameLog = My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\gamelogs\" & ConvertLogDate(gameLoc1 + 196) & "_" & TeamList(.Visitor).GetTeamAbbrev & "_" & TeamList(.Home).GetTeamAbbrev & ".html"

            ' VLog decides only whether the "View Game Log" link appears. The path in sGameLog is
            ' stored either way.
            If fileExists(sGameLog) Then
                VLog = True
            End If

            ' The banner is five side-by-side columns in a fixed order: visitor logo, visitor name
            ' and score, the center line score with buttons, home name and score, and home logo.
            sTopper = "<div class='ui column' style='width:300px; background-color:" & sColorA & "; padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
            sTopper = sTopper & "<div style='overflow:hidden; position:relative; width:300px; height:172px'>"
            ' The logo is shifted up 64px inside a 172px-high box with overflow hidden, so only a
            ' cropped band of the image shows.
            sTopper = sTopper & "<img style='position:absolute; left:0px; top:-64px' src=disk://graphics/logos/" & TeamList(.Visitor).GetLogoPath & ">"
            sTopper = sTopper & "</div>"
            sTopper = sTopper & "</div>"


            sTopper = sTopper & "<div class='ui column' style='width:340px; background-color:" & sColorA & "'>"
            sTopper = sTopper & "<br><br><div align='right'><font size='5' color='white'>" & sAway & " " & TeamList(.Visitor).GetMascotName & "</font><br><br><font size='10' color='white' face='League Spartan'>" & .VisitorScore & "</font></div>"
            sTopper = sTopper & "</div>"


            sTopper = sTopper & "<div class='ui column' style='width:440px'>"
            sTopper = sTopper & "<div class='ui column' style='color:white' align='center'>"
            ' The element id 'viewgamelog' exists only when the log file was found. Without the
            ' file, the label has an empty id and plain text.
            If VLog Then
                sTopper = sTopper & "<label id='viewgamelog'>Final Score &nbsp;&nbsp; - &nbsp;&nbsp; <u>View Game Log</u></label>"
            Else
                sTopper = sTopper & "<label id= ''>Final Score</label>"
            End If
            sTopper = sTopper & "</div>"
            ' The line score is a seven-column grid: an empty spacer, team abbreviations, 1st
            ' half, 2nd half, OT, final, and another empty spacer. Each cell stacks a header, the
            ' visitor value and the home value with <br>.
            sTopper = sTopper & "<div class='ui seven column grid' style='padding-top:20px; color:white'>"
            sTopper = sTopper & "<div class='ui column'>"
            sTopper = sTopper & "</div>"
            sTopper = sTopper & "<div class='ui column'>"
            sTopper = sTopper & "<font size='2' face='League Spartan'> <br>" & UCase(TeamList(.Visitor).GetTeamAbbrev) & "<br>" & UCase(TeamList(.Home).GetTeamAbbrev) & "</font>"
            sTopper = sTopper & "</div>"
            sTopper = sTopper & "<div class='ui column' align='center'>"
            sTopper = sTopper & "<font size='2' face='League Spartan'>1<br>" & .VisitorH1 & "<br>" & .HomeH1 & "</font>"
            sTopper = sTopper & "</div>"
            sTopper = sTopper & "<div class='ui column' align='center'>"
            ' HomeH1/HomeH2 and VisitorH1/VisitorH2 are cumulative, so second-half points are H2
            ' minus H1. For example, H1 35 and H2 70 give 35.
            sTopper = sTopper & "<font size='2' face='League Spartan'>2<br>" & .VisitorH2 - .VisitorH1 & "<br>" & .HomeH2 - .HomeH1 & "</font>"
            sTopper = sTopper & "</div>"
            sTopper = sTopper & "<div class='ui column' align='center'>"
            sTopper = sTopper & "<font size='2' face='League Spartan'>OT<br>" & sVisitorOT & "<br>" & sHomeOT & "</font>"
            sTopper = sTopper & "</div>"
            sTopper = sTopper & "<div class='ui column' align='center'>"
            sTopper = sTopper & "<font size='2' face='League Spartan'>F<br>" & .VisitorScore & "<br>" & .HomeScore & "</font>"
            sTopper = sTopper & "</div>"
            sTopper = sTopper & "<div class='ui column'>"
            sTopper = sTopper & "</div>"
            sTopper = sTopper & "</div>"
            sTopper = sTopper & "<div class='ui two column grid' style='margin-top:-5px'>"
            sTopper = sTopper & "<div class='ui column'>"
            ' The ids btngamechart and btngoback are what the page uses to reach the chart and
            ' back actions.
            sTopper = sTopper & "<center><button class='ui ddscb-blue labeled icon tiny button' id='btngamechart'><i class='chart line icon'></i>View Game Chart</button></center>"
            sTopper = sTopper & "</div>"
            sTopper = sTopper & "<div class='ui column'>"

            ' The button text must stay in step with the branches in loadGoBack, which pick the
            ' page from the same BoxCameFrom values.
            If BoxCameFrom = "TeamSchedule" Then
                sTopper = sTopper & "<center><button class='ui red labeled icon tiny button' id='btngoback'><i class='angle double left icon'></i>Back To Schedule</button></center>"
            ElseIf BoxCameFrom = "DaySchedule" Then
                sTopper = sTopper & "<center><button class='ui red labeled icon tiny button' id='btngoback'><i class='angle double left icon'></i>Back To Games</button></center>"
            Else
                sTopper = sTopper & "<center><button class='ui red labeled icon tiny button' id='btngoback'><i class='angle double left icon'></i>Back To Dashboard</button></center>"
            End If

            sTopper = sTopper & "</div>"
            sTopper = sTopper & "</div>"

            sTopper = sTopper & "</div>"




            sTopper = sTopper & "<div class='ui column' style='width:340px; background-color:" & sColorH & "'>"
            sTopper = sTopper & "<br><br><div align='left'><font size='5' color='white'>" & sHome & " " & TeamList(.Home).GetMascotName & "</font><br><br><font size='10' color='white' face='League Spartan'>" & .HomeScore & "</font></div>"
            sTopper = sTopper & "</div>"

            sTopper = sTopper & "<div class='ui column' style='width:300px; background-color:" & sColorH & ";  padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
            sTopper = sTopper & "<div style='overflow:hidden; position:relative; width:300px; height:172px'>"
            sTopper = sTopper & "<img style='position:absolute; left:0px; top:-64px' src=disk://graphics/logos/" & TeamList(.Home).GetLogoPath & ">"
            sTopper = sTopper & "</div>"
            sTopper = sTopper & "</div>"

            ' The third argument of webui.html is False when a block is written fresh and True
            ' when rows are appended after an earlier write, as the table code below does.
            webui.html("#boxscorebanner", (sTopper), False)

            ' X is reused here as the PlayerList index of the player of the game. The bench loops
            ' later reuse it again as a plain counter.
            X = .POTG

            ' Photos from the "fac/" folder and the default photo get a team jersey overlay. This
            ' assumes GetPhoto has at least four characters. Any other photo gets no jersey, which
            ' leaves the overlay image's src empty.
            If PlayerList(X).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList(X).GetPhoto = "default.png" Then
                ' clsGameStatsList.Item(g_SelectedBox) is read here as this player's stat line for
                ' this game, so the jersey comes from the team he played for in this game.
                sPOGJersey = "disk://graphics/players/" & "jerseys/" & TeamList(PlayerList(X).clsGameStatsList.Item(g_SelectedBox).TeamID).GetLogoPath
            Else
                sPOGJersey = Nothing
            End If

            ' Same team lookup as the jersey, giving sColorPOG for the stat labels below.
            sColorPOG = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(PlayerList(X).clsGameStatsList.Item(g_SelectedBox).TeamID).PrimeColor))


            sBottomer = "<h2 style='color:#D5D6D7'>Player of the Game</h2>"
            sBottomer = sBottomer & "<div class='ui two column grid'>"
            sBottomer = sBottomer & "<div class='ui column' style='width:155px'>"
            sBottomer = sBottomer & "<div class='image' style='max-width:185px; max-height:135px;'>"
            sBottomer = sBottomer & "<div class='parent'>"
            sBottomer = sBottomer & "<div class='imgPhoto'>"
            sBottomer = sBottomer & "<image src='disk://graphics/players/" & PlayerList(X).GetPhoto & "' style='max-width:185px; max-height:135px';>"
            sBottomer = sBottomer & "</div>"
            sBottomer = sBottomer & "<div class='imgClothes'>"
            sBottomer = sBottomer & "<image src='" & sPOGJersey & "' style='max-width:185px; max-height:135px'>"
            sBottomer = sBottomer & "</div>"
            sBottomer = sBottomer & "</div>"
            sBottomer = sBottomer & "</div>"
            sBottomer = sBottomer & "</div>"

            sBottomer = sBottomer & "<div class='ui column' style='width:350px; color:#D5D6D7'>"
            sBottomer = sBottomer & "<font size='4'><b>" & PlayerList(X).GetFirstName & " " & PlayerList(X).GetLastName & "</b></font><br>"
            sBottomer = sBottomer & "<font size='3'>" & ConvertFullPosition(PlayerList(X).Position) & "</font><br><br>"
            sBottomer = sBottomer & "<b class='item'><div class='ui horizontal label' style='background-color:" & sColorPOG & "; color:white'>Points</div>" & PlayerList(X).clsGameStatsList.Item(g_SelectedBox).Points & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;"
            sBottomer = sBottomer & "<b class='item'><div class='ui horizontal label' style='background-color:" & sColorPOG & "; color:white'>Assists</div>" & PlayerList(X).clsGameStatsList.Item(g_SelectedBox).Assists & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;"
            ' Rebounds are computed as defensive plus offensive, the same way the REB column is
            ' built in the tables.
            sBottomer = sBottomer & "<b class='item'><div class='ui horizontal label' style='background-color:" & sColorPOG & "; color:white'>Rebounds</div>" & PlayerList(X).clsGameStatsList.Item(g_SelectedBox).DRebs + PlayerList(X).clsGameStatsList.Item(g_SelectedBox).ORebs & "</b><br><br>"
            sBottomer = sBottomer & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            sBottomer = sBottomer & "<b class='item'><div class='ui horizontal label' style='background-color:" & sColorPOG & "; color:white'>Blocks</div>" & PlayerList(X).clsGameStatsList.Item(g_SelectedBox).Blocks & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;"
            sBottomer = sBottomer & "<b class='item'><div class='ui horizontal label' style='background-color:" & sColorPOG & "; color:white'>Steals</div>" & PlayerList(X).clsGameStatsList.Item(g_SelectedBox).Steals & "</b>"
            sBottomer = sBottomer & "</div>"
            sBottomer = sBottomer & "</div>"

            ' A fixed-position, 10%-opacity team logo is drawn behind the panel. Its top and left
            ' offsets are absolute page pixels.
            sBottomer = sBottomer & "<div style='overflow:hidden; position:fixed; top:836px; left:335px; width:300px; height:170px'>"
            sBottomer = sBottomer & "<img style='position:absolute; opacity:0.1; left:0px; top:-65px' src=disk://graphics/logos/" & TeamList(PlayerList(X).clsGameStatsList.Item(g_SelectedBox).TeamID).GetLogoPath & ">"
            sBottomer = sBottomer & "</div>"


            webui.html("#playerofgame", (sBottomer), False)

            ' Tournament games show "Neutral Court" in place of the home team's arena. Otherwise
            ' both branches build the same summary line.
            If .Tournament = True Then
                sMiddle = "<b class='item'><div class='ui ddscb-blue horizontal label'>Date</div>" & ConvertFullDate(gameLoc1 + 196, False) & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & "<b class='item'><div class='ui ddscb-blue horizontal label'>Tournament Game</div>" & "Neutral Court" & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & "<b class='item'><div class='ui black horizontal label'>Lead Changes</div>" & .LeadChanges & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & "<b class='item'><div class='ui black horizontal label'>Times Tied</div>" & .Ties & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & "<b class='item'><div class='ui black horizontal label'>Largest Leads</div>" & TeamList(.Visitor).GetTeamAbbrev & " : " & .VisitorBiggestLead & " / " & TeamList(.Home).GetTeamAbbrev & " : " & .HomeBiggestLead & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            Else
                sMiddle = "<b class='item'><div class='ui ddscb-blue horizontal label'>Date</div>" & ConvertFullDate(gameLoc1 + 196, False) & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & "<b class='item'><div class='ui ddscb-blue horizontal label'>Location</div>" & TeamList(.Home).GetArena & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & "<b class='item'><div class='ui black horizontal label'>Lead Changes</div>" & .LeadChanges & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & "<b class='item'><div class='ui black horizontal label'>Times Tied</div>" & .Ties & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & "<b class='item'><div class='ui black horizontal label'>Largest Leads</div>" & TeamList(.Visitor).GetTeamAbbrev & " : " & .VisitorBiggestLead & " / " & TeamList(.Home).GetTeamAbbrev & " : " & .HomeBiggestLead & "</b>" & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            End If

            webui.html("#bottomline", (sMiddle), False)

        End With


        'Set starters and set Time Played to non-zero so it shows up in box score
        For X = 1 To 15
            ' Slots 1 to 15 are reset so that repeated loads of the page start empty. The -1
            ' minutes value sorts empty bench slots below any real player, including one with 0
            ' minutes.
            Starters(X) = 0
            Starters2(X) = 0
            TimePlayed(X) = -1
            TimePlayed2(X) = -1
        Next
        'Load starters
        For X = 1 To PlayerList.Count
            ' Scans every player to find who has a stat line for this game, then places each one
            ' on the home or visitor side.
            With PlayerList(X)
                PlayedGame = False
                For Y = 1 To .clsGameStatsList.Count
                    If .clsGameStatsList.Item(Y).GetGameID = g_SelectedBox Then
                        PlayedGame = True
                        ' Setting Y to the count makes the For loop end after this pass, so the
                        ' search stops at the first matching game.
                        Y = .clsGameStatsList.Count
                    End If
                Next
                If PlayedGame = True Then
                    ' The side is chosen by comparing the player's team in this game with the
                    ' scheduled home and visitor ids. A player matching neither is skipped.
                    If PlayerList(X).clsGameStatsList.Item(g_SelectedBox).TeamID = ScheduleList(gameLoc1).Item(gameLoc2).Home Then
                        ' Starting positions are mapped to display slots: position 4 goes to slot
                        ' 1, 3 to slot 2, 5 to slot 3, 1 to slot 4 and 2 to slot 5. The starters
                        ' table therefore lists them in the order 4, 3, 5, 1, 2. If two players
                        ' share a position, the later one in PlayerList wins the slot.
                        If PlayerList(X).clsGameStatsList.Item(g_SelectedBox).StartingPosition = 1 Then
                            Starters(4) = X
                        ElseIf PlayerList(X).clsGameStatsList.Item(g_SelectedBox).StartingPosition = 2 Then
                            Starters(5) = X
                        ElseIf PlayerList(X).clsGameStatsList.Item(g_SelectedBox).StartingPosition = 3 Then
                            Starters(2) = X
                        ElseIf PlayerList(X).clsGameStatsList.Item(g_SelectedBox).StartingPosition = 4 Then
                            Starters(1) = X
                        ElseIf PlayerList(X).clsGameStatsList.Item(g_SelectedBox).StartingPosition = 5 Then
                            Starters(3) = X
                        Else
                            Starters(Starter1) = X
                            TimePlayed(Starter1) = PlayerList(X).clsGameStatsList.Item(g_SelectedBox).Minutes
                            Starter1 = Starter1 + 1
                        End If
                    ElseIf PlayerList(X).clsGameStatsList.Item(g_SelectedBox).TeamID = ScheduleList(gameLoc1).Item(gameLoc2).Visitor Then
                        If PlayerList(X).clsGameStatsList.Item(g_SelectedBox).StartingPosition = 1 Then
                            Starters2(4) = X
                        ElseIf PlayerList(X).clsGameStatsList.Item(g_SelectedBox).StartingPosition = 2 Then
                            Starters2(5) = X
                        ElseIf PlayerList(X).clsGameStatsList.Item(g_SelectedBox).StartingPosition = 3 Then
                            Starters2(2) = X
                        ElseIf PlayerList(X).clsGameStatsList.Item(g_SelectedBox).StartingPosition = 4 Then
                            Starters2(1) = X
                        ElseIf PlayerList(X).clsGameStatsList.Item(g_SelectedBox).StartingPosition = 5 Then
                            Starters2(3) = X
                        Else
                            Starters2(Starter2) = X
                            TimePlayed2(Starter2) = PlayerList(X).clsGameStatsList.Item(g_SelectedBox).Minutes
                            Starter2 = Starter2 + 1
                        End If
                    End If
                End If
            End With
        Next

        'Sort the bench players by minutes played
        For X = 6 To 15
            ' Bubble sort on slots 6 to 15, highest minutes first. Ten outer passes over nine
            ' adjacent pairs are enough for ten items. For example, minutes 12, -1, 20 in slots 6,
            ' 7, 8 end up as 20, 12, -1. The strict < leaves equal minutes in their original
            ' order.
            For Y = 6 To 14
                If TimePlayed(Y) < TimePlayed(Y + 1) Then
                    TempTime = TimePlayed(Y)
                    TimePlayed(Y) = TimePlayed(Y + 1)
                    TimePlayed(Y + 1) = TempTime
                    ' The player index is swapped along with the minutes so each bench player
                    ' stays paired with his own minutes.
                    TempTime = Starters(Y)
                    Starters(Y) = Starters(Y + 1)
                    Starters(Y + 1) = TempTime
                End If
                If TimePlayed2(Y) < TimePlayed2(Y + 1) Then
                    TempTime = TimePlayed2(Y)
                    TimePlayed2(Y) = TimePlayed2(Y + 1)
                    TimePlayed2(Y + 1) = TempTime
                    TempTime = Starters2(Y)
                    Starters2(Y) = Starters2(Y + 1)
                    Starters2(Y + 1) = TempTime
                End If
            Next
        Next

        'Make visitor starters grid
        webui.html("#awaysboxgrid", "<thead><tr align='right'>" &
                "<th><div class='bsleft'>STARTERS</div></th>" &
                "<th>MIN</th>" &
                "<th>FG</th>" &
                "<th>3PT</th>" &
                "<th>FT</th>" &
                "<th>OREB</th>" &
                "<th>DREB</th>" &
                "<th>REB</th>" &
                "<th>AST</th>" &
                "<th>STL</th>" &
                "<th>BLK</th>" &
                "<th>TO</th>" &
                "<th>PF</th>" &
                "<th>PTS</th>" &
                "<th>+/-</th>" &
                "</tr></thead>", False)
        ' Rows are appended after the header. The <tbody> and </tbody> are sent as separate
        ' appends around them.
        webui.html("#awaysboxgrid", "<tbody>", True)

        'Loads away team starters
        For X = 1 To 5
            ' The display name is the first initial plus the last name, for example "J. Smith",
            ' which requires a non-empty first name. Slots 1 to 5 are read without the empty-slot
            ' check the bench loop makes.
            sPlayer = PlayerList(Starters2(X)).GetFirstName.Substring(0, 1) & ". " & PlayerList(Starters2(X)).GetLastName
            With PlayerList(Starters2(X)).clsGameStatsList.Item(g_SelectedBox)
                ' Zero and positive values get an explicit "+", so 0 shows as "+0". Negative
                ' values already carry their own "-".
                If .PlusMinus >= 0 Then
                    sPM = "+" & .PlusMinus
                Else
                    sPM = .PlusMinus
                End If
                ' The cell order must match the fifteen header columns above. The player-link
                ' anchor carries the playerID attribute the page uses to open that player.
                webui.html("#awaysboxgrid", "<tr align='right'>" &
                    "<td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayer & "</a></div></td>" &
                    "<td>" & .Minutes & "</td>" &
                    "<td>" & .FGM & "-" & .FGA & "</td>" &
                    "<td>" & .FG3PM & "-" & .FG3PA & "</td>" &
                    "<td>" & .FTM & "-" & .FTA & "</td>" &
                    "<td>" & .ORebs & "</td>" &
                    "<td>" & .DRebs & "</td>" &
                    "<td>" & .ORebs + .DRebs & "</td>" &
                    "<td>" & .Assists & "</td>" &
                    "<td>" & .Steals & "</td>" &
                    "<td>" & .Blocks & "</td>" &
                    "<td>" & .Turnovers & "</td>" &
                    "<td>" & .Fouls & "</td>" &
                    "<td>" & .Points & "</td>" &
                    "<td>" & sPM & "</td>" &
                    "</tr>", True)
                ' Every starter row adds to the team totals regardless of minutes.
                iVisitorFGM_Team += .FGM
                iVisitorFGA_Team += .FGA
                iVisitorFG3PM_Team += .FG3PM
                iVisitorFG3PA_Team += .FG3PA
                iVisitorFTM_Team += .FTM
                iVisitorFTA_Team += .FTA
                iVisitorORebs_Team += .ORebs
                iVisitorDRebs_Team += .DRebs
                iVisitorAssists_Team += .Assists
                iVisitorFouls_Team += .Fouls
                iVisitorSteals_Team += .Steals
                iVisitorTurnovers_Team += .Turnovers
                iVisitorBlocks_Team += .Blocks
                iVisitorPoints_Team += .Points
            End With
        Next

        webui.html("#awaysboxgrid", "</tbody>", True)

        'Make visitor bench grid
        webui.html("#awaybboxgrid", "<thead><tr align='right'>" &
                "<th><div class='bsleft'>BENCH</div></th>" &
                "<th>MIN</th>" &
                "<th>FG</th>" &
                "<th>3PT</th>" &
                "<th>FT</th>" &
                "<th>OREB</th>" &
                "<th>DREB</th>" &
                "<th>REB</th>" &
                "<th>AST</th>" &
                "<th>STL</th>" &
                "<th>BLK</th>" &
                "<th>TO</th>" &
                "<th>PF</th>" &
                "<th>PTS</th>" &
                "<th>+/-</th>" &
                "</tr></thead>", False)
        webui.html("#awaybboxgrid", "<tbody>", True)
        For X = 6 To 15
            ' A 0 marks an unfilled bench slot, and such slots are skipped. After the sort they
            ' all sit at the end.
            If Starters2(X) > 0 Then
                sPlayer = PlayerList(Starters2(X)).GetFirstName.Substring(0, 1) & ". " & PlayerList(Starters2(X)).GetLastName
                With PlayerList(Starters2(X)).clsGameStatsList.Item(g_SelectedBox)
                    ' Only bench players with minutes get a full row and count toward the totals.
                    ' Players with 0 minutes get a single "DNP - Coach's Decision" cell spanning
                    ' the remaining columns.
                    If .Minutes > 0 Then
                        If .PlusMinus >= 0 Then
                            sPM = "+" & .PlusMinus
                        Else
                            sPM = .PlusMinus
                        End If
                        webui.html("#awaybboxgrid", "<tr align='right'>" &
                        "<td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayer & "</a></div></td>" &
                        "<td>" & .Minutes & "</td>" &
                        "<td>" & .FGM & "-" & .FGA & "</td>" &
                         "<td>" & .FG3PM & "-" & .FG3PA & "</td>" &
                        "<td>" & .FTM & "-" & .FTA & "</td>" &
                        "<td>" & .ORebs & "</td>" &
                        "<td>" & .DRebs & "</td>" &
                        "<td>" & .ORebs + .DRebs & "</td>" &
                        "<td>" & .Assists & "</td>" &
                        "<td>" & .Steals & "</td>" &
                        "<td>" & .Blocks & "</td>" &
                        "<td>" & .Turnovers & "</td>" &
                        "<td>" & .Fouls & "</td>" &
                        "<td>" & .Points & "</td>" &
                        "<td>" & sPM & "</td>" &
                        "</tr>", True)
                        iVisitorFGM_Team += .FGM
                        iVisitorFGA_Team += .FGA
                        iVisitorFG3PM_Team += .FG3PM
                        iVisitorFG3PA_Team += .FG3PA
                        iVisitorFTM_Team += .FTM
                        iVisitorFTA_Team += .FTA
                        iVisitorORebs_Team += .ORebs
                        iVisitorDRebs_Team += .DRebs
                        iVisitorAssists_Team += .Assists
                        iVisitorFouls_Team += .Fouls
                        iVisitorSteals_Team += .Steals
                        iVisitorTurnovers_Team += .Turnovers
                        iVisitorBlocks_Team += .Blocks
                        iVisitorPoints_Team += .Points
                    Else
                        webui.html("#awaybboxgrid", "<tr align='center'>" &
                        "<td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayer & "</a></div></td>" &
                        "<td colspan='14'>DNP - Coach's Decision</td>" &
                        "</tr>", True)
                    End If
                End With


            End If
        Next
        ' The TEAM row sits at the bottom of the bench table but sums the starters too, because
        ' the same accumulators ran through both loops. The MIN and +/- cells are left blank.
        webui.html("#awaybboxgrid", "<tr style='font-weight:bold' align='right'>" &
                "<td><div class='bsleft'>TEAM</div></td>" &
                "<td></td>" &
                "<td>" & iVisitorFGM_Team & "-" & iVisitorFGA_Team & "</td>" &
                "<td>" & iVisitorFG3PM_Team & "-" & iVisitorFG3PA_Team & "</td>" &
                "<td>" & iVisitorFTM_Team & "-" & iVisitorFTA_Team & "</td>" &
                "<td>" & iVisitorORebs_Team & "</td>" &
                "<td>" & iVisitorDRebs_Team & "</td>" &
                "<td>" & iVisitorORebs_Team + iVisitorDRebs_Team & "</td>" &
                "<td>" & iVisitorAssists_Team & "</td>" &
                "<td>" & iVisitorSteals_Team & "</td>" &
                "<td>" & iVisitorBlocks_Team & "</td>" &
                "<td>" & iVisitorTurnovers_Team & "</td>" &
                "<td>" & iVisitorFouls_Team & "</td>" &
                "<td>" & iVisitorPoints_Team & "</td>" &
                "<td>" & "</td>" &
                "</tr>", True)
        'Load Visitor Field Goals, 3 Point, and Free Throw Percentages
        If iVisitorFGA_Team = 0 Then
            ' No attempts shows "-" instead of dividing by zero.
            sVisitorFGP = "-"
        Else
            ' Integer / Integer gives a Double here, and the "00.0" format pads to two digits
            ' before the point and rounds to one after. For example, 27 of 60 gives "45.0%", 5 of
            ' 9 gives "55.6%", 1 of 20 gives "05.0%" and 10 of 10 gives "100.0%".
            sVisitorFGP = Format((iVisitorFGM_Team / iVisitorFGA_Team) * 100, "00.0") & "%"
        End If

        If iVisitorFG3PA_Team = 0 Then
            sVisitor3PP = "-"
        Else
            sVisitor3PP = Format((iVisitorFG3PM_Team / iVisitorFG3PA_Team) * 100, "00.0") & "%"
        End If

        If iVisitorFTA_Team = 0 Then
            sVisitorFTP = "-"
        Else
            sVisitorFTP = Format((iVisitorFTM_Team / iVisitorFTA_Team) * 100, "00.0") & "%"
        End If
        ' The percentages row lines up under the FG, 3PT and FT columns, so it needs the same two
        ' leading empty cells as the TEAM row.
        webui.html("#awaybboxgrid", "<tr style='font-weight:bold' align='right'>" &
                "<td></td>" &
                "<td></td>" &
                "<td>" & sVisitorFGP & "</td>" &
                "<td>" & sVisitor3PP & "</td>" &
                "<td>" & sVisitorFTP & "</td>" &
                "<td colspan='11'>" & "</td>" &
                "</tr>", True)
        webui.html("#awaybboxgrid", "</tbody>", True)

        'Load home starters
        webui.html("#homesboxgrid", "<thead><tr align='right'>" &
                "<th><div class='bsleft'>STARTERS</div></th>" &
                "<th>MIN</th>" &
                "<th>FG</th>" &
                "<th>3PT</th>" &
                "<th>FT</th>" &
                "<th>OREB</th>" &
                "<th>DREB</th>" &
                "<th>REB</th>" &
                "<th>AST</th>" &
                "<th>STL</th>" &
                "<th>BLK</th>" &
                "<th>TO</th>" &
                "<th>PF</th>" &
                "<th>PTS</th>" &
                "<th>+/-</th>" &
                "</tr></thead>", False)
        webui.html("#homesboxgrid", "<tbody>", True)
        ' The home starters table is built exactly like the visitor one, reading the Starters
        ' array.
        For X = 1 To 5
            sPlayer = PlayerList(Starters(X)).GetFirstName.Substring(0, 1) & ". " & PlayerList(Starters(X)).GetLastName
            With PlayerList(Starters(X)).clsGameStatsList.Item(g_SelectedBox)
                If .PlusMinus >= 0 Then
                    sPM = "+" & .PlusMinus
                Else
                    sPM = .PlusMinus
                End If
                webui.html("#homesboxgrid", "<tr align='right'>" &
                      "<td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayer & "</a></div></td>" &
                      "<td>" & .Minutes & "</td>" &
                      "<td>" & .FGM & "-" & .FGA & "</td>" &
                      "<td>" & .FG3PM & "-" & .FG3PA & "</td>" &
                      "<td>" & .FTM & "-" & .FTA & "</td>" &
                      "<td>" & .ORebs & "</td>" &
                      "<td>" & .DRebs & "</td>" &
                      "<td>" & .ORebs + .DRebs & "</td>" &
                      "<td>" & .Assists & "</td>" &
                      "<td>" & .Steals & "</td>" &
                      "<td>" & .Blocks & "</td>" &
                      "<td>" & .Turnovers & "</td>" &
                      "<td>" & .Fouls & "</td>" &
                      "<td>" & .Points & "</td>" &
                      "<td>" & sPM & "</td>" &
                      "</tr>", True)
                ' The home totals follow the same rule as the visitor's: every starter counts.
                iHomeFGM_Team += .FGM
                iHomeFGA_Team += .FGA
                iHomeFG3PM_Team += .FG3PM
                iHomeFG3PA_Team += .FG3PA
                iHomeFTM_Team += .FTM
                iHomeFTA_Team += .FTA
                iHomeORebs_Team += .ORebs
                iHomeDRebs_Team += .DRebs
                iHomeAssists_Team += .Assists
                iHomeFouls_Team += .Fouls
                iHomeSteals_Team += .Steals
                iHomeTurnovers_Team += .Turnovers
                iHomeBlocks_Team += .Blocks
                iHomePoints_Team += .Points
            End With
        Next

        webui.html("#homesboxgrid", "</tbody>", True)

        'Make home bench grid
        webui.html("#homebboxgrid", "<thead><tr align='right'>" &
                "<th><div class='bsleft'>BENCH</div></th>" &
                "<th>MIN</th>" &
                "<th>FG</th>" &
                "<th>3PT</th>" &
                "<th>FT</th>" &
                "<th>OREB</th>" &
                "<th>DREB</th>" &
                "<th>REB</th>" &
                "<th>AST</th>" &
                "<th>STL</th>" &
                "<th>BLK</th>" &
                "<th>TO</th>" &
                "<th>PF</th>" &
                "<th>PTS</th>" &
                "<th>+/-</th>" &
                "</tr></thead>", False)
        webui.html("#homebboxgrid", "<tbody>", True)

        For X = 6 To 15
            ' The home bench uses the same empty-slot and zero-minutes rules as the visitor bench.
            If Starters(X) > 0 Then
                sPlayer = PlayerList(Starters(X)).GetFirstName.Substring(0, 1) & ". " & PlayerList(Starters(X)).GetLastName
                With PlayerList(Starters(X)).clsGameStatsList.Item(g_SelectedBox)
                    If .Minutes > 0 Then
                        If .PlusMinus >= 0 Then
                            sPM = "+" & .PlusMinus
                        Else
                            sPM = .PlusMinus
                        End If
                        webui.html("#homebboxgrid", "<tr align='right'>" &
                            "<td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayer & "</a></div></td>" &
                            "<td>" & .Minutes & "</td>" &
                            "<td>" & .FGM & "-" & .FGA & "</td>" &
                            "<td>" & .FG3PM & "-" & .FG3PA & "</td>" &
                            "<td>" & .FTM & "-" & .FTA & "</td>" &
                            "<td>" & .ORebs & "</td>" &
                            "<td>" & .DRebs & "</td>" &
                            "<td>" & .ORebs + .DRebs & "</td>" &
                            "<td>" & .Assists & "</td>" &
                            "<td>" & .Steals & "</td>" &
                            "<td>" & .Blocks & "</td>" &
                            "<td>" & .Turnovers & "</td>" &
                            "<td>" & .Fouls & "</td>" &
                            "<td>" & .Points & "</td>" &
                            "<td>" & sPM & "</td>" &
                            "</tr>", True)
                        ' Only bench players who played add to the home totals.
                        iHomeFGM_Team += .FGM
                        iHomeFGA_Team += .FGA
                        iHomeFG3PM_Team += .FG3PM
                        iHomeFG3PA_Team += .FG3PA
                        iHomeFTM_Team += .FTM
                        iHomeFTA_Team += .FTA
                        iHomeORebs_Team += .ORebs
                        iHomeDRebs_Team += .DRebs
                        iHomeAssists_Team += .Assists
                        iHomeFouls_Team += .Fouls
                        iHomeSteals_Team += .Steals
                        iHomeTurnovers_Team += .Turnovers
                        iHomeBlocks_Team += .Blocks
                        iHomePoints_Team += .Points
                    Else
                        webui.html("#homebboxgrid", "<tr align='center'>" &
                            "<td><div class='bsleft'><a playerID=" & .PlayerID & " class='player-link'>" & sPlayer & "</a></div></td>" &
                            "<td colspan='14'>DNP - Coach's Decision</td>" &
                            "</tr>", True)
                    End If
                End With

            End If
        Next
        ' The home TEAM row also combines starters and bench from the shared accumulators.
        webui.html("#homebboxgrid", "<tr style='font-weight:bold' align='right'>" &
                "<td><div class='bsleft'>TEAM</div></td>" &
                "<td></td>" &
                "<td>" & iHomeFGM_Team & "-" & iHomeFGA_Team & "</td>" &
                "<td>" & iHomeFG3PM_Team & "-" & iHomeFG3PA_Team & "</td>" &
                "<td>" & iHomeFTM_Team & "-" & iHomeFTA_Team & "</td>" &
                "<td>" & iHomeORebs_Team & "</td>" &
                "<td>" & iHomeDRebs_Team & "</td>" &
                "<td>" & iHomeORebs_Team + iHomeDRebs_Team & "</td>" &
                "<td>" & iHomeAssists_Team & "</td>" &
                "<td>" & iHomeSteals_Team & "</td>" &
                "<td>" & iHomeBlocks_Team & "</td>" &
                "<td>" & iHomeTurnovers_Team & "</td>" &
                "<td>" & iHomeFouls_Team & "</td>" &
                "<td>" & iHomePoints_Team & "</td>" &
                "<td>" & "</td>" &
                "</tr>", True)
        'Load Home Field Goals, 3 Point, and Free Throw Percentages
        If iHomeFGA_Team = 0 Then
            ' Home shooting percentages use the same zero-attempt guard and "00.0" format as the
            ' visitor's.
            sHomeFGP = "-"
        Else
            sHomeFGP = Format((iHomeFGM_Team / iHomeFGA_Team) * 100, "00.0") & "%"
        End If

        If iHomeFG3PA_Team = 0 Then
            sHome3PP = "-"
        Else
            sHome3PP = Format((iHomeFG3PM_Team / iHomeFG3PA_Team) * 100, "00.0") & "%"
        End If

        If iHomeFTA_Team = 0 Then
            sHomeFTP = "-"
        Else
            sHomeFTP = Format((iHomeFTM_Team / iHomeFTA_Team) * 100, "00.0") & "%"
        End If
        webui.html("#homebboxgrid", "<tr style='font-weight:bold' align='right'>" &
                "<td></td>" &
                "<td></td>" &
                "<td>" & sHomeFGP & "</td>" &
                "<td>" & sHome3PP & "</td>" &
                "<td>" & sHomeFTP & "</td>" &
                "<td colspan='11'>" & "</td>" &
                "</tr>", True)
        webui.html("#homebboxgrid", "</tbody>", True)

    End Sub

    ''' <summary>
    ''' No cleanup is needed; the page holds no open resources of its own.
    ''' </summary>
    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)

    End Sub

    ''' <summary>
    ''' The page never blocks leaving, because cancel is left unchanged.
    ''' </summary>
    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' A fixed background image is supplied for the custom page background interface.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>Finds the selected game (g_SelectedBox) in the schedule.</summary>
    Private Sub FindGame()
        Dim i As Integer
        Dim j As Integer
        Dim z As Integer

        ' The search runs only when both locations are 0. Otherwise the location found earlier is
        ' reused, which is why OnLoadEnd clears them before calling this.
        If gameLoc1 = 0 And gameLoc2 = 0 Then
            ' Schedule days 1 to 142 are scanned in order, with every game of each day checked
            ' against the selected game number.
            For i = 1 To 142
                z = ScheduleList(i).Count
                For j = 1 To z
                    If ScheduleList(i).Item(j).GameNo = g_SelectedBox Then
                        gameLoc1 = i
                        gameLoc2 = j
                        ' Pushing both loop counters to their last value ends both loops after the
                        ' current pass, so the first match is kept. If nothing matches, both
                        ' locations stay 0.
                        j = ScheduleList(i).Count
                        i = 142
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a dictionary for the game chart: team abbreviations, paint, second-chance and
    ''' fast-break points for each side, team colors, the scoring series, and a rounded axis
    ''' maximum. "team1" is always the visitor and "team2" the home team.
    ''' </summary>
    Public Function returnCharts(webui As ElectricUI.WebUI, jsonObj As Object) As Object

        Dim i As Integer
        Dim j As Integer
        Dim iMaxLength As Integer
        Dim iPeriod(10) As String
        Dim iNumber(2, 10) As Integer
        Dim iRecords As Integer

        Dim r As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        ' No reset comes first here, so this reuses the location OnLoadEnd left in
        ' gameLoc1/gameLoc2 and searches only if those are still 0.
        FindGame()

        With ScheduleList(gameLoc1).Item(gameLoc2)

            r.Add("team1", TeamList(.Visitor).GetTeamAbbrev)
            r.Add("team2", TeamList(.Home).GetTeamAbbrev)

            r.Add("team1pip", .VisitorPointsInPaint)
            r.Add("team2pip", .HomePointsInPaint)

            r.Add("team1scp", .VisitorSecondChancePoints)
            r.Add("team2scp", .HomeSecondChancePoints)

            r.Add("team1fbp", .VisitorFastBreakPoints)
            r.Add("team2fbp", .HomeFastBreakPoints)

            ' A color that ToHtml renders as the name "Black" is sent as "#333333" instead. Every
            ' other color is passed through as ToHtml gives it.
            If ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(.Visitor).PrimeColor)) = "Black" Then
                r.Add("team1color", "#333333")
            Else
                r.Add("team1color", ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(.Visitor).PrimeColor)))
            End If

            If ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(.Home).PrimeColor)) = "Black" Then
                r.Add("team2color", "#333333")
            Else
                r.Add("team2color", ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(.Home).PrimeColor)))
            End If

            ' Index 0 of both arrays is never written or read. Only positions 1 to 10 are cleared
            ' and used.
            For i = 1 To 10
                iPeriod(i) = ""
                For j = 1 To 2
                    iNumber(j, i) = 0
                Next
            Next

            iRecords = 0
            ' Only segments where GetHomeInc is above 0 are kept, and they are packed into
            ' positions 1 to iRecords. The visitor value is copied alongside even when it is 0.
            For i = 1 To 10
                If .GetHomeInc(i) > 0 Then
                    iRecords = iRecords + 1
                    iNumber(1, iRecords) = .GetVisitorInc(i)
                    iNumber(2, iRecords) = .GetHomeInc(i)
                End If
            Next

            ' Labels are tied to fixed positions in the packed list, not to the segment they came
            ' from. With 7 records, for example, only "1H" at 1 and "2H" at 5 reach the output,
            ' and "F" at 10 is dropped.
            iPeriod(1) = "1H"
            iPeriod(5) = "2H"
            iPeriod(10) = "F"


            ' Element 0 of each array is left unset (empty label, value 0), so every series starts
            ' with that leading point before the kept segments.
            Dim strArr(0 To iRecords) As String 'must be +1 for the array size
            Dim strData1(0 To iRecords) As Integer 'must be +1 for the array size
            Dim strData2(0 To iRecords) As Integer 'must be +1 for the array size
            For i = 1 To iRecords
                strArr(i) = iPeriod(i)
                strData1(i) = iNumber(1, i)
                strData2(i) = iNumber(2, i)
            Next
            'Output to JSON
            r.Add("xlabels", strArr)
            r.Add("xaway", strData1)
            r.Add("xhome", strData2)

            ' The axis is sized from the higher final score.
            If (.HomeScore > .VisitorScore) Then
                iMaxLength = .HomeScore
            Else
                iMaxLength = .VisitorScore
            End If

            ' The score is rounded up to the next step in 40, 50, 60, 70, 80, 90, 100, 120, 140.
            ' For example, 85 becomes 90, 101 becomes 120 and 35 becomes 40. A score above 140
            ' matches no branch and is sent unchanged.
            If iMaxLength > 120 And iMaxLength <= 140 Then
                iMaxLength = 140
            ElseIf iMaxLength > 100 And iMaxLength <= 120 Then
                iMaxLength = 120
            ElseIf iMaxLength > 90 And iMaxLength <= 100 Then
                iMaxLength = 100
            ElseIf iMaxLength > 80 And iMaxLength <= 90 Then
                iMaxLength = 90
            ElseIf iMaxLength > 70 And iMaxLength <= 80 Then
                iMaxLength = 80
            ElseIf iMaxLength > 60 And iMaxLength <= 70 Then
                iMaxLength = 70
            ElseIf iMaxLength > 50 And iMaxLength <= 60 Then
                iMaxLength = 60
            ElseIf iMaxLength > 40 And iMaxLength <= 50 Then
                iMaxLength = 50
            ElseIf iMaxLength <= 40 Then
                iMaxLength = 40
            End If

            r.Add("maxlength", iMaxLength)

        End With

        Return r
    End Function


    ''' <summary>
    ''' Opens the file at sGameLog with the program the shell associates with it. This relies on
    ''' OnLoadEnd having set the path on this instance, and nothing is returned to the page.
    ''' </summary>
    Public Function loadGameLog(webui As ElectricUI.WebUI, jsonObj As Object) As Object

        Process.Start(sGameLog)

        Return Nothing
    End Function

    ''' <summary>
    ''' Sends the user back to the page recorded in OnLoadStart, using the same three choices as the
    ''' back button's text. Any other or empty origin goes to the dashboard.
    ''' </summary>
    Public Function loadGoBack(webui As ElectricUI.WebUI, jsonObj As Object) As Object

        If BoxCameFrom = "TeamSchedule" Then
            webui.GoToPage("html/teamschedule.html")
        ElseIf BoxCameFrom = "DaySchedule" Then
            webui.GoToPage("html/dayschedule.html")
        Else
            webui.GoToPage("html/dashboard.html")
        End If

        Return Nothing
    End Function

End Class
