' Drives the recruiting screen. It paints the team's budget, scholarships, call-list count, roster
' breakdown and recruiting-stage badge, then answers page callbacks. Those callbacks load a
' filtered recruit table, open a per-recruit action panel, show scouting details, and change call
' lists, watch lists, scholarships and scheduled scouting actions. The team id in iTeam is
' resolved from the loaded coach in OnLoadEnd, loadRecruits and loadRecruitPlayer, and every
' action handler then reuses it. loadRecruitPlayer fills iCosts for the chosen recruit, so it must
' run before loadGameTape, loadLiveGame, loadHost or loadVisit charge the budget. Filter choices
' round-trip through returnItems and loadRecruits, stored in the League object or, for multiplayer
' leagues, in the RecruitSettings table of gamesettings.db.
Imports ElectricUI
Imports ElectricUI.HelperLib
Imports System.IO
Imports System.Drawing
Imports Steamworks
Imports System.Text
Imports QlmLicenseLib

''' <summary>
''' Page handler for the recruiting screen with its own background image. Its fields carry the
''' resolved team, the filtered recruit list, the recruit last picked and that recruit's action
''' costs from one callback to the next, so the handlers below depend on the order in which the page
''' calls them.
''' </summary>
Public Class recruiting
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Team whose recruiting is shown. It is 0 when no user is loaded, otherwise the coach's team
    ''' or League.TeamLoaded. It is reassigned by OnLoadEnd, loadRecruits and loadRecruitPlayer.
    ''' Every other handler reads the last value, so each one acts on whichever team was resolved
    ''' most recently.
    ''' </summary>
    Private iTeam As Integer
    ''' <summary>
    ''' Recruit ids chosen by loadRecruits, at indexes 1 to 1800; index 0 is not used. During
    ''' filtering a zero marks an entry that was dropped or a hole from the pool step. After
    ''' compaction the non-zero ids sit at the front in display order.
    ''' </summary>
    Private iPlayers(1800) As Integer
    ''' <summary>
    ''' Recruit id taken from the latest callback's iRecruit value. Each action handler overwrites
    ''' it before use, so it never carries meaning from one call to the next.
    ''' </summary>
    Private iSelectedPlayer As Integer
    ''' <summary>
    ''' Action costs in dollars at indexes 1 to 5, filled by loadRecruitPlayer for the recruit whose
    ''' panel was last opened. Index 2 is film, 3 is live scouting, 4 is hosting and 5 is a home
    ''' visit. The values stay zero until a panel has been built once, and they keep the last
    ''' recruit's figures until the next panel.
    ''' </summary>
    Private iCosts(5) As Integer
    ''' <summary>
    ''' Team primary colour as an HTML hex string. OnLoadEnd sets it and returnItems passes it to
    ''' the page. It keeps any earlier value when no team is loaded.
    ''' </summary>
    Private sColor As String

    ''' <summary>
    ''' Runs before the page content loads. It records the previous form name, marks this form
    ''' active and turns on UseCardOrder; loadRecruits later fills CardOrder with the ids it
    ''' displays.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        ' REQUIRED CODE FOR EVERY FORM -------------------------------------------
        sLastForm = sActiveForm
        sActiveForm = "Recruit"
        ' ------------------------------------------------------------------------

        UseCardOrder = True
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)

    End Sub

    ''' <summary>
    ''' Fills the static parts of the page once loading ends: the header, the budget, scholarship
    ''' and call-list labels, a roster and incoming-recruit summary, the date, the recruiting-stage
    ''' badge, the pool dropdown and the banner. With no team (iTeam = 0) the league logo is used
    ''' and the team labels are blanked. The team colour computed here is what returnItems later
    ''' sends to the page.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim jsonTokens As New List(Of Dictionary(Of String, Object))
        Dim sNav As String
        Dim sPhoto As String

        ' Team resolution shared with loadRecruits and loadRecruitPlayer. No user gives 0, a coach
        ' with a team gives that team, and a coach without one falls back to League.TeamLoaded.
        ' Changing this rule in one place and not the others would make handlers act on different
        ' teams.
        If UserLoaded = 0 Then
            iTeam = 0
        ElseIf CoachList.Item(UserLoaded).TeamID > 0 Then
            iTeam = CoachList.Item(UserLoaded).TeamID
        Else
            iTeam = League.TeamLoaded
        End If

        If iTeam > 0 Then
            ' PrimeColor is stored as an OLE colour integer. ColorTranslator.FromOle and then
            ' ToHtml turn it into a hex string that returnItems hands to the page.
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iTeam).PrimeColor))

            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & TeamList(iTeam).GetLogoPath & "> Recruit Players")
            ' The "0,000" pattern adds thousands separators, so 12500 shows as $12,500. It would
            ' also pad small amounts (750 would print as 0,750), which is why budgets under 1000
            ' are written as plain numbers. The same two-way split is repeated wherever an action
            ' handler refreshes the budget label.
            If TeamList.Item(iTeam).CurrentBudget >= 1000 Then
                webui.html("#labBudget", "$" & Format(TeamList.Item(iTeam).CurrentBudget, "0,000"), False)
            Else
                webui.html("#labBudget", "$" & TeamList.Item(iTeam).CurrentBudget, False)
            End If
            webui.html("#labScholarships", TeamList.Item(iTeam).ScholarshipsAvail, False)

            Dim i As Integer
            Dim x As Integer
            Dim j As Integer
            Dim y As String
            Dim iCheck As Integer
            Dim sCheck As String
            Dim iValue As Integer
            Dim k As Integer
            Dim iCoach As Integer
            Dim iAlert As Integer
            Dim iLow As Integer
            Dim sDetails As String
            Dim sResults As String
            Dim aThisKey As Dictionary(Of String, Object)
            Dim c As clsPlayer

            Dim showFA As Boolean

            Dim iCounter As Integer


            ' Counts the filled call-list slots by finding the first empty one. With slots 1 to 7
            ' filled, slot 8 is empty and iCounter becomes 7; it stays 50 when no slot is empty.
            ' The count relies on the list being packed from slot 1, which loadRemoveBoth keeps
            ' true by shifting entries left.
            iCounter = 50
            For i = 1 To 50
                If TeamList.Item(iTeam).GetCallList(i) = 0 Then
                    iCounter = i - 1
                    ' Setting the counter to its upper bound ends the loop after this pass. The
                    ' same early-exit idiom is used in many loops below.
                    i = 50
                End If
            Next i
            webui.html("#labCalls", iCounter & "/50", False)

            ' GetMinTestScore(iTeam) is the school's minimum SAT. The same value gates the offer
            ' button in loadRecruitPlayer and sets the GPA floor of availability filter 3 in
            ' loadRecruits.
            y = "<p>Your school's <u>minimum SAT score is <b>" & GetMinTestScore(iTeam) & "</b></u>. Be sure you are recruiting players who may hit that mark.</p>"
            y = y & "<h3>Current Team Breakdown</h3>"
            ' Groups the roster by position. The outer loop walks positions 1 to 5 and the inner
            ' loop scans every current player, emitting those whose Position matches, so each
            ' position's labels appear together followed by a blank line. A player whose position
            ' lies outside 1 to 5 is never printed.
            For i = 1 To 5
                For x = 1 To TeamList.Item(iTeam).NumPlayers
                    c = PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(x))
                    If c.Position = i Then
                        ' Label colour follows the loop position i: red, orange, green, blue and
                        ' violet for 1 to 5. Players with Experience of 4 or more are grey
                        ' instead. Players without a scholarship get the same label with a white
                        ' walking icon in front, so both branches must be kept in step when the
                        ' label format changes.
                        If c.Scholarship = True Then
                            If c.Experience >= 4 Then
                                y = y & "<div class='ui grey label'>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                            Else
                                If i = 1 Then
                                    y = y & "<div class='ui red label'>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                                ElseIf i = 2 Then
                                    y = y & "<div class='ui orange label'>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                                ElseIf i = 3 Then
                                    y = y & "<div class='ui green label'>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                                ElseIf i = 4 Then
                                    y = y & "<div class='ui blue label'>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                                ElseIf i = 5 Then
                                    y = y & "<div class='ui violet label'>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                                End If
                            End If
                        Else
                            If c.Experience >= 4 Then
                                y = y & "<div class='ui grey label'><i class='walking icon' style='color:white'></i>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                            Else
                                If i = 1 Then
                                    y = y & "<div class='ui red label'><i class='walking icon' style='color:white'></i>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                                ElseIf i = 2 Then
                                    y = y & "<div class='ui orange label'><i class='walking icon' style='color:white'></i>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                                ElseIf i = 3 Then
                                    y = y & "<div class='ui green label'><i class='walking icon' style='color:white'></i>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                                ElseIf i = 4 Then
                                    y = y & "<div class='ui blue label'><i class='walking icon' style='color:white'></i>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                                ElseIf i = 5 Then
                                    y = y & "<div class='ui violet label'><i class='walking icon' style='color:white'></i>" & ConvertPosition(c.Position) & " " & c.GetFirstName & " " & c.GetLastName & " - " & ConvertFullYear(c.Experience) & "</div>"
                                End If
                            End If
                        End If
                    End If
                    c = Nothing
                Next
                y = y & "<br><br>"
            Next

            ' Incoming recruits are every entry of RecruitList whose CommittedTeam equals this
            ' team, each shown as a black label with position and name.
            y = y & "<br><h3>Incoming Recruits</h3>"
            Dim r As clsRecruit
            Dim ri As Integer
            ' RecruitList is read by position from 1 to Count; loadRecruits treats these positions
            ' as recruit ids.
            ri = RecruitList.Count
            For i = 1 To ri
                r = RecruitList.Item(i)
                If r.CommittedTeam = iTeam Then
                    y = y & "<div class='ui black label'>" & ConvertPosition(r.Position) & " " & r.GetFirstName & " " & r.GetLastName & "</div>"
                End If
                r = Nothing
            Next

            webui.html("#SAT", y, False)

        Else
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & League.GetLeagueLogoPath & "> Recruit Players")
            webui.html("#labBudget", "", False)
            webui.html("#labScholarships", "", False)
            webui.html("#labCalls", "", False)
            webui.html("#SAT", "", False)
        End If

        Dim sDate As String
        sDate = GetToday()
        webui.setRightWindowRegion(sDate)

        Dim cCol1 As String
        Dim cIcon1 As String
        Dim cText1 As String
        Dim sHTML As String

        ' Maps GameDate to the recruiting stage shown in the badge, and loadRecruitPlayer repeats
        ' the same ranges as single letters. For example, GameDate 150 fails every test up to 133
        ' and stops at 161, giving green CONTACT. A date above 365 matches no branch and leaves
        ' the three values unset.
        If League.GameDate <= 63 Then
            cCol1 = "blue"
            cIcon1 = "<i class='volume down icon' style='color:white'></i>"
            cText1 = "QUIET"
        ElseIf League.GameDate <= 77 Then
            cCol1 = "orange"
            cIcon1 = "<i class='eye icon' style='color:white'></i>"
            cText1 = "EVALUATION"
        ElseIf League.GameDate <= 84 Then
            cCol1 = "red"
            cIcon1 = "<i class='battery empty icon' style='color:white'></i>"
            cText1 = "DEAD"
        ElseIf League.GameDate <= 91 Then
            cCol1 = "orange"
            cIcon1 = "<i class='eye icon' style='color:white'></i>"
            cText1 = "EVALUATION"
        ElseIf League.GameDate <= 133 Then
            cCol1 = "blue"
            cIcon1 = "<i class='volume down icon' style='color:white'></i>"
            cText1 = "QUIET"
        ElseIf League.GameDate <= 161 Then
            cCol1 = "green"
            cIcon1 = "<i class='handshake icon' style='color:white'></i>"
            cText1 = "CONTACT"
        ElseIf League.GameDate <= 203 Then
            cCol1 = "blue"
            cIcon1 = "<i class='volume down icon' style='color:white'></i>"
            cText1 = "QUIET"
        ElseIf League.GameDate <= 322 Then
            cCol1 = "orange"
            cIcon1 = "<i class='eye icon' style='color:white'></i>"
            cText1 = "EVALUATION"
        ElseIf League.GameDate <= 329 Then
            cCol1 = "green"
            cIcon1 = "<i class='handshake icon' style='color:white'></i>"
            cText1 = "CONTACT"
        ElseIf League.GameDate <= 336 Then
            cCol1 = "blue"
            cIcon1 = "<i class='volume down icon' style='color:white'></i>"
            cText1 = "QUIET"
        ElseIf League.GameDate <= 343 Then
            cCol1 = "red"
            cIcon1 = "<i class='battery empty icon' style='color:white'></i>"
            cText1 = "DEAD"
        ElseIf League.GameDate <= 365 Then
            cCol1 = "green"
            cIcon1 = "<i class='handshake icon' style='color:white'></i>"
            cText1 = "CONTACT"
        End If

        ' The badge background is the stage colour lightened by LightenColor with 0.15. The icon
        ' and stage text are stacked inside an inverted header in a fixed 125 by 145 pixel tile.
        sHTML = "<div class='ui column' style='width:125px; height:145px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(cCol1, 0.15) & "'>"
        sHTML = sHTML & "<div class='ui one column grid'>"
        sHTML = sHTML & "<div class='ui column' style='margin-top:17px'>"
        sHTML = sHTML & "<center><h3 class='ui icon inverted header'>"
        sHTML = sHTML & cIcon1
        sHTML = sHTML & "<div class='content'>"
        sHTML = sHTML & cText1
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</h3></center>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</div>"
        g_webUI.html("#recstage", sHTML, False)
        ' Menu of recruit pools. Each item's data-value is what loadRecruits receives as
        ' selectpool.
        webui.html("#ddselectpool", getPools(), False)


        ' Banner selection mirrors the earlier branch: the league banner without a team, otherwise
        ' the team's own.
        If iTeam = 0 Then
            ShowLeagueBanner(0, "Recruiting")
        Else
            ShowTeamBanner(iTeam, "Recruiting")
        End If

    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' Fixed background image for this page, supplied through ICustomPageBackground.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns the menu items for the pool dropdown as HTML. The data-value codes drive
    ''' loadRecruits. 101 to 108 are regions: the value minus 100 is the region group, with 106 for
    ''' international, 107 for national and 108 for all. 1001 to 1005 and 1007 are ranking reports,
    ''' where the value minus 1000 indexes RecruitReportList. 1 to 51 are state numbers passed to
    ''' GetStateByNumber. returnItems picks one of the region codes as the default selection.
    ''' </summary>
    Private Function getPools() As Object

        Dim sb As New System.Text.StringBuilder
        sb.Append("<div class='divider'></div>")
        sb.Append("<div class='header'>")
        sb.Append("<i class='map signs icon'></i>View By Region")
        sb.Append("</div>")
        ' Regions are listed in the order 101, 103, 102, 104, 105, 107, 106, 108, not by code.
        ' Each region colour is reused for the states of that region further down.
        sb.Append("<div class='item' style='color:#4298b5' data-value='101'><i class='map marked alternate icon'></i>Atlantic East Region</div>")
        sb.Append("<div class='item' style='color:#e19d29' data-value='103'><i class='map marked alternate icon'></i>Midwest Region</div>")
        sb.Append("<div class='item' style='color:#dd5f32' data-value='102'><i class='map marked alternate icon'></i>Southeast Region</div>")
        sb.Append("<div class='item' style='color:#92b06a' data-value='104'><i class='map marked alternate icon'></i>Great Plains Region</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='105'><i class='map marked alternate icon'></i>West Region</div>")
        sb.Append("<div class='item' style='color:#999999' data-value='107'><i class='flag usa icon'></i>National Region</div>")
        sb.Append("<div class='item' style='color:#666666' data-value='106'><i class='globe icon'></i>International Region</div>")
        sb.Append("<div class='item' style='color:#D5D6D7' data-value='108'><i class='universal access icon'></i>All Regions</div>")

        sb.Append("<div class='divider'></div>")
        ' Ranking-report section. 1007 selects report 7 and 1001 to 1005 the regional reports.
        ' loadRecruits reads 150 entries from report 7 and 200 from the others. No item with code
        ' 1006 is offered here.
        sb.Append("<div class='header' style ='color:#FF5F00'>")
        sb.Append("<img src='exe://incomingrecruits/nxthoops.png' style='max-height:20px; max-width:19px'> NXT HOOPS RANKINGS")
        sb.Append("</div>")
        sb.Append("<div class='item' style ='color:#FFFFFFF' data-value='1007'><i class='fas fa-basketball-hoop'></i> NXT Hoops 150</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='1001'><i class='fas fa-basketball-hoop'></i> NXT Hoops Atlantic East Region</div>")
        sb.Append("<div class='item' style='color:#dd5f32' data-value='1002'><i class='fas fa-basketball-hoop'></i> NXT Hoops Southeast Region</div>")
        sb.Append("<div class='item' style='color:#e19d29' data-value='1003'><i class='fas fa-basketball-hoop'></i> NXT Hoops Midwest Region</div>")
        sb.Append("<div class='item' style='color:#92b06a' data-value='1004'><i class='fas fa-basketball-hoop'></i> NXT Hoops Great Plains Region</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='1005'><i class='fas fa-basketball-hoop'></i> NXT Hoops West Region</div>")

        sb.Append("<div class='divider'></div>")
        sb.Append("<div class='header'>")
        sb.Append("<i class='map pin icon'></i>View By State")
        sb.Append("</div>")
        ' States are alphabetical by name, with District of Columbia placed after Connecticut. Its
        ' code 51 lies outside the 1 to 50 run used for the rest, and each item's colour matches
        ' its region above.
        sb.Append("<div class='item' style='color:#dd5f32' data-value='1'><i class='map marker alternate icon'></i>Alabama</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='2'><i class='map marker alternate icon'></i>Alaska</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='3'><i class='map marker alternate icon'></i>Arizona</div>")
        sb.Append("<div class='item' style='color:#dd5f32' data-value='4'><i class='map marker alternate icon'></i>Arkansas</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='5'><i class='map marker alternate icon'></i>California</div>")
        sb.Append("<div class='item' style='color:#92b06a' data-value='6'><i class='map marker alternate icon'></i>Colorado</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='7'><i class='map marker alternate icon'></i>Connecticut</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='51'><i class='map marker alternate icon'></i>District of Columbia</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='8'><i class='map marker alternate icon'></i>Delaware</div>")
        sb.Append("<div class='item' style='color:#dd5f32' data-value='9'><i class='map marker alternate icon'></i>Florida</div>")
        sb.Append("<div class='item' style='color:#dd5f32' data-value='10'><i class='map marker alternate icon'></i>Georgia</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='11'><i class='map marker alternate icon'></i>Hawaii</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='12'><i class='map marker alternate icon'></i>Idaho</div>")
        sb.Append("<div class='item' style='color:#e19d29' data-value='13'><i class='map marker alternate icon'></i>Illinois</div>")
        sb.Append("<div class='item' style='color:#e19d29' data-value='14'><i class='map marker alternate icon'></i>Indiana</div>")
        sb.Append("<div class='item' style='color:#92b06a' data-value='15'><i class='map marker alternate icon'></i>Iowa</div>")
        sb.Append("<div class='item' style='color:#92b06a' data-value='16'><i class='map marker alternate icon'></i>Kansas</div>")
        sb.Append("<div class='item' style='color:#dd5f32' data-value='17'><i class='map marker alternate icon'></i>Kentucky</div>")
        sb.Append("<div class='item' style='color:#dd5f32' data-value='18'><i class='map marker alternate icon'></i>Louisiana</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='19'><i class='map marker alternate icon'></i>Maine</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='20'><i class='map marker alternate icon'></i>Maryland</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='21'><i class='map marker alternate icon'></i>Massachusetts</div>")
        sb.Append("<div class='item' style='color:#e19d29' data-value='22'><i class='map marker alternate icon'></i>Michigan</div>")
        sb.Append("<div class='item' style='color:#e19d29' data-value='23'><i class='map marker alternate icon'></i>Minnesota</div>")
        sb.Append("<div class='item' style='color:#dd5f32' data-value='24'><i class='map marker alternate icon'></i>Mississippi</div>")
        sb.Append("<div class='item' style='color:#92b06a' data-value='25'><i class='map marker alternate icon'></i>Missouri</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='26'><i class='map marker alternate icon'></i>Montana</div>")
        sb.Append("<div class='item' style='color:#92b06a' data-value='27'><i class='map marker alternate icon'></i>Nebraska</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='28'><i class='map marker alternate icon'></i>Nevada</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='29'><i class='map marker alternate icon'></i>New Hampshire</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='30'><i class='map marker alternate icon'></i>New Jersey</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='31'><i class='map marker alternate icon'></i>New Mexico</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='32'><i class='map marker alternate icon'></i>New York</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='33'><i class='map marker alternate icon'></i>North Carolina</div>")
        sb.Append("<div class='item' style='color:#92b06a' data-value='34'><i class='map marker alternate icon'></i>North Dakota</div>")
        sb.Append("<div class='item' style='color:#e19d29' data-value='35'><i class='map marker alternate icon'></i>Ohio</div>")
        sb.Append("<div class='item' style='color:#92b06a' data-value='36'><i class='map marker alternate icon'></i>Oklahoma</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='37'><i class='map marker alternate icon'></i>Oregon</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='38'><i class='map marker alternate icon'></i>Pennsylvania</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='39'><i class='map marker alternate icon'></i>Rhode Island</div>")
        sb.Append("<div class='item' style='color:#dd5f32' data-value='40'><i class='map marker alternate icon'></i>South Carolina</div>")
        sb.Append("<div class='item' style='color:#92b06a' data-value='41'><i class='map marker alternate icon'></i>South Dakota</div>")
        sb.Append("<div class='item' style='color:#dd5f32' data-value='42'><i class='map marker alternate icon'></i>Tennessee</div>")
        sb.Append("<div class='item' style='color:#92b06a' data-value='43'><i class='map marker alternate icon'></i>Texas</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='44'><i class='map marker alternate icon'></i>Utah</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='45'><i class='map marker alternate icon'></i>Vermont</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='46'><i class='map marker alternate icon'></i>Virginia</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='47'><i class='map marker alternate icon'></i>Washington</div>")
        sb.Append("<div class='item' style='color:#4298b5' data-value='48'><i class='map marker alternate icon'></i>West Virginia</div>")
        sb.Append("<div class='item' style='color:#e19d29' data-value='49'><i class='map marker alternate icon'></i>Wisconsin</div>")
        sb.Append("<div class='item' style='color:#737495' data-value='50'><i class='map marker alternate icon'></i>Wyoming</div>")
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Supplies the page with its saved filter settings, default pool, first-visit popup flag and
    ''' team colour, as a dictionary the page reads by key. Multiplayer leagues read the row of
    ''' RecruitSettings in gamesettings.db. Other leagues read the same values from the League
    ''' object, which loadRecruits writes back on every table load.
    ''' </summary>
    Public Function returnItems(webui As WebUI, jsonObj As Object) As Object
        Dim aThisKey As Dictionary(Of String, Object)
        Dim aSettings As New Dictionary(Of String, Object)
        Dim iLastPool As Integer
        Dim iCount As Integer

        If League.IsMPLeague Then
            Using db As New ElectricUI.Au.DataAccess.SQLite(IO.Path.Combine(My.Application.Info.DirectoryPath, "app\data\gamesettings.db"))
                ' Each row's values are added under the same keys, so the table is expected to
                ' hold a single row; Dictionary.Add throws on a repeated key.
                Dim rows As List(Of Dictionary(Of String, Object)) = db.loadDataListSQL("Select * From RecruitSettings")
                If rows.Count <> 0 Then
                    For Each aThisKey In rows
                        iLastPool = aThisKey("selectreport")
                        aSettings.Add("selectlist", aThisKey("selectlist"))
                        aSettings.Add("selectavail", aThisKey("selectavail"))
                        aSettings.Add("selectjuco", aThisKey("selectjuco"))
                        aSettings.Add("selectposition", aThisKey("selectposition"))
                        aSettings.Add("selectstar", aThisKey("selectstar"))
                        aSettings.Add("lastcolsort", aThisKey("lastcolsort"))
                    Next
                Else
                    ' Defaults for an empty table: pool 0 (replaced below by a region), list 1,
                    ' availability 2, JUCO 1, position 8 and star 9. In loadRecruits, list 1, JUCO
                    ' 1, position 8 and star 9 all mean no filtering. Availability 2 hides signed,
                    ' verbal and low-SAT recruits.
                    iLastPool = 0
                    aSettings.Add("selectlist", "1")
                    aSettings.Add("selectavail", "2")
                    aSettings.Add("selectjuco", "1")
                    aSettings.Add("selectposition", "8")
                    aSettings.Add("selectstar", "9")
                    aSettings.Add("lastcolsort", "0")
                End If
            End Using
        Else
            ' Single-player leagues keep the same settings on the League object; loadRecruits and
            ' loadSaveCol write them.
            iLastPool = League.SelectReport
            aSettings.Add("selectlist", League.SelectList)
            aSettings.Add("selectavail", League.SelectAvail)
            aSettings.Add("selectjuco", League.SelectJuco)
            aSettings.Add("selectposition", League.SelectPosition)
            aSettings.Add("selectstar", League.SelectStar)
            aSettings.Add("lastcolsort", League.LastColSort)
        End If

        ' LastRecView holds the data toggle value last sent by the page through loadRecruits or
        ' loadUpdateDataToggle.
        aSettings.Add("datatoggle", LastRecView)

        ' Pool 0 means nothing has been stored yet. A coach without a team defaults to 107, the
        ' national pool. Otherwise the team's state is mapped to its region group and offset by
        ' 100. For example, a team whose state is in group 3 gets 103, the Midwest Region item of
        ' getPools.
        If iLastPool = 0 Then
            If CoachList.Item(League.CoachLoaded).TeamID = 0 Then
                aSettings.Add("selectpool", "107")
            Else
                iCount = GetRegionByGroup(TeamList.Item(CoachList.Item(League.CoachLoaded).TeamID).GetState) + 100
                aSettings.Add("selectpool", iCount)
            End If
        Else
            aSettings.Add("selectpool", iLastPool)
        End If

        ' The introduction popup is shown once. It needs the league's first season and GameDate
        ' 57, and it stops appearing once SawRecruitMessage is set here.
        If League.SeasonID = League.FirstYear And League.GameDate = 57 And SawRecruitMessage = False Then
            aSettings.Add("initialpopup", "Y")
            SawRecruitMessage = True
        Else
            aSettings.Add("initialpopup", "N")
        End If

        ' sColor is whatever OnLoadEnd last computed, so OnLoadEnd must have run for the current
        ' team for the colour to match.
        aSettings.Add("color", sColor)

        Return aSettings

    End Function

    ''' <summary>
    ''' Builds the recruit table head and body for the current filters. It stores the filters,
    ''' collects candidate ids into iPlayers from the chosen pool, and zeroes those that fail the
    ''' list, availability, JUCO, position and star filters. It then packs the survivors to the
    ''' front and emits one row per recruit with rankings, academics, scouted grades, interest and
    ''' status icons. Numeric data-sort attributes drive column sorting, and CardOrder receives the
    ''' ids in row order.
    ''' </summary>
    Public Function loadRecruits(webui As WebUI, jsonObj As Object) As Object
        Dim sb As New StringBuilder
        Dim iSelectPool As Integer

        Dim iSelectList As Integer
        Dim iSelectAvail As Integer
        Dim iSelectJuco As Integer
        Dim iSelectPosition As Integer
        Dim iSelectStar As Integer
        Dim iColSort As Integer

        Dim i As Integer, j As Integer
        Dim k As Integer
        Dim iRegion As Integer
        Dim iSub As Integer, iLow As Integer
        Dim iThisItem As Integer
        Dim bFound As Boolean
        Dim m As Integer, iCount As Integer
        Dim iRank As Integer
        Dim iOffset As Integer, iPop As Integer
        Dim sState As String

        Dim rSAT As String
        Dim rSAT_Avail As String
        Dim rGPA As String
        Dim rGPA_Avail As String
        Dim rClass As String
        Dim rInt As String
        Dim rVerbal As String
        Dim showFA As Boolean

        Dim rbg_gpa As Double
        Dim rbg_sat As Integer

        Dim rTeam As Integer
        Dim ps As Integer

        Dim sLS As String
        Dim oLS As clsRecruit
        Dim dInterest As Double
        Dim reg As Integer
        Dim te As Integer
        Dim rp As String

        Dim sSAT(3) As String
        Dim iSAT(3) As Integer
        Dim sGPA As String
        Dim iGPA As Double
        Dim sVerbal As String
        Dim iLower As Integer
        Dim sYear As String
        Dim sSchol As String
        Dim sKnown As String
        Dim bKnown As Boolean

        Dim sSkills(12) As String
        Dim iSkills(12) As Integer ' 12 Items for Scoring, Passing, Handling, InShooting, OutShooting, FreethrowShooting, Defense, Rebounding, Blocking, Stealing, Athleticism, Scouted Credits

        Dim bHasSkills As Boolean
        Dim xSkills As New List(Of Dictionary(Of String, Object))
        Dim iTriedScouting As Integer, iTriedSkill As Integer
        Dim aThisKey As Dictionary(Of String, Object)

        Dim bExp As Boolean
        Dim iRS As Integer, iRI As Integer


        If UserLoaded = 0 Then
            iTeam = 0
        ElseIf CoachList.Item(UserLoaded).TeamID > 0 Then
            iTeam = CoachList.Item(UserLoaded).TeamID
        Else
            iTeam = League.TeamLoaded
        End If

        ' Filter codes from the page. selectpool is a getPools data-value; the others are option
        ' numbers explained in the filter blocks below. A value of 1 for list, availability or
        ' JUCO, 8 for position and 9 for star means no filtering.
        iSelectPool = getValueFromJSDataObject(jsonObj, "selectpool", Nothing)
        iSelectList = getValueFromJSDataObject(jsonObj, "selectlist", Nothing)
        iSelectAvail = getValueFromJSDataObject(jsonObj, "selectavail", Nothing)
        iSelectJuco = getValueFromJSDataObject(jsonObj, "selectjuco", Nothing)
        iSelectPosition = getValueFromJSDataObject(jsonObj, "selectposition", Nothing)
        iSelectStar = getValueFromJSDataObject(jsonObj, "selectstar", Nothing)
        iColSort = getValueFromJSDataObject(jsonObj, "colsort", Nothing)
        LastRecView = getValueFromJSDataObject(jsonObj, "datatoggle", Nothing)

        ' Multiplayer leagues save the filters to RecruitSettings with one UPDATE per column
        ' through a single reused parameter. The UPDATEs have no WHERE clause, so every row of the
        ' table is written.
        If League.IsMPLeague Then
            Dim constr As String = "Data Source=" + My.Application.Info.DirectoryPath + "/app/data/gamesettings.db"
            Dim cmd As New Data.SQLite.SQLiteCommand()
            cmd.Connection = New Data.SQLite.SQLiteConnection(constr)
            cmd.Connection.Open()
            cmd.Parameters.AddWithValue("@value", 0)

            ' The pool is saved only when it is below 1000, so choosing a ranking report does not
            ' replace the stored pool in multiplayer. The single-player branch below stores every
            ' pool, ranking reports included.
            If iSelectPool < 1000 Then cmd.CommandText = "UPDATE RecruitSettings SET SelectReport = @value" : cmd.Parameters("@value").Value = iSelectPool : cmd.ExecuteNonQuery()
            cmd.CommandText = "UPDATE RecruitSettings SET SelectList = @value" : cmd.Parameters("@value").Value = iSelectList : cmd.ExecuteNonQuery()
            cmd.CommandText = "UPDATE RecruitSettings SET SelectAvail = @value" : cmd.Parameters("@value").Value = iSelectAvail : cmd.ExecuteNonQuery()
            cmd.CommandText = "UPDATE RecruitSettings SET SelectJuco = @value" : cmd.Parameters("@value").Value = iSelectJuco : cmd.ExecuteNonQuery()
            cmd.CommandText = "UPDATE RecruitSettings SET SelectPosition = @value" : cmd.Parameters("@value").Value = iSelectPosition : cmd.ExecuteNonQuery()
            cmd.CommandText = "UPDATE RecruitSettings SET SelectStar = @value" : cmd.Parameters("@value").Value = iSelectStar : cmd.ExecuteNonQuery()
            cmd.CommandText = "UPDATE RecruitSettings SET LastColSort = @value" : cmd.Parameters("@value").Value = iColSort : cmd.ExecuteNonQuery()
            cmd.Connection.Close()
            cmd.Dispose()
        Else
            ' Single-player leagues write the filters straight onto League, where returnItems
            ' reads them back on the next page load.
            League.SelectReport = iSelectPool
            League.SelectList = iSelectList
            League.SelectAvail = iSelectAvail
            League.SelectJuco = iSelectJuco
            League.SelectPosition = iSelectPosition
            League.SelectStar = iSelectStar
            League.LastColSort = iColSort

        End If

        'Populate Player List:
        ClearCardOrder()
        ' Resets every slot left by the previous call before the pool step refills from index 1; j
        ' counts how many slots that step fills.
        For i = 1 To 1800
            iPlayers(i) = 0
        Next

        j = 0
        iSub = 0
        iLow = 0
        sState = ""

        ' Ranking-report pool. iSub indexes RecruitReportList and the report's entries are copied
        ' slot by slot, so iPlayers(i) keeps the report's own position i. The star filter relies
        ' on this alignment through GetRank(i). Reports 6 and 7 stop after 150 entries (j = 150);
        ' the others take 200. Zero entries are kept as holes and skipped by the filters.
        If iSelectPool > 1000 Then

            iSub = iSelectPool - 1000
            For i = 1 To 200
                iPlayers(i) = RecruitReportList.Item(iSub).GetPlayer(i)
                j = j + 1
                If iSub = 6 Or iSub = 7 Then
                    If i = 150 Then i = 200
                End If
            Next

        ElseIf iSelectPool > 100 Then
            iLow = iSelectPool - 100
            Dim ri As Integer
            ri = RecruitList.Count
            For i = 1 To ri
                If iLow = 8 Then
                    j = j + 1
                    ' The loop index is stored as the id, so a RecruitList position is a recruit
                    ' id. The row builder later reads RecruitList.Item(iPlayers(i)) and prints
                    ' curr.RecruitID.
                    iPlayers(j) = i
                Else
                    If iLow = 6 And RecruitList.Item(i).Country > 1 Or iLow = 7 And RecruitList.Item(i).Country = 1 Then
                        j = j + 1
                        iPlayers(j) = i
                    ElseIf iLow = GetRegionByGroup(RecruitList.Item(i).GetHomeState) Then
                        j = j + 1
                        iPlayers(j) = i
                    End If
                End If
            Next
        Else
            ' State pool: codes 1 to 51 become a state through GetStateByNumber and are compared
            ' with each recruit's home state string.
            sState = GetStateByNumber(iSelectPool)
            Dim ri As Integer
            ri = RecruitList.Count
            For i = 1 To ri
                If sState = RecruitList.Item(i).GetHomeState Then
                    j = j + 1
                    iPlayers(j) = i
                End If
            Next
        End If

        'Now Filter For Call List, Watch List, etc:
        For i = 1 To j
            ' Holes from the pool step (zero ids) jump straight to the label. Every failing filter
            ' zeroes the entry and jumps there too, so a recruit is dropped by the first filter it
            ' fails, and later filters never see a zero id.
            If iPlayers(i) = 0 Then GoTo SkipThisOne
            ' List filter codes: 2 call list, 3 watch list, 4 both lists, 5 points spent by this
            ' team, 6 interest test, 7 visited campus, 8 scholarship offered, 9 on neither list,
            ' 10 no points spent. Each list has 50 slots, scanned linearly with the early-exit
            ' idiom.
            If iSelectList > 1 Then
                If iSelectList = 2 Then
                    'Call List
                    bFound = False
                    For k = 1 To 50
                        If TeamList.Item(iTeam).GetCallList(k) = iPlayers(i) Then
                            bFound = True
                            k = 50
                        End If
                    Next k
                    If bFound = False Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                ElseIf iSelectList = 3 Then
                    'Watch List
                    bFound = False
                    For k = 1 To 50
                        If TeamList.Item(iTeam).GetWatchList(k) = iPlayers(i) Then
                            bFound = True
                            k = 50
                        End If
                    Next k
                    If bFound = False Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                ElseIf iSelectList = 4 Then
                    'Both Lists:
                    bFound = False
                    For k = 1 To 50
                        If TeamList.Item(iTeam).GetCallList(k) = iPlayers(i) Then
                            bFound = True
                            k = 50
                        End If
                    Next k
                    If bFound = False Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    Else
                        bFound = False
                        For k = 1 To 50
                            If TeamList.Item(iTeam).GetWatchList(k) = iPlayers(i) Then
                                bFound = True
                                k = 50
                            End If
                        Next k
                        If bFound = False Then
                            iPlayers(i) = 0
                            GoTo SkipThisOne
                        End If
                    End If
                ElseIf iSelectList = 5 Then
                    ' Option 5 keeps only recruits on whom this team has spent recruiting points.
                    If RecruitList.Item(iPlayers(i)).GetPointsSpent(iTeam) = 0 Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                ElseIf iSelectList = 6 Then
                    ' Option 6 keeps recruits with positive interest when this team has spent
                    ' points on them. Without spent points, interest is tested only where the
                    ' recruit appears in his home-region report (dropped at zero or below) or in
                    ' report 6 or 7 (dropped at exactly zero). A recruit in none of those reports
                    ' is kept. For example, with no points, a listing in the home report and
                    ' interest 0, he is removed.
                    If RecruitList.Item(iPlayers(i)).GetPointsSpent(iTeam) > 0 Then
                        If RecruitList.Item(iPlayers(i)).GetInterest(iTeam) <= 0 Then
                            iPlayers(i) = 0
                            GoTo SkipThisOne
                        End If
                    Else
                        For m = 1 To 200
                            If RecruitReportList.Item(GetRegionByGroup(RecruitList.Item(iPlayers(i)).GetHomeState)).GetPlayer(m) = iPlayers(i) Then
                                'Home Region terms need to take priority since every player has a home region
                                If RecruitList.Item(iPlayers(i)).GetInterest(iTeam) <= 0 Then
                                    iPlayers(i) = 0
                                    GoTo SkipThisOne
                                End If
                            End If
                        Next
                        For m = 1 To 150
                            If RecruitReportList.Item(6).GetPlayer(m) = iPlayers(i) Then
                                'International Terms only apply to int'l recruits
                                If RecruitList.Item(iPlayers(i)).GetInterest(iTeam) = 0 Then
                                    iPlayers(i) = 0
                                    GoTo SkipThisOne
                                End If
                            End If
                        Next
                        For m = 1 To 150
                            If RecruitReportList.Item(7).GetPlayer(m) = iPlayers(i) Then
                                'National Terms only apply to US Kids (int'l recruits should have recruit report 6)
                                If RecruitList.Item(iPlayers(i)).GetInterest(iTeam) = 0 Then
                                    iPlayers(i) = 0
                                    GoTo SkipThisOne
                                End If
                            End If
                        Next
                    End If
                ElseIf iSelectList = 7 Then
                    'Visited Campus
                    If RecruitList.Item(iPlayers(i)).GetVisited(iTeam) = False Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                ElseIf iSelectList = 8 Then
                    'Scholarship Offer
                    If RecruitList.Item(iPlayers(i)).GetScholarshipOffer(iTeam) = False Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                ElseIf iSelectList = 9 Then
                    ' Option 9 is the inverse of option 4's membership test: any appearance on
                    ' either list removes the recruit. Both lists are checked at the same slot
                    ' index in one pass.
                    bFound = False
                    For k = 1 To 50
                        If TeamList.Item(iTeam).GetCallList(k) = iPlayers(i) Then
                            bFound = True
                            k = 50
                        ElseIf TeamList.Item(iTeam).GetWatchList(k) = iPlayers(i) Then
                            bFound = True
                            k = 50
                        End If
                    Next k
                    If bFound = True Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                ElseIf iSelectList = 10 Then
                    ' Option 10 is the inverse of option 5: any points already spent remove the
                    ' recruit.
                    If RecruitList.Item(iPlayers(i)).GetPointsSpent(iTeam) > 0 Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                End If
            End If

            ' Availability codes: 2 drops signed or verbal recruits and, from GameDate 274, any
            ' with an SAT under 800. 3 drops the same low-SAT recruits plus, when a team is
            ' loaded, those below a GPA floor. 4 keeps only signed or verbal recruits.
            If iSelectAvail > 1 Then
                If iSelectAvail = 2 Then
                    If RecruitList.Item(iPlayers(i)).Signed = True Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                    If RecruitList.Item(iPlayers(i)).Verbal = True Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                    If (RecruitList.Item(iPlayers(i)).SAT < 800 And League.GameDate >= 274) Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                ElseIf iSelectAvail = 3 Then
                    If (RecruitList.Item(iPlayers(i)).SAT < 800 And League.GameDate >= 274) Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                    If iTeam > 0 Then
                        Dim schoolGPA As Double
                        schoolGPA = 0
                        ' GPA floor from the school's minimum SAT: 1300 or more needs 3.5, 1100
                        ' needs 3.0, 1000 needs 2.7, 925 needs 2.2, and anything lower needs 2.0.
                        ' For example, a minimum of 1050 gives 2.7, so a recruit with GPA 2.5 is
                        ' removed. With availability 3 the row builder also stops greying
                        ' committed recruits.
                        If GetMinTestScore(iTeam) >= 1300 Then
                            schoolGPA = 3.5
                        ElseIf GetMinTestScore(iTeam) >= 1100 Then
                            schoolGPA = 3
                        ElseIf GetMinTestScore(iTeam) >= 1000 Then
                            schoolGPA = 2.7
                        ElseIf GetMinTestScore(iTeam) >= 925 Then
                            schoolGPA = 2.2
                        Else
                            schoolGPA = 2
                        End If

                        If RecruitList.Item(iPlayers(i)).GPA < schoolGPA Then
                            iPlayers(i) = 0
                            GoTo SkipThisOne
                        End If

                    End If
                ElseIf iSelectAvail = 4 Then
                    If RecruitList.Item(iPlayers(i)).Signed = False Then
                        If RecruitList.Item(iPlayers(i)).Verbal = False Then
                            iPlayers(i) = 0
                            GoTo SkipThisOne
                        End If
                    End If
                End If
            End If

            ' JUCO codes: 2 keeps only recruits with Year 0. Any other value above 1 keeps only
            ' those with a nonzero Year. The row builder labels these two groups HS and JC.
            If iSelectJuco > 1 Then
                If iSelectJuco = 2 Then
                    If RecruitList.Item(iPlayers(i)).Year > 0 Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                Else
                    If RecruitList.Item(iPlayers(i)).Year = 0 Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                End If
            End If

            ' Position codes: 1 to 5 keep that exact position. 6 keeps positions 1 and 2. 7 drops
            ' positions below 3 and position 5, leaving 3 and 4. 8 applies no filter. 9 drops
            ' positions above 3 and position 1, leaving 2 and 3. 10 keeps 4 and above.
            If iSelectPosition < 8 Then
                If iSelectPosition <= 5 Then
                    If RecruitList.Item(iPlayers(i)).Position <> iSelectPosition Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                ElseIf iSelectPosition = 6 Then
                    If RecruitList.Item(iPlayers(i)).Position > 2 Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                ElseIf iSelectPosition = 7 Then
                    If RecruitList.Item(iPlayers(i)).Position < 3 Or RecruitList.Item(iPlayers(i)).Position = 5 Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                End If
            ElseIf iSelectPosition > 8 Then
                If iSelectPosition = 9 Then
                    If RecruitList.Item(iPlayers(i)).Position > 3 Or RecruitList.Item(iPlayers(i)).Position = 1 Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                ElseIf iSelectPosition = 10 Then
                    If RecruitList.Item(iPlayers(i)).Position < 4 Then
                        iPlayers(i) = 0
                        GoTo SkipThisOne
                    End If
                End If
            End If

            If iSelectStar < 9 Then ' The number of stars
                ' For a ranking pool, stars come from the report's GetRank(i); this is valid
                ' because iPlayers(i) was copied from the same slot i. Otherwise they come from
                ' the first WSSN rank: 1 to 25 gives five, 26 to 125 four, 126 to 400 three, 401
                ' to 800 two, above 800 one, and unranked (0 or less) zero. For example, rank 130
                ' gives 3.
                If iSub > 0 Then
                    iThisItem = RecruitReportList.Item(iSub).GetRank(i)
                Else
                    If RecruitList.Item(iPlayers(i)).GetWSSNRank(1) > 0 Then
                        If RecruitList.Item(iPlayers(i)).GetWSSNRank(1) <= 25 Then
                            iThisItem = 5
                        ElseIf RecruitList.Item(iPlayers(i)).GetWSSNRank(1) <= 125 Then
                            iThisItem = 4
                        ElseIf RecruitList.Item(iPlayers(i)).GetWSSNRank(1) <= 400 Then
                            iThisItem = 3
                        ElseIf RecruitList.Item(iPlayers(i)).GetWSSNRank(1) <= 800 Then
                            iThisItem = 2
                        Else
                            iThisItem = 1
                        End If
                    Else
                        iThisItem = 0
                    End If
                End If
                ' Star codes: 1 to 5 need that exact count, 6 needs four or more, 7 two or three,
                ' and 8 one or fewer. This filter zeroes the entry without a jump because nothing
                ' follows it before the label.
                If iSelectStar <= 5 Then
                    If iThisItem <> iSelectStar Then iPlayers(i) = 0
                ElseIf iSelectStar = 6 Then
                    If iThisItem < 4 Then iPlayers(i) = 0
                ElseIf iSelectStar = 7 Then
                    If iThisItem < 2 Or iThisItem > 3 Then iPlayers(i) = 0
                ElseIf iSelectStar = 8 Then
                    If iThisItem > 1 Then iPlayers(i) = 0
                End If
            End If
SkipThisOne:
        Next i

        ' Packs the surviving ids to the front. Each hole at i takes the last non-zero id found
        ' scanning down from k, and m = 1 ends that scan. Order is not kept: [5,0,7,0,9] becomes
        ' [5,9,7,0,0], since 9 fills slot 2 and nothing is left to fill slot 4. iCount then counts
        ' the non-zero entries, 3 here, and rows are built from 1 to iCount.
        k = j
        For i = 1 To k
            If iPlayers(i) = 0 Then
                For m = k To i Step -1
                    If iPlayers(m) > 0 Then
                        iPlayers(i) = iPlayers(m)
                        iPlayers(m) = 0
                        m = 1
                    End If
                Next
            End If
        Next

        iCount = 0
        For i = 1 To k
            If iPlayers(i) > 0 Then iCount += 1
        Next

        Dim iTimeLeft As Integer

        ' Interest divisor that shrinks as the calendar advances: 110 through GameDate 281, then
        ' 90, 70 and 50, and 30 after 330. The same raw interest therefore reads hotter later in
        ' the year. For example, 55 points give 0.5 (Warm) at 110 but about 1.8 (Hot) at 30.
        If League.GameDate <= 281 Then
            iTimeLeft = 110
        ElseIf League.GameDate <= 302 Then
            iTimeLeft = 90
        ElseIf League.GameDate <= 316 Then
            iTimeLeft = 70
        ElseIf League.GameDate <= 330 Then
            iTimeLeft = 50
        Else
            iTimeLeft = 30
        End If


        ' Column header with 33 cells, and each row below must emit its cells in the same order.
        ' The first column is the recruit id. The OVR column holds the grade built from scouted
        ' credits. The last column, doingaction, holds 1 when the recruit is already in one of
        ' this team's scheduled action slots.
        sb.Append("<thead><tr><th>pid</th><th>POS</th><th>NAME</th><th>HT</th><th>WT</th><th>ST</th><th>REG</th><th>OV#</th><th>PS#</th><th>STARS</th><th>GPA</th><th>SAT</th><th>YR</th><th>PPG</th><th>APG</th><th>RPG</th><th>BPG</th><th>SPG</th><th>SCR</th><th>PAS</th><th>HDL</th><th>IN</th><th>OUT</th><th>FT</th><th>DEF</th><th>REB</th><th>BLK</th><th>STL</th><th>ATH</th><th>OVR</th><th>INTEREST</th><th>ACTION</th><th>doingaction</th></tr></thead>")
        sb.Append("<tbody>")
        If iCount > 0 Then
            iProgress = iCount
            For i = 1 To iCount
                Dim curr As clsRecruit
                curr = RecruitList.Item(iPlayers(i))
                ' Grades start at -1 with empty text. A skill left as "-" matches no grade in the
                ' conversion below and so sorts at -1, below F at 0.
                For k = 1 To 12
                    iSkills(k) = -1
                    sSkills(k) = ""
                Next
                'Pull Recruit Attributes
                If GetRegionByGroup(curr.GetHomeState) = 1 Then
                    rp = "AE"
                ElseIf GetRegionByGroup(curr.GetHomeState) = 2 Then
                    rp = "SE"
                ElseIf GetRegionByGroup(curr.GetHomeState) = 3 Then
                    rp = "MW"
                ElseIf GetRegionByGroup(curr.GetHomeState) = 4 Then
                    rp = "GP"
                ElseIf GetRegionByGroup(curr.GetHomeState) = 5 Then
                    rp = "WE"
                ElseIf GetRegionByGroup(curr.GetHomeState) = 6 Then
                    rp = "INT"
                Else
                    rp = ""
                End If
                sState = curr.GetHomeState
                If sState.Length > 3 Then sState = sState.Substring(0, 3)

                ' OV# and PS# columns. For a ranking pool both come from the recruit's region
                ' ranks, or his national ranks for report 7. The star cell is the recruit's rank
                ' in that report, found by scanning it and doubled before
                ' GetRatingTinyStarCodeRec. Otherwise both ranks are WSSN ranks, and stars use the
                ' same bands as the star filter.
                If iSub > 0 Then
                    If iSub <> 7 Then
                        iSAT(1) = curr.GetRegionRank(1)
                        iSAT(2) = curr.GetRegionRank(2)
                        sSAT(1) = curr.GetRegionRank(1)
                        sSAT(2) = curr.GetRegionRank(2)
                    Else
                        iSAT(1) = curr.GetNationalRank(1)
                        iSAT(2) = curr.GetNationalRank(2)
                        sSAT(1) = curr.GetNationalRank(1)
                        sSAT(2) = curr.GetNationalRank(2)
                    End If

                    For m = 1 To 200
                        If RecruitReportList.Item(iSub).GetPlayer(m) = iPlayers(i) Then
                            iSAT(3) = RecruitReportList.Item(iSub).GetRank(m)
                            sSAT(3) = GetRatingTinyStarCodeRec(iSAT(3) * 2)
                            m = 200
                        End If
                    Next
                Else
                    iSAT(1) = curr.GetWSSNRank(1)
                    iSAT(2) = curr.GetWSSNRank(2)
                    If iSAT(1) <= 0 Then
                        iSAT(3) = 0
                    ElseIf iSAT(1) <= 25 Then
                        iSAT(3) = 5
                    ElseIf iSAT(1) <= 125 Then
                        iSAT(3) = 4
                    ElseIf iSAT(1) <= 400 Then
                        iSAT(3) = 3
                    ElseIf iSAT(1) <= 800 Then
                        iSAT(3) = 2
                    Else
                        iSAT(3) = 1
                    End If
                    sSAT(1) = curr.GetWSSNRank(1)
                    sSAT(2) = curr.GetWSSNRank(2)
                    sSAT(3) = GetRatingTinyStarCodeRec(iSAT(3) * 2)
                End If

                ' This is where we figure the report to either see the GPA or the SAT
                ' Did I pass a View Report?
                ' Or was I the first to pick this guy?

                bExp = False
                ' bExp decides whether academics and interest are visible. Having spent points on
                ' the recruit is enough. Otherwise he must appear in his home-region report or,
                ' depending on Country, in report 7 (Country 1) or report 6. The report lists are
                ' scanned in full without an early exit.
                iRS = GetRegionByGroup(curr.GetHomeState)

                If curr.GetPointsSpent(iTeam) > 0 Then
                    bExp = True
                Else
                    For m = 1 To 200
                        If RecruitReportList.Item(iRS).GetPlayer(m) = iPlayers(i) Then
                            ' can see report for home area
                            bExp = True
                        End If
                    Next
                    If curr.Country = 1 Then
                        For m = 1 To 150
                            If RecruitReportList.Item(7).GetPlayer(m) = iPlayers(i) Then
                                ' can see report for national kids
                                bExp = True
                            End If
                        Next
                    Else
                        For m = 1 To 150
                            If RecruitReportList.Item(6).GetPlayer(m) = iPlayers(i) Then
                                bExp = True
                            End If
                        Next
                    End If
                End If

                ' From GameDate 274, GPA always shows, and SAT shows only for high-school recruits
                ' (JUCO shows "-"). Before that date, GPA needs bExp and SAT stays hidden. Hidden
                ' values sort as 0 through rbg_gpa and rbg_sat, so they group below real scores.
                If League.GameDate > 273 Then
                    rGPA = Format(curr.GPA, "0.0") : rbg_gpa = curr.GPA
                    If curr.Year > 0 Then
                        rSAT = "-" : rbg_sat = 0
                    Else
                        rSAT = curr.SAT : rbg_sat = curr.SAT
                    End If
                Else
                    If bExp Then
                        rGPA = Format(curr.GPA, "0.0") : rbg_gpa = curr.GPA
                        rSAT = "-" : rbg_sat = 0
                    Else
                        rGPA = "-" : rbg_gpa = 0
                        rSAT = "-" : rbg_sat = 0
                    End If
                End If

                If curr.Year > 0 Then
                    rClass = "JC"
                Else
                    rClass = "HS"
                End If
                rInt = ""
                dInterest = 0
                iLower = 0
                ' iLower is this team's place in the recruit's top-ten list, keeping the last
                ' match, or 0 when the team is absent. A place from 1 to 5 later selects the plain
                ' label style.
                For iRI = 1 To 10
                    If curr.GetPlayerTop(iRI) > 0 And curr.GetPlayerTop(iRI) = iTeam Then
                        iLower = iRI
                    End If
                Next

                ' Interest cell. A committed recruit shows the logo of the school he chose, with a
                ' sort value of 0. A visible recruit is rated by interest divided by iTimeLeft:
                ' 0.8 or more is Hot, 0.5 Warm, above 0 Cool, otherwise None. The label keeps its
                ' default colour when this team is in his top five and uses a darker fixed colour
                ' otherwise. Without visibility the cell shows ? and sorts at 0.01, just above
                ' None. For example, interest 40 at divisor 50 gives 0.8, so Hot.
                If curr.CommittedTeam > 0 Then
                    rInt = "<div class='item' data-tooltip='" & TeamList.Item(curr.CommittedTeam).GetSchoolName & "' data-position='left center'><image src='disk://graphics/logos/" & TeamList.Item(curr.CommittedTeam).GetLogoPath & "' height='20px' width='20px'></div>"
                ElseIf bExp = True Then
                    dInterest = curr.GetInterest(iTeam) / iTimeLeft
                    If dInterest >= 0.8 Then
                        If iLower > 0 And iLower <= 5 Then
                            rInt = "<div class='ui orange horizontal label'>Hot</div>"
                        Else
                            rInt = "<div class='ui orange horizontal label' style='background-color:#A8561A; color:white'>Hot</div>"
                        End If
                    ElseIf dInterest >= 0.5 Then
                        If iLower > 0 And iLower <= 5 Then
                            rInt = "<div class='ui yellow horizontal label'>Warm</div>"
                        Else
                            rInt = "<div class='ui yellow horizontal label' style='background-color:#D79F0F; color:white'>Warm</div>"
                        End If
                    ElseIf dInterest > 0 Then
                        If iLower > 0 And iLower <= 5 Then
                            rInt = "<div class='ui blue horizontal label'>Cool</div>"
                        Else
                            rInt = "<div class='ui blue horizontal label' style='background-color:#2D64A2; color:white'>Cool</div>"
                        End If
                    Else
                        rInt = "<div class='ui black horizontal label'>None</div>"
                    End If
                Else
                    rInt = "<div class='ui grey horizontal label'>?</div>"
                    dInterest = 0.01
                End If

                ' Status icons appear in this order: visited campus, scholarship offered, a
                ' pipeline of 10 or more in the recruit's home state (read from the loaded coach,
                ' not iTeam), on the call list, on the watch list. showFA only records whether an
                ' icon is already present, so that spacing goes in before the next one.
                rVerbal = ""
                showFA = False
                If curr.GetVisited(iTeam) Then
                    showFA = True
                    rVerbal = "<i class='school small icon'></i>"
                    If curr.GetScholarshipOffer(iTeam) Then
                        rVerbal = rVerbal & "&nbsp;&nbsp;&nbsp;<i class='graduation cap small icon'></i>"
                    End If
                Else
                    If curr.GetScholarshipOffer(iTeam) Then
                        showFA = True
                        rVerbal = "<i class='graduation cap small icon'></i>"
                    End If
                End If

                'talent identification
                If GetStateNumber(curr.GetHomeState) > 0 AndAlso CoachList.Item(League.CoachLoaded).GetPipeline(GetStateNumber(curr.GetHomeState)) >= 10 Then
                    If showFA Then
                        rVerbal = rVerbal & "&nbsp;&nbsp;&nbsp;<i class='route small icon'></i>"
                    Else
                        rVerbal = rVerbal & "<i class='route small icon'></i>"
                        showFA = True
                    End If
                End If

                ' Reuses j as the slot counter. Its earlier meaning as the pool size is no longer
                ' needed once iCount has been set.
                For j = 1 To 50
                    ' Compares list slots with curr.RecruitID, which matches iPlayers(i) because
                    ' RecruitList positions are recruit ids.
                    If TeamList.Item(iTeam).GetCallList(j) = curr.RecruitID Then
                        If showFA Then
                            rVerbal = rVerbal & "&nbsp;&nbsp;&nbsp;<i class='fax small icon'></i>"
                        Else
                            rVerbal = rVerbal & "<i class='fax small icon'></i>"
                            showFA = True
                        End If
                        j = 50
                    End If
                Next j
                For j = 1 To 50
                    If TeamList.Item(iTeam).GetWatchList(j) = curr.RecruitID Then
                        If showFA Then
                            rVerbal = rVerbal & "&nbsp;&nbsp;&nbsp;<i class='binoculars small icon'></i>"
                        Else
                            rVerbal = rVerbal & "<i class='binoculars small icon'></i>"
                            showFA = True
                        End If
                        j = 50
                    End If
                Next j


                ' Decides whether graded skills can be shown. The whole RecruitSkills table in the
                ' coach's owner database is read and scanned for this recruit's row with
                ' TimesScouted above 0. With no loaded coach the grades stay "-". The check is run
                ' once per row of the table being built.
                If League.CoachLoaded > 0 Then
                    bHasSkills = False
                    xSkills = g_ownerDB.Item(League.CoachLoaded).loadDataListSQL("SELECT RecruitID, TimesScouted FROM RecruitSkills")
                    For Each aThisKey In xSkills
                        If aThisKey("RecruitID") = iPlayers(i) And aThisKey("TimesScouted") > 0 Then
                            bHasSkills = True
                        End If
                    Next
                Else
                    bHasSkills = False
                End If
                If bHasSkills Then
                    ' Each stored skill is a running total over all scouting attempts. Dividing by
                    ' TimesScouted and truncating with Int gives the average that is graded. For
                    ' example, Scoring of 150 over 3 attempts averages 50, which is an A+, and an
                    ' average of 36 is a B. Each skill below has its own thresholds for the
                    ' thirteen grades from A+ to F.
                    xSkills = g_ownerDB.Item(League.CoachLoaded).loadDataListSQL("SELECT * FROM RecruitSkills WHERE RecruitID = " & iPlayers(i))
                    iTriedScouting = xSkills(0)("TimesScouted")
                    iTriedSkill = Int(xSkills(0)("Scoring") / iTriedScouting)
                    If iTriedSkill >= 50 Then
                        sSkills(1) = "A+"
                    ElseIf iTriedSkill >= 45 Then
                        sSkills(1) = "A"
                    ElseIf iTriedSkill >= 40 Then
                        sSkills(1) = "A-"
                    ElseIf iTriedSkill >= 37 Then
                        sSkills(1) = "B+"
                    ElseIf iTriedSkill >= 34 Then
                        sSkills(1) = "B"
                    ElseIf iTriedSkill >= 30 Then
                        sSkills(1) = "B-"
                    ElseIf iTriedSkill >= 27 Then
                        sSkills(1) = "C+"
                    ElseIf iTriedSkill >= 24 Then
                        sSkills(1) = "C"
                    ElseIf iTriedSkill >= 20 Then
                        sSkills(1) = "C-"
                    ElseIf iTriedSkill >= 17 Then
                        sSkills(1) = "D+"
                    ElseIf iTriedSkill >= 14 Then
                        sSkills(1) = "D"
                    ElseIf iTriedSkill >= 10 Then
                        sSkills(1) = "D-"
                    Else
                        sSkills(1) = "F"
                    End If

                    ' Passing uses tighter bands: 45 or more is A+, and the grades below are
                    ' mostly two or three points apart, ending at D- for 18.
                    iTriedSkill = Int(xSkills(0)("Passing") / iTriedScouting)
                    If iTriedSkill >= 45 Then
                        sSkills(2) = "A+"
                    ElseIf iTriedSkill >= 42 Then
                        sSkills(2) = "A"
                    ElseIf iTriedSkill >= 40 Then
                        sSkills(2) = "A-"
                    ElseIf iTriedSkill >= 38 Then
                        sSkills(2) = "B+"
                    ElseIf iTriedSkill >= 36 Then
                        sSkills(2) = "B"
                    ElseIf iTriedSkill >= 34 Then
                        sSkills(2) = "B-"
                    ElseIf iTriedSkill >= 32 Then
                        sSkills(2) = "C+"
                    ElseIf iTriedSkill >= 30 Then
                        sSkills(2) = "C"
                    ElseIf iTriedSkill >= 27 Then
                        sSkills(2) = "C-"
                    ElseIf iTriedSkill >= 24 Then
                        sSkills(2) = "D+"
                    ElseIf iTriedSkill >= 20 Then
                        sSkills(2) = "D"
                    ElseIf iTriedSkill >= 18 Then
                        sSkills(2) = "D-"
                    Else
                        sSkills(2) = "F"
                    End If

                    ' Handling uses a higher scale, from 85 for A+ down to 40 for D-. An average
                    ' of 70 lands at B, since B covers 68 to 70.
                    iTriedSkill = Int(xSkills(0)("Handling") / iTriedScouting)
                    If iTriedSkill >= 85 Then
                        sSkills(3) = "A+"
                    ElseIf iTriedSkill >= 80 Then
                        sSkills(3) = "A"
                    ElseIf iTriedSkill >= 75 Then
                        sSkills(3) = "A-"
                    ElseIf iTriedSkill >= 71 Then
                        sSkills(3) = "B+"
                    ElseIf iTriedSkill >= 68 Then
                        sSkills(3) = "B"
                    ElseIf iTriedSkill >= 65 Then
                        sSkills(3) = "B-"
                    ElseIf iTriedSkill >= 60 Then
                        sSkills(3) = "C+"
                    ElseIf iTriedSkill >= 55 Then
                        sSkills(3) = "C"
                    ElseIf iTriedSkill >= 50 Then
                        sSkills(3) = "C-"
                    ElseIf iTriedSkill >= 47 Then
                        sSkills(3) = "D+"
                    ElseIf iTriedSkill >= 44 Then
                        sSkills(3) = "D"
                    ElseIf iTriedSkill >= 40 Then
                        sSkills(3) = "D-"
                    Else
                        sSkills(3) = "F"
                    End If

                    ' Inside shooting uses a low scale: 40 is A+ and 6 still earns D-. An average
                    ' of 15 grades C-.
                    iTriedSkill = Int(xSkills(0)("InShooting") / iTriedScouting)
                    If iTriedSkill >= 40 Then
                        sSkills(4) = "A+"
                    ElseIf iTriedSkill >= 35 Then
                        sSkills(4) = "A"
                    ElseIf iTriedSkill >= 30 Then
                        sSkills(4) = "A-"
                    ElseIf iTriedSkill >= 27 Then
                        sSkills(4) = "B+"
                    ElseIf iTriedSkill >= 24 Then
                        sSkills(4) = "B"
                    ElseIf iTriedSkill >= 20 Then
                        sSkills(4) = "B-"
                    ElseIf iTriedSkill >= 18 Then
                        sSkills(4) = "C+"
                    ElseIf iTriedSkill >= 16 Then
                        sSkills(4) = "C"
                    ElseIf iTriedSkill >= 14 Then
                        sSkills(4) = "C-"
                    ElseIf iTriedSkill >= 11 Then
                        sSkills(4) = "D+"
                    ElseIf iTriedSkill >= 8 Then
                        sSkills(4) = "D"
                    ElseIf iTriedSkill >= 6 Then
                        sSkills(4) = "D-"
                    Else
                        sSkills(4) = "F"
                    End If

                    ' Outside shooting: 40 is A+ and 36 is A, then the bands drop by two points
                    ' down to 22 for C-, followed by 19, 16 and 14 for the D grades.
                    iTriedSkill = Int(xSkills(0)("OutShooting") / iTriedScouting)
                    If iTriedSkill >= 40 Then
                        sSkills(5) = "A+"
                    ElseIf iTriedSkill >= 36 Then
                        sSkills(5) = "A"
                    ElseIf iTriedSkill >= 34 Then
                        sSkills(5) = "A-"
                    ElseIf iTriedSkill >= 32 Then
                        sSkills(5) = "B+"
                    ElseIf iTriedSkill >= 30 Then
                        sSkills(5) = "B"
                    ElseIf iTriedSkill >= 28 Then
                        sSkills(5) = "B-"
                    ElseIf iTriedSkill >= 26 Then
                        sSkills(5) = "C+"
                    ElseIf iTriedSkill >= 24 Then
                        sSkills(5) = "C"
                    ElseIf iTriedSkill >= 22 Then
                        sSkills(5) = "C-"
                    ElseIf iTriedSkill >= 19 Then
                        sSkills(5) = "D+"
                    ElseIf iTriedSkill >= 16 Then
                        sSkills(5) = "D"
                    ElseIf iTriedSkill >= 14 Then
                        sSkills(5) = "D-"
                    Else
                        sSkills(5) = "F"
                    End If


                    ' Free-throw shooting and, in the second group, athleticism share one scale,
                    ' from 97 for A+ down to 60 for D-.
                    iTriedSkill = Int(xSkills(0)("FTShooting") / iTriedScouting)
                    If iTriedSkill >= 97 Then
                        sSkills(6) = "A+"
                    ElseIf iTriedSkill >= 94 Then
                        sSkills(6) = "A"
                    ElseIf iTriedSkill >= 90 Then
                        sSkills(6) = "A-"
                    ElseIf iTriedSkill >= 87 Then
                        sSkills(6) = "B+"
                    ElseIf iTriedSkill >= 84 Then
                        sSkills(6) = "B"
                    ElseIf iTriedSkill >= 80 Then
                        sSkills(6) = "B-"
                    ElseIf iTriedSkill >= 77 Then
                        sSkills(6) = "C+"
                    ElseIf iTriedSkill >= 74 Then
                        sSkills(6) = "C"
                    ElseIf iTriedSkill >= 70 Then
                        sSkills(6) = "C-"
                    ElseIf iTriedSkill >= 67 Then
                        sSkills(6) = "D+"
                    ElseIf iTriedSkill >= 64 Then
                        sSkills(6) = "D"
                    ElseIf iTriedSkill >= 60 Then
                        sSkills(6) = "D-"
                    Else
                        sSkills(6) = "F"
                    End If
                Else
                    ' Unscouted recruits get "-" in all six cells of the first group, which later
                    ' sort at -1.
                    sSkills(1) = "-" : sSkills(2) = "-" : sSkills(3) = "-" : sSkills(4) = "-" : sSkills(5) = "-" : sSkills(6) = "-"
                End If

                ' The same presence check is repeated for the second skill group. Its result
                ' matches the first check, since nothing in this method writes the table between
                ' the two reads.
                If League.CoachLoaded > 0 Then
                    bHasSkills = False
                    xSkills = g_ownerDB.Item(League.CoachLoaded).loadDataListSQL("SELECT RecruitID, TimesScouted FROM RecruitSkills")
                    For Each aThisKey In xSkills
                        If aThisKey("RecruitID") = iPlayers(i) And aThisKey("TimesScouted") > 0 Then
                            bHasSkills = True
                        End If
                    Next
                Else
                    bHasSkills = False
                End If
                If bHasSkills Then
                    xSkills = g_ownerDB.Item(League.CoachLoaded).loadDataListSQL("SELECT * FROM RecruitSkills WHERE RecruitID = " & iPlayers(i))
                    iTriedScouting = xSkills(0)("TimesScouted")
                    ' Defence bands are widest near the top: 85 is A+, 75 is A, then mostly
                    ' five-point steps down to 25 for D-.
                    iTriedSkill = Int(xSkills(0)("Defense") / iTriedScouting)
                    If iTriedSkill >= 85 Then
                        sSkills(7) = "A+"
                    ElseIf iTriedSkill >= 75 Then
                        sSkills(7) = "A"
                    ElseIf iTriedSkill >= 68 Then
                        sSkills(7) = "A-"
                    ElseIf iTriedSkill >= 64 Then
                        sSkills(7) = "B+"
                    ElseIf iTriedSkill >= 60 Then
                        sSkills(7) = "B"
                    ElseIf iTriedSkill >= 55 Then
                        sSkills(7) = "B-"
                    ElseIf iTriedSkill >= 50 Then
                        sSkills(7) = "C+"
                    ElseIf iTriedSkill >= 45 Then
                        sSkills(7) = "C"
                    ElseIf iTriedSkill >= 40 Then
                        sSkills(7) = "C-"
                    ElseIf iTriedSkill >= 35 Then
                        sSkills(7) = "D+"
                    ElseIf iTriedSkill >= 30 Then
                        sSkills(7) = "D"
                    ElseIf iTriedSkill >= 25 Then
                        sSkills(7) = "D-"
                    Else
                        sSkills(7) = "F"
                    End If

                    ' Rebounding packs its grades into narrow bands between 50 for A+ and 28 for
                    ' D-, so an average of 43 is only a B.
                    iTriedSkill = Int(xSkills(0)("Rebounding") / iTriedScouting)
                    If iTriedSkill >= 50 Then
                        sSkills(8) = "A+"
                    ElseIf iTriedSkill >= 47 Then
                        sSkills(8) = "A"
                    ElseIf iTriedSkill >= 45 Then
                        sSkills(8) = "A-"
                    ElseIf iTriedSkill >= 44 Then
                        sSkills(8) = "B+"
                    ElseIf iTriedSkill >= 42 Then
                        sSkills(8) = "B"
                    ElseIf iTriedSkill >= 40 Then
                        sSkills(8) = "B-"
                    ElseIf iTriedSkill >= 38 Then
                        sSkills(8) = "C+"
                    ElseIf iTriedSkill >= 36 Then
                        sSkills(8) = "C"
                    ElseIf iTriedSkill >= 34 Then
                        sSkills(8) = "C-"
                    ElseIf iTriedSkill >= 32 Then
                        sSkills(8) = "D+"
                    ElseIf iTriedSkill >= 30 Then
                        sSkills(8) = "D"
                    ElseIf iTriedSkill >= 28 Then
                        sSkills(8) = "D-"
                    Else
                        sSkills(8) = "F"
                    End If

                    ' Blocking runs from 60 for A+ to 25 for D-. An average of 41 gives B-.
                    iTriedSkill = Int(xSkills(0)("Blocking") / iTriedScouting)
                    If iTriedSkill >= 60 Then
                        sSkills(9) = "A+"
                    ElseIf iTriedSkill >= 55 Then
                        sSkills(9) = "A"
                    ElseIf iTriedSkill >= 50 Then
                        sSkills(9) = "A-"
                    ElseIf iTriedSkill >= 47 Then
                        sSkills(9) = "B+"
                    ElseIf iTriedSkill >= 43 Then
                        sSkills(9) = "B"
                    ElseIf iTriedSkill >= 40 Then
                        sSkills(9) = "B-"
                    ElseIf iTriedSkill >= 38 Then
                        sSkills(9) = "C+"
                    ElseIf iTriedSkill >= 36 Then
                        sSkills(9) = "C"
                    ElseIf iTriedSkill >= 34 Then
                        sSkills(9) = "C-"
                    ElseIf iTriedSkill >= 31 Then
                        sSkills(9) = "D+"
                    ElseIf iTriedSkill >= 28 Then
                        sSkills(9) = "D"
                    ElseIf iTriedSkill >= 25 Then
                        sSkills(9) = "D-"
                    Else
                        sSkills(9) = "F"
                    End If

                    ' Stealing runs from 65 for A+ to 25 for D-. An average of 50 is a B.
                    iTriedSkill = Int(xSkills(0)("Stealing") / iTriedScouting)
                    If iTriedSkill >= 65 Then
                        sSkills(10) = "A+"
                    ElseIf iTriedSkill >= 58 Then
                        sSkills(10) = "A"
                    ElseIf iTriedSkill >= 55 Then
                        sSkills(10) = "A-"
                    ElseIf iTriedSkill >= 51 Then
                        sSkills(10) = "B+"
                    ElseIf iTriedSkill >= 48 Then
                        sSkills(10) = "B"
                    ElseIf iTriedSkill >= 45 Then
                        sSkills(10) = "B-"
                    ElseIf iTriedSkill >= 41 Then
                        sSkills(10) = "C+"
                    ElseIf iTriedSkill >= 37 Then
                        sSkills(10) = "C"
                    ElseIf iTriedSkill >= 34 Then
                        sSkills(10) = "C-"
                    ElseIf iTriedSkill >= 31 Then
                        sSkills(10) = "D+"
                    ElseIf iTriedSkill >= 28 Then
                        sSkills(10) = "D"
                    ElseIf iTriedSkill >= 25 Then
                        sSkills(10) = "D-"
                    Else
                        sSkills(10) = "F"
                    End If

                    iTriedSkill = Int(xSkills(0)("Athletic") / iTriedScouting)
                    If iTriedSkill >= 97 Then
                        sSkills(11) = "A+"
                    ElseIf iTriedSkill >= 94 Then
                        sSkills(11) = "A"
                    ElseIf iTriedSkill >= 90 Then
                        sSkills(11) = "A-"
                    ElseIf iTriedSkill >= 87 Then
                        sSkills(11) = "B+"
                    ElseIf iTriedSkill >= 84 Then
                        sSkills(11) = "B"
                    ElseIf iTriedSkill >= 80 Then
                        sSkills(11) = "B-"
                    ElseIf iTriedSkill >= 77 Then
                        sSkills(11) = "C+"
                    ElseIf iTriedSkill >= 74 Then
                        sSkills(11) = "C"
                    ElseIf iTriedSkill >= 70 Then
                        sSkills(11) = "C-"
                    ElseIf iTriedSkill >= 67 Then
                        sSkills(11) = "D+"
                    ElseIf iTriedSkill >= 64 Then
                        sSkills(11) = "D"
                    ElseIf iTriedSkill >= 60 Then
                        sSkills(11) = "D-"
                    Else
                        sSkills(11) = "F"
                    End If

                    ' The twelfth grade is not averaged. It grades the recruit's scouted credits
                    ' for the loaded coach's TeamID directly, from 1200 for A+ down to 140 for D-.
                    ' For example, 640 credits is a B. This grade fills the OVR column.
                    If curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 1200 Then
                        sSkills(12) = "A+"
                    ElseIf curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 1000 Then
                        sSkills(12) = "A"
                    ElseIf curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 850 Then
                        sSkills(12) = "A-"
                    ElseIf curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 750 Then
                        sSkills(12) = "B+"
                    ElseIf curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 630 Then
                        sSkills(12) = "B"
                    ElseIf curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 500 Then
                        sSkills(12) = "B-"
                    ElseIf curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 400 Then
                        sSkills(12) = "C+"
                    ElseIf curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 300 Then
                        sSkills(12) = "C"
                    ElseIf curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 260 Then
                        sSkills(12) = "C-"
                    ElseIf curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 220 Then
                        sSkills(12) = "D+"
                    ElseIf curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 180 Then
                        sSkills(12) = "D"
                    ElseIf curr.GetScoutedCredits(CoachList.Item(League.CoachLoaded).TeamID) >= 140 Then
                        sSkills(12) = "D-"
                    Else
                        sSkills(12) = "F"
                    End If

                Else
                    ' Without scouting data the second group and the credits grade are all "-".
                    sSkills(7) = "-" : sSkills(8) = "-" : sSkills(9) = "-" : sSkills(10) = "-" : sSkills(11) = "-" : sSkills(12) = "-"
                End If

                ' bFound flags a recruit already placed in any of this team's action slots: 10
                ' game-tape slots, 3 live-scouting slots, 3 hosting slots and 4 visiting slots. It
                ' feeds the hidden doingaction column.
                bFound = False
                For m = 1 To 10
                    If TeamList.Item(iTeam).GetGameTapes(m) = iPlayers(i) Then bFound = True
                Next
                For m = 1 To 3
                    If TeamList.Item(iTeam).GetScoutLive(m) = iPlayers(i) Then bFound = True
                    If TeamList.Item(iTeam).GetHosting(m) = iPlayers(i) Then bFound = True
                Next
                For m = 1 To 4
                    If TeamList.Item(iTeam).GetVisiting(m) = iPlayers(i) Then bFound = True
                Next

                ' Converts each letter grade to a sort number, from 12 for A+ down to 0 for F, for
                ' the data-sort attributes. A "-" matches none of them and keeps -1.
                For k = 1 To 12
                    If sSkills(k) = "A+" Then
                        iSkills(k) = 12
                    ElseIf sSkills(k) = "A" Then
                        iSkills(k) = 11
                    ElseIf sSkills(k) = "A-" Then
                        iSkills(k) = 10
                    ElseIf sSkills(k) = "B+" Then
                        iSkills(k) = 9
                    ElseIf sSkills(k) = "B" Then
                        iSkills(k) = 8
                    ElseIf sSkills(k) = "B-" Then
                        iSkills(k) = 7
                    ElseIf sSkills(k) = "C+" Then
                        iSkills(k) = 6
                    ElseIf sSkills(k) = "C" Then
                        iSkills(k) = 5
                    ElseIf sSkills(k) = "C-" Then
                        iSkills(k) = 4
                    ElseIf sSkills(k) = "D+" Then
                        iSkills(k) = 3
                    ElseIf sSkills(k) = "D" Then
                        iSkills(k) = 2
                    ElseIf sSkills(k) = "D-" Then
                        iSkills(k) = 1
                    ElseIf sSkills(k) = "F" Then
                        iSkills(k) = 0
                    End If
                Next

                ' A full name longer than 17 characters is shortened to the trimmed first initial,
                ' a period and the last name.
                sLS = curr.GetFirstName & " " & curr.GetLastName
                If sLS.Length > 17 Then
                    sLS = Trim(Mid(curr.GetFirstName, 1, 1)) & ". " & curr.GetLastName
                End If

                ' Three row variants with identical cells. A committed recruit gets a dark
                ' background unless the availability filter is 3. Otherwise the last cell is 1
                ' when bFound is set, else 0. A committed recruit who is also in an action slot
                ' takes the first variant, so his flag is 0.
                If curr.CommittedTeam > 0 And iSelectAvail <> 3 Then
                    'Grey Out Recruit:
                    sb.Append("<tr style='background-color:#111111'><td>" & curr.RecruitID & "</td><td data-sort=" & curr.Position & ">" & ConvertPosition(curr.Position) &
                        "</td><td data-sort=" & curr.GetLastName & "><a recruitID=" & curr.RecruitID & " class='recruit-link'>" & sLS & "</a></td><td data-sort=" & curr.Height & ">" & curr.GetDisplayHeight &
                        "</td><td>" & curr.Weight & "</td><td>" & sState & "</td><td>" & rp & "</td><td>" & sSAT(1) & "</td><td>" & sSAT(2) & "</td><td data-sort=" & iSAT(3) & ">" & sSAT(3) &
                        "</td><td data-sort=" & rbg_gpa & ">" & rGPA & "</td><td data-sort=" & rbg_sat & ">" & rSAT & "</td><td>" & rClass &
                        "</td><td>" & Format(curr.PPG, "0.0") & "</td><td>" & Format(curr.APG, "0.0") & "</td><td>" & Format(curr.RPG, "0.0") & "</td><td>" & Format(curr.BPG, "0.0") & "</td><td>" & Format(curr.SPG, "0.0") &
                        "</td><td data-sort=" & iSkills(1) & ">" & sSkills(1) & "</td><td data-sort=" & iSkills(2) & ">" & sSkills(2) & "</td><td data-sort=" & iSkills(3) & ">" & sSkills(3) &
                        "</td><td data-sort=" & iSkills(4) & ">" & sSkills(4) & "</td><td data-sort=" & iSkills(5) & ">" & sSkills(5) & "</td><td data-sort=" & iSkills(6) & ">" & sSkills(6) &
                        "</td><td data-sort=" & iSkills(7) & ">" & sSkills(7) & "</td><td data-sort=" & iSkills(8) & ">" & sSkills(8) & "</td><td data-sort=" & iSkills(9) & ">" & sSkills(9) &
                        "</td><td data-sort=" & iSkills(10) & ">" & sSkills(10) & "</td><td data-sort=" & iSkills(11) & ">" & sSkills(11) & "</td><td data-sort=" & iSkills(12) & ">" & sSkills(12) &
                        "</td><td data-sort=" & dInterest & ">" & rInt & "</td><td>" & rVerbal & "</td><td>0</td></tr>")
                ElseIf bFound = True Then
                    'Scouted Line
                    sb.Append("<tr><td>" & curr.RecruitID & "</td><td data-sort=" & curr.Position & ">" & ConvertPosition(curr.Position) &
                        "</td><td data-sort=" & curr.GetLastName & "><a recruitID=" & curr.RecruitID & " class='recruit-link'>" & sLS & "</a></td><td data-sort=" & curr.Height & ">" & curr.GetDisplayHeight &
                        "</td><td>" & curr.Weight & "</td><td>" & sState & "</td><td>" & rp & "</td><td>" & sSAT(1) & "</td><td>" & sSAT(2) & "</td><td data-sort=" & iSAT(3) & ">" & sSAT(3) &
                        "</td><td data-sort=" & rbg_gpa & ">" & rGPA & "</td><td data-sort=" & rbg_sat & ">" & rSAT & "</td><td>" & rClass &
                        "</td><td>" & Format(curr.PPG, "0.0") & "</td><td>" & Format(curr.APG, "0.0") & "</td><td>" & Format(curr.RPG, "0.0") & "</td><td>" & Format(curr.BPG, "0.0") & "</td><td>" & Format(curr.SPG, "0.0") &
                        "</td><td data-sort=" & iSkills(1) & ">" & sSkills(1) & "</td><td data-sort=" & iSkills(2) & ">" & sSkills(2) & "</td><td data-sort=" & iSkills(3) & ">" & sSkills(3) &
                        "</td><td data-sort=" & iSkills(4) & ">" & sSkills(4) & "</td><td data-sort=" & iSkills(5) & ">" & sSkills(5) & "</td><td data-sort=" & iSkills(6) & ">" & sSkills(6) &
                        "</td><td data-sort=" & iSkills(7) & ">" & sSkills(7) & "</td><td data-sort=" & iSkills(8) & ">" & sSkills(8) & "</td><td data-sort=" & iSkills(9) & ">" & sSkills(9) &
                        "</td><td data-sort=" & iSkills(10) & ">" & sSkills(10) & "</td><td data-sort=" & iSkills(11) & ">" & sSkills(11) & "</td><td data-sort=" & iSkills(12) & ">" & sSkills(12) &
                        "</td><td data-sort=" & dInterest & ">" & rInt & "</td><td>" & rVerbal & "</td><td>1</td></tr>")
                Else
                    sb.Append("<tr><td>" & curr.RecruitID & "</td><td data-sort=" & curr.Position & ">" & ConvertPosition(curr.Position) &
                        "</td><td data-sort=" & curr.GetLastName & "><a recruitID=" & curr.RecruitID & " class='recruit-link'>" & sLS & "</a></td><td data-sort=" & curr.Height & ">" & curr.GetDisplayHeight &
                        "</td><td>" & curr.Weight & "</td><td>" & sState & "</td><td>" & rp & "</td><td>" & sSAT(1) & "</td><td>" & sSAT(2) & "</td><td data-sort=" & iSAT(3) & ">" & sSAT(3) &
                        "</td><td data-sort=" & rbg_gpa & ">" & rGPA & "</td><td data-sort=" & rbg_sat & ">" & rSAT & "</td><td>" & rClass &
                        "</td><td>" & Format(curr.PPG, "0.0") & "</td><td>" & Format(curr.APG, "0.0") & "</td><td>" & Format(curr.RPG, "0.0") & "</td><td>" & Format(curr.BPG, "0.0") & "</td><td>" & Format(curr.SPG, "0.0") &
                        "</td><td data-sort=" & iSkills(1) & ">" & sSkills(1) & "</td><td data-sort=" & iSkills(2) & ">" & sSkills(2) & "</td><td data-sort=" & iSkills(3) & ">" & sSkills(3) &
                        "</td><td data-sort=" & iSkills(4) & ">" & sSkills(4) & "</td><td data-sort=" & iSkills(5) & ">" & sSkills(5) & "</td><td data-sort=" & iSkills(6) & ">" & sSkills(6) &
                        "</td><td data-sort=" & iSkills(7) & ">" & sSkills(7) & "</td><td data-sort=" & iSkills(8) & ">" & sSkills(8) & "</td><td data-sort=" & iSkills(9) & ">" & sSkills(9) &
                        "</td><td data-sort=" & iSkills(10) & ">" & sSkills(10) & "</td><td data-sort=" & iSkills(11) & ">" & sSkills(11) & "</td><td data-sort=" & iSkills(12) & ">" & sSkills(12) &
                        "</td><td data-sort=" & dInterest & ">" & rInt & "</td><td>" & rVerbal & "</td><td>0</td></tr>")
                End If
                ' CardOrder receives the ids in row order, indexed from 1; ClearCardOrder reset it
                ' at the start of the method.
                CardOrder(i) = iPlayers(i)
                curr = Nothing
            Next
        End If
        sb.Append("</tbody>")
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Stores the page's data toggle in LastRecView so that returnItems can send it back on the
    ''' next load. Returns nothing to the page.
    ''' </summary>
    Public Function loadUpdateDataToggle(webui As WebUI, jsonObj As Object) As Object

        LastRecView = getValueFromJSDataObject(jsonObj, "datatoggle", Nothing)
        Return Nothing

    End Function

    ''' <summary>
    ''' Empties both 50-slot lists for the current team when the user is the team's first coach or
    ''' the coach in the slot named by GetAssignedCoach(1). As in the other action handlers, showmsg
    ''' Y means success with a message, N means a refused request with a message, and X means
    ''' nothing was done and nothing is shown.
    ''' </summary>
    Public Function loadClearAllActions(webui As WebUI, jsonObj As Object) As Object
        Dim j As Integer
        Dim sDetails As String
        Dim rMessage As String
        Dim aMessage As New Dictionary(Of String, Object)

        If iTeam > 0 Then
            If TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
                For j = 1 To 50
                    TeamList.Item(iTeam).SetCallList(0, j)
                    TeamList.Item(iTeam).SetWatchList(0, j)
                Next j

                sDetails = "Your call and watch lists have been cleared"
                aMessage.Add("showmsg", "Y")
                aMessage.Add("action", sDetails)
            Else
                aMessage.Add("showmsg", "X")
                aMessage.Add("action", "")
            End If
        Else
            aMessage.Add("showmsg", "X")
            aMessage.Add("action", "")
        End If

        Return aMessage
    End Function

    ''' <summary>
    ''' Saves only the sort column when the user re-sorts the table. It uses the same storage split
    ''' as loadRecruits: the RecruitSettings table for multiplayer leagues and League.LastColSort
    ''' otherwise.
    ''' </summary>
    Public Function loadSaveCol(webui As WebUI, jsonObj As Object) As Object
        Dim iColumn As Integer
        iColumn = getValueFromJSDataObject(jsonObj, "colsort", Nothing)

        If League.IsMPLeague Then
            Dim constr As String = "Data Source=" + My.Application.Info.DirectoryPath + "/app/data/gamesettings.db"
            Dim cmd As New Data.SQLite.SQLiteCommand()
            cmd.Connection = New Data.SQLite.SQLiteConnection(constr)
            cmd.Connection.Open()

            ' A fresh command is built, so the parameter is added here rather than reused as in
            ' loadRecruits.
            cmd.CommandText = "UPDATE RecruitSettings SET LastColSort = @value" : cmd.Parameters.AddWithValue("@value", iColumn) : cmd.ExecuteNonQuery()
            cmd.Connection.Close()
            cmd.Dispose()
        Else
            League.LastColSort = iColumn
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Adds the selected recruit to the first empty call-list slot unless he is already listed.
    ''' Because the list is packed from slot 1, the slot used equals the new count, which goes to
    ''' the call label: adding into slot 8 shows 8/50. A list with no empty slot returns N with a
    ''' full-list message.
    ''' </summary>
    Public Function loadAddCall(webui As WebUI, jsonObj As Object) As Object
        Dim j As Integer
        Dim sDetails As String
        Dim rMessage As String
        Dim aMessage As New Dictionary(Of String, Object)
        Dim bFound As Boolean
        Dim bAdded As Boolean
        Dim iLastCount As Integer

        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)
        ' Permission test shared by the action handlers. And binds tighter than Or, so it reads
        ' (id > 0 And the user is the first coach) Or the user is the assigned coach; the id check
        ' therefore applies only to the first-coach branch.
        If iSelectedPlayer > 0 And TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
            bFound = False
            For j = 1 To 50
                If TeamList.Item(iTeam).GetCallList(j) = iSelectedPlayer Then bFound = True
            Next j

            If bFound = False Then
                bAdded = False
                iLastCount = 50
                For j = 1 To 50
                    If TeamList.Item(iTeam).GetCallList(j) = 0 Then
                        TeamList.Item(iTeam).SetCallList(iSelectedPlayer, j)
                        rMessage = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " has been added to the call list"
                        aMessage.Add("showmsg", "Y")
                        aMessage.Add("action", rMessage)
                        iLastCount = j
                        j = 50
                        bAdded = True
                        webui.html("#labCalls", iLastCount & "/50", False)
                    End If
                Next j
                If bAdded = False Then
                    rMessage = "The call list is full"
                    aMessage.Add("showmsg", "N")
                    aMessage.Add("action", rMessage)
                End If
            Else
                rMessage = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " is already on the call list"
                aMessage.Add("showmsg", "N")
                aMessage.Add("action", rMessage)
            End If
        Else
            aMessage.Add("showmsg", "X")
            aMessage.Add("action", "")
        End If

        Return aMessage
    End Function

    ''' <summary>
    ''' Watch-list counterpart of loadAddCall, with the same duplicate and full-list handling. No
    ''' label is refreshed, since only the call count is shown on the page.
    ''' </summary>
    Public Function loadAddWatch(webui As WebUI, jsonObj As Object) As Object
        Dim j As Integer
        Dim sDetails As String
        Dim rMessage As String
        Dim aMessage As New Dictionary(Of String, Object)
        Dim bFound As Boolean
        Dim bAdded As Boolean

        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)
        If iSelectedPlayer > 0 And TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
            bFound = False
            For j = 1 To 50
                If TeamList.Item(iTeam).GetWatchList(j) = iSelectedPlayer Then bFound = True
            Next j

            If bFound = False Then
                bAdded = False
                For j = 1 To 50
                    If TeamList.Item(iTeam).GetWatchList(j) = 0 Then
                        TeamList.Item(iTeam).SetWatchList(iSelectedPlayer, j)
                        rMessage = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " has been added to the watch list"
                        aMessage.Add("showmsg", "Y")
                        aMessage.Add("action", rMessage)
                        j = 50
                        bAdded = True
                    End If
                Next j
                If bAdded = False Then
                    rMessage = "The watch list is full"
                    aMessage.Add("showmsg", "N")
                    aMessage.Add("action", rMessage)
                End If
            Else
                rMessage = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " is already on the watch list"
                aMessage.Add("showmsg", "N")
                aMessage.Add("action", rMessage)
            End If
        Else
            aMessage.Add("showmsg", "X")
            aMessage.Add("action", "")
        End If

        Return aMessage
    End Function

    ''' <summary>
    ''' Adds the recruit to both lists in one step, but only when he is on neither; if either list
    ''' already holds him the request is refused. Each list is filled on its own, so a full call
    ''' list still lets the watch add succeed. The message reports which lists took him, and N is
    ''' returned only when both were full.
    ''' </summary>
    Public Function loadAddBoth(webui As WebUI, jsonObj As Object) As Object
        Dim i As Integer
        Dim sDetails As String
        Dim rMessage As String
        Dim aMessage As New Dictionary(Of String, Object)
        Dim bFound As Boolean
        Dim bAdded As Boolean
        Dim bAnswer As Boolean
        Dim iLastCount As Integer

        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)
        If iSelectedPlayer > 0 And TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
            bFound = False
            bAdded = False
            bAnswer = False
            ' One pass checks the same slot index of both lists.
            For i = 1 To 50
                If TeamList.Item(iTeam).GetCallList(i) = iSelectedPlayer Then bFound = True
                If TeamList.Item(iTeam).GetWatchList(i) = iSelectedPlayer Then bFound = True
            Next i

            If bFound = False Then
                bAdded = False
                iLastCount = 50
                For i = 1 To 50
                    If TeamList.Item(iTeam).GetCallList(i) = 0 Then
                        TeamList.Item(iTeam).SetCallList(iSelectedPlayer, i)
                        iLastCount = i
                        i = 50
                        bAdded = True
                        webui.html("#labCalls", iLastCount & "/50", False)
                    End If
                Next i
                For i = 1 To 50
                    If TeamList.Item(iTeam).GetWatchList(i) = 0 Then
                        TeamList.Item(iTeam).SetWatchList(iSelectedPlayer, i)
                        i = 50
                        bAnswer = True
                    End If
                Next i
                If bAdded And bAnswer Then
                    rMessage = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " has been added to both lists"
                    aMessage.Add("showmsg", "Y")
                    aMessage.Add("action", rMessage)
                ElseIf bAdded And bAnswer = False Then
                    rMessage = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " has been added to the call list only"
                    aMessage.Add("showmsg", "Y")
                    aMessage.Add("action", rMessage)
                ElseIf bAdded = False And bAnswer Then
                    rMessage = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " has been added to the watch list only"
                    aMessage.Add("showmsg", "Y")
                    aMessage.Add("action", rMessage)
                Else
                    rMessage = "Both lists are already full"
                    aMessage.Add("showmsg", "N")
                    aMessage.Add("action", rMessage)
                End If
            Else
                rMessage = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " is already on one of the lists"
                aMessage.Add("showmsg", "N")
                aMessage.Add("action", rMessage)
            End If
        Else
            aMessage.Add("showmsg", "X")
            aMessage.Add("action", "")
        End If

        Return aMessage
    End Function

    ''' <summary>
    ''' Removes the recruit from both lists by shifting every later entry one slot left and zeroing
    ''' slot 50. This keeps the lists packed, which the counting in OnLoadEnd and loadAddCall relies
    ''' on. For example, removing the id in slot 3 of a list filled to slot 8 moves slots 4 to 8
    ''' into 3 to 7, and the label then reads 7/50. The success message is returned even when he was
    ''' on neither list.
    ''' </summary>
    Public Function loadRemoveBoth(webui As WebUI, jsonObj As Object) As Object
        Dim j As Integer
        Dim sDetails As String
        Dim rMessage As String
        Dim aMessage As New Dictionary(Of String, Object)
        Dim iLastCount As Integer

        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)
        If iSelectedPlayer > 0 And TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
            For j = 1 To 50
                If TeamList.Item(iTeam).GetCallList(j) = iSelectedPlayer Then
                    For k = j To 49
                        TeamList.Item(iTeam).SetCallList(TeamList.Item(iTeam).GetCallList(k + 1), k)
                    Next
                    TeamList.Item(iTeam).SetCallList(0, 50)
                    j = 50
                End If
            Next j
            For j = 1 To 50
                If TeamList.Item(iTeam).GetWatchList(j) = iSelectedPlayer Then
                    For k = j To 49
                        TeamList.Item(iTeam).SetWatchList(TeamList.Item(iTeam).GetWatchList(k + 1), k)
                    Next
                    TeamList.Item(iTeam).SetWatchList(0, 50)
                    j = 50
                End If
            Next j
            ' Recounts the call list after removal by finding the first empty slot, the same way
            ' OnLoadEnd does.
            iLastCount = 50
            For j = 1 To 50
                If TeamList.Item(iTeam).GetCallList(j) = 0 Then
                    iLastCount = j - 1
                    j = 50
                End If
            Next j
            webui.html("#labCalls", iLastCount & "/50", False)
            rMessage = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " has been removed from the lists"
            aMessage.Add("showmsg", "Y")
            aMessage.Add("action", rMessage)
        Else
            aMessage.Add("showmsg", "X")
            aMessage.Add("action", "")
        End If

        Return aMessage

    End Function


    ''' <summary>
    ''' Marks the offer on the recruit for this team and takes one scholarship from the team's
    ''' count, refreshing the label. No count check is made here. loadRecruitPlayer gives the offer
    ''' button its id only while ScholarshipsAvail is above 0 and the user is the first coach.
    ''' </summary>
    Public Function loadOfferScholarship(webui As WebUI, jsonObj As Object) As Object
        Dim aMessage As New Dictionary(Of String, Object)
        Dim rMessage As String

        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)
        If iSelectedPlayer > 0 And TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
            RecruitList.Item(iSelectedPlayer).SetScholarshipOffer(True, iTeam)
            TeamList.Item(iTeam).ScholarshipsAvail = TeamList.Item(iTeam).ScholarshipsAvail - 1
            webui.html("#labScholarships", TeamList.Item(iTeam).ScholarshipsAvail, False)

            rMessage = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " has been offered a scholarship!"
            aMessage.Add("showmsg", "Y")
            aMessage.Add("action", rMessage)
        Else
            aMessage.Add("showmsg", "X")
            aMessage.Add("action", "")
        End If

        Return aMessage
    End Function

    ''' <summary>
    ''' Withdraws the offer, costs 40 interest with this team, clears the recruit's verbal, signing
    ''' and committed team if he committed to this team, and returns the scholarship to the pool.
    ''' </summary>
    Public Function loadRevokeScholarship(webui As WebUI, jsonObj As Object) As Object
        Dim aMessage As New Dictionary(Of String, Object)
        Dim rMessage As String
        Dim r As clsRecruit

        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)
        If iSelectedPlayer > 0 And TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
            r = RecruitList.Item(iSelectedPlayer)
            r.SetScholarshipOffer(False, iTeam)
            r.SetInterest(r.GetInterest(iTeam) - 40, iTeam)
            ' Only a commitment to this team is undone; a recruit committed elsewhere keeps his
            ' commitment, and only the interest penalty and the offer flag change.
            If r.CommittedTeam = iTeam Then
                r.Verbal = False
                r.Signed = False
                r.CommittedTeam = 0
            End If
            TeamList.Item(iTeam).ScholarshipsAvail = TeamList.Item(iTeam).ScholarshipsAvail + 1
            webui.html("#labScholarships", TeamList.Item(iTeam).ScholarshipsAvail, False)

            rMessage = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " has had his scholarship offer revoked!"
            aMessage.Add("showmsg", "Y")
            aMessage.Add("action", rMessage)
        Else
            aMessage.Add("showmsg", "X")
            aMessage.Add("action", "")
        End If


        Return aMessage
    End Function

    ''' <summary>
    ''' Puts the recruit into the first empty of 10 game-tape slots and charges iCosts(2), the film
    ''' cost set when loadRecruitPlayer built this recruit's panel. loadRecruitPlayer enables the
    ''' button only while slot 10 is empty and the budget covers the cost.
    ''' </summary>
    Public Function loadGameTape(webui As WebUI, jsonObj As Object) As Object
        Dim aMessage As New Dictionary(Of String, Object)
        Dim rMessage As String

        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)

        If iSelectedPlayer > 0 And TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
            Dim i As Integer
            Dim bFound As Boolean
            Dim sDetails As String

            For j = 1 To 10
                If TeamList.Item(iTeam).GetGameTapes(j) = 0 Then
                    TeamList.Item(iTeam).SetGameTapes(iSelectedPlayer, j)
                    j = 10
                End If
            Next j
            ' The budget may be reduced here without a floor; the panel's budget check is what
            ' stops a booking that costs more than the team has.
            TeamList.Item(iTeam).CurrentBudget = TeamList.Item(iTeam).CurrentBudget - iCosts(2)
            If TeamList.Item(iTeam).CurrentBudget >= 1000 Then
                webui.html("#labBudget", "$" & Format(TeamList.Item(iTeam).CurrentBudget, "0,000"), False)
            Else
                webui.html("#labBudget", "$" & TeamList.Item(iTeam).CurrentBudget, False)
            End If
            sDetails = "We will watch game film of " & RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName

            aMessage.Add("showmsg", "Y")
            aMessage.Add("action", sDetails)

        Else
            aMessage.Add("showmsg", "X")
            aMessage.Add("action", "")
        End If

        Return aMessage
    End Function

    ''' <summary>
    ''' Live-scouting counterpart of loadGameTape. It uses 3 slots and charges the distance-based
    ''' cost iCosts(3) set by loadRecruitPlayer.
    ''' </summary>
    Public Function loadLiveGame(webui As WebUI, jsonObj As Object) As Object
        Dim aMessage As New Dictionary(Of String, Object)
        Dim rMessage As String

        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)

        If iSelectedPlayer > 0 And TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
            Dim i As Integer
            Dim bFound As Boolean
            Dim sDetails As String

            For j = 1 To 3
                If TeamList.Item(iTeam).GetScoutLive(j) = 0 Then
                    TeamList.Item(iTeam).SetScoutLive(iSelectedPlayer, j)
                    j = 3
                End If
            Next j
            TeamList.Item(iTeam).CurrentBudget = TeamList.Item(iTeam).CurrentBudget - iCosts(3)
            If TeamList.Item(iTeam).CurrentBudget >= 1000 Then
                webui.html("#labBudget", "$" & Format(TeamList.Item(iTeam).CurrentBudget, "0,000"), False)
            Else
                webui.html("#labBudget", "$" & TeamList.Item(iTeam).CurrentBudget, False)
            End If
            sDetails = "We will scout " & RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " in person"
            aMessage.Add("showmsg", "Y")
            aMessage.Add("action", sDetails)
        Else
            aMessage.Add("showmsg", "X")
            aMessage.Add("action", "")
        End If

        Return aMessage
    End Function

    ''' <summary>
    ''' Schedules a campus visit if the recruit agrees. Agreement depends on his first WSSN rank,
    ''' then on distance and on the sum of current and historical prestige. A yes still fails when
    ''' he has already visited or is already in a hosting slot. On success the first empty of 3
    ''' slots takes him and iCosts(4) is charged.
    ''' </summary>
    Public Function loadHost(webui As WebUI, jsonObj As Object) As Object
        Dim aMessage As New Dictionary(Of String, Object)
        Dim rMessage As String

        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)

        If iSelectedPlayer > 0 And TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
            Dim j As Integer
            Dim bFound As Boolean
            Dim sDetails As String

            Dim bOK As Boolean
            ' bOK starts False. Rank above 1000 agrees only from the team's own state; rank 301 to
            ' 1000 from the same or a close state. Rank 300 or better (0 included) depends on
            ' prestige: a sum of 60 or more always agrees. A sum of 40 to 59 agrees for a close
            ' state, on a 1 to 100 roll no higher than the sum minus 10, or with interest above 1.
            ' Below 40, he agrees from the same state, or from a close state on a roll no higher
            ' than the sum minus 15 or with interest above 1.
            If RecruitList.Item(iSelectedPlayer).GetWSSNRank(1) > 1000 Then
                If RecruitList.Item(iSelectedPlayer).GetHomeState = TeamList.Item(iTeam).GetState Then
                    bOK = True
                End If
            ElseIf RecruitList.Item(iSelectedPlayer).GetWSSNRank(1) > 300 Then
                If RecruitList.Item(iSelectedPlayer).GetHomeState = TeamList.Item(iTeam).GetState Or GetCloseStates(TeamList.Item(iTeam).GetState, RecruitList.Item(iSelectedPlayer).GetHomeState) Then
                    bOK = True
                End If
            Else
                bOK = False
                If TeamList.Item(iTeam).CurrentPrestige + TeamList.Item(iTeam).HistoricalPrestige >= 60 Then
                    bOK = True
                ElseIf TeamList.Item(iTeam).CurrentPrestige + TeamList.Item(iTeam).HistoricalPrestige >= 40 Then
                    If GetCloseStates(TeamList.Item(iTeam).GetState, RecruitList.Item(iSelectedPlayer).GetHomeState) Then
                        bOK = True
                    ElseIf RandomRange(1, 100) <= TeamList.Item(iTeam).CurrentPrestige + TeamList.Item(iTeam).HistoricalPrestige - 10 Then
                        bOK = True
                    ElseIf RecruitList.Item(iSelectedPlayer).GetInterest(iTeam) > 1 Then
                        bOK = True
                    End If
                Else
                    If RecruitList.Item(iSelectedPlayer).GetHomeState = TeamList.Item(iTeam).GetState Then
                        bOK = True
                    ElseIf GetCloseStates(TeamList.Item(iTeam).GetState, RecruitList.Item(iSelectedPlayer).GetHomeState) Then
                        If RandomRange(1, 100) <= TeamList.Item(iTeam).CurrentPrestige + TeamList.Item(iTeam).HistoricalPrestige - 15 Then
                            bOK = True
                        ElseIf RecruitList.Item(iSelectedPlayer).GetInterest(iTeam) > 1 Then
                            bOK = True
                        End If
                    End If
                End If
            End If

            If bOK Then
                ' A recruit who has already visited is refused before the slot search, so no cost
                ' is charged.
                If RecruitList.Item(iSelectedPlayer).GetVisited(iTeam) Then
                    sDetails = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " has already visited our school."
                    aMessage.Add("showmsg", "N")
                    aMessage.Add("action", sDetails)
                Else
                    bFound = False
                    For j = 1 To 3
                        ' The duplicate check scans all 3 hosting slots before a new one is taken.
                        If TeamList.Item(iTeam).GetHosting(j) = iSelectedPlayer Then bFound = True
                    Next j
                    If bFound = False Then
                        For j = 1 To 3
                            If TeamList.Item(iTeam).GetHosting(j) = 0 Then
                                TeamList.Item(iTeam).SetHosting(iSelectedPlayer, j)
                                j = 3
                            End If
                        Next j
                        TeamList.Item(iTeam).CurrentBudget = TeamList.Item(iTeam).CurrentBudget - iCosts(4)
                        If TeamList.Item(iTeam).CurrentBudget >= 1000 Then
                            webui.html("#labBudget", "$" & Format(TeamList.Item(iTeam).CurrentBudget, "0,000"), False)
                        Else
                            webui.html("#labBudget", "$" & TeamList.Item(iTeam).CurrentBudget, False)
                        End If
                        sDetails = "We will host " & RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " for a visit"
                        aMessage.Add("showmsg", "Y")
                        aMessage.Add("action", sDetails)
                    Else
                        sDetails = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " is already set to visit our school."
                        aMessage.Add("showmsg", "N")
                        aMessage.Add("action", sDetails)
                    End If
                End If
            Else
                sDetails = RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName & " has declined to visit your school."
                aMessage.Add("showmsg", "N")
                aMessage.Add("action", sDetails)
            End If
        Else
            aMessage.Add("showmsg", "X")
            aMessage.Add("action", "")
        End If

        Return aMessage
    End Function

    ''' <summary>
    ''' Books a home visit. The first empty of 4 visiting slots gets the recruit, the pitch code
    ''' from the panel dropdown is stored at the same slot index, and iCosts(5) is charged. Pitch
    ''' codes are 0 for none and 1 to 7 for the pitches listed by loadRecruitPlayer.
    ''' </summary>
    Public Function loadVisit(webui As WebUI, jsonObj As Object) As Object
        Dim aMessage As New Dictionary(Of String, Object)
        Dim rMessage As String

        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)
        Dim j As Integer
        Dim bFound As Boolean
        Dim sDetails As String
        Dim iPitch As Integer

        iPitch = getValueFromJSDataObject(jsonObj, "iPitch", Nothing)
        If iSelectedPlayer > 0 And TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Or TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
            For j = 1 To 4
                If TeamList.Item(iTeam).GetVisiting(j) = 0 Then
                    TeamList.Item(iTeam).SetVisiting(iSelectedPlayer, j)
                    TeamList.Item(iTeam).SetVisitPitch(iPitch, j)
                    j = 4
                End If
            Next j
            TeamList.Item(iTeam).CurrentBudget = TeamList.Item(iTeam).CurrentBudget - iCosts(5)
            If TeamList.Item(iTeam).CurrentBudget >= 1000 Then
                webui.html("#labBudget", "$" & Format(TeamList.Item(iTeam).CurrentBudget, "0,000"), False)
            Else
                webui.html("#labBudget", "$" & TeamList.Item(iTeam).CurrentBudget, False)
            End If

            sDetails = "You have scheduled a visit to the home of " & RecruitList.Item(iSelectedPlayer).GetFirstName & " " & RecruitList.Item(iSelectedPlayer).GetLastName
            aMessage.Add("showmsg", "Y")
            aMessage.Add("action", sDetails)
        Else
            aMessage.Add("showmsg", "X")
            aMessage.Add("action", "")
        End If

        Return aMessage
    End Function


    ''' <summary>
    ''' Builds the action panel for one recruit and returns which actions are currently allowed
    ''' (film, scout, host, visit) so that the page can enable them. It also sets iCosts for this
    ''' recruit, which the booking handlers charge later. The team's first coach (bGM) gets every
    ''' button. The assigned coach (bAC) cannot change scholarships or book home visits. Other users
    ''' see only the list and details buttons.
    ''' </summary>
    Public Function loadRecruitPlayer(webui As WebUI, jsonObj As Object) As Object
        Dim rDetails As String
        Dim jsonTokens As New List(Of Dictionary(Of String, Object))

        Dim aMessage As New Dictionary(Of String, Object)
        Dim rMessage As String

        Dim i As Integer
        Dim bFound As Boolean
        Dim sAction As String


        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)

        If UserLoaded = 0 Then
            iTeam = 0
        ElseIf CoachList.Item(UserLoaded).TeamID > 0 Then
            iTeam = CoachList.Item(UserLoaded).TeamID
        Else
            iTeam = League.TeamLoaded
        End If

        Dim bGM As Boolean
        Dim bAC As Boolean

        bGM = False
        bAC = False
        If iTeam > 0 Then
            ' The roles are exclusive: a user who is the first coach is never also marked as the
            ' assigned coach.
            If TeamList.Item(iTeam).GetCoachID(1) = UserLoaded Then
                bGM = True
            ElseIf TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1)) = UserLoaded Then
                bAC = True
            End If
        End If

        Dim bOKtoFilm As Boolean = False
        Dim bOKtoLive As Boolean = False
        Dim bOKtoHost As Boolean = False
        Dim bOKtoVisit As Boolean = False
        Dim sStage As String
        sStage = ""
        ' Same date ranges as the OnLoadEnd badge, reduced to Q (quiet), E (evaluation), D (dead)
        ' and C (contact). These letters gate live scouting, hosting and home visits below.
        If League.GameDate <= 63 Then
            sStage = "Q"
        ElseIf League.GameDate <= 77 Then
            sStage = "E"
        ElseIf League.GameDate <= 84 Then
            sStage = "D"
        ElseIf League.GameDate <= 91 Then
            sStage = "E"
        ElseIf League.GameDate <= 133 Then
            sStage = "Q"
        ElseIf League.GameDate <= 161 Then
            sStage = "C"
        ElseIf League.GameDate <= 203 Then
            sStage = "Q"
        ElseIf League.GameDate <= 322 Then
            sStage = "E"
        ElseIf League.GameDate <= 329 Then
            sStage = "C"
        ElseIf League.GameDate <= 336 Then
            sStage = "Q"
        ElseIf League.GameDate <= 343 Then
            sStage = "D"
        ElseIf League.GameDate <= 365 Then
            sStage = "C"
        End If

        Dim iWatched As Integer
        Dim iCalled As Integer
        Dim iHostLeft As Integer
        Dim iVisitLeft As Integer
        Dim bInWatchList As Boolean
        Dim bInCallList As Boolean

        Dim rr As clsRecruit
        rr = RecruitList.Item(iSelectedPlayer)

        ' Any RecruitSkills row for this recruit, even one with TimesScouted 0, enables the
        ' Recruit Details button. The row is read from the loaded coach's owner database.
        Dim a_skills As List(Of Dictionary(Of String, Object)) = g_ownerDB.Item(League.CoachLoaded).loadDataListSQL("Select * FROM RecruitSkills WHERE RecruitID = " & iSelectedPlayer)
        Dim bHasSkills As Boolean

        If a_skills.Count > 0 Then
            bHasSkills = True
        Else
            bHasSkills = False
        End If

        ' bInCallList and bInWatchList are True when the recruit can still be added. They turn
        ' False when slot 50 is taken (the list is full) or when he is already listed, and they
        ' decide whether the list buttons are enabled.
        bInCallList = True
        If TeamList.Item(iTeam).GetCallList(50) > 0 Then
            bInCallList = False
        End If
        For i = 1 To 50
            If TeamList.Item(iTeam).GetCallList(i) = rr.RecruitID Then
                bInCallList = False
            End If
        Next
        bInWatchList = True
        If TeamList.Item(iTeam).GetWatchList(50) > 0 Then
            bInWatchList = False
        End If
        For i = 1 To 50
            If TeamList.Item(iTeam).GetWatchList(i) = rr.RecruitID Then
                bInWatchList = False
            End If
        Next

        Dim sPhoto As String = "disk://graphics/players/" & rr.GetPhoto

        sAction = "<div class='ui one column grid' style='margin-top:-30px'>"

        sAction = sAction & "<div class='ui column' style='width:90%; margin-left:10px'>"

        sAction = sAction & "<h4 style='color:#898989; margin-top:5px'>" & rr.GetFirstName & " " & rr.GetLastName & "</h4>"
        If bInWatchList Then
            sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue button' style='font-size:8pt' id='btnWatchList'>"
        Else
            sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt' id='btnWatchList'>"
        End If
        sAction = sAction & "<i class='binoculars icon'></i>"
        sAction = sAction & "Watch List"
        sAction = sAction & "</button>"
        If bInCallList Then
            sAction = sAction & "<button type='button' style='margin-top:5px; font-size:8pt' class='ui tiny labeled icon fluid ddscb-blue button' id='btnCallList'>"
        Else
            sAction = sAction & "<button type='button' style='margin-top:5px; font-size:8pt' class='ui tiny labeled icon fluid ddscb-blue disabled button' id='btnCallList'>"
        End If
        sAction = sAction & "<i class='fax icon'></i>"
        sAction = sAction & "Call List"
        sAction = sAction & "</button>"
        If bHasSkills Then
            sAction = sAction & "<button type='button' style='margin-top:5px; font-size:8pt' class='ui tiny labeled icon fluid ddscb-blue button' id='btnMoreData'>"
        Else
            sAction = sAction & "<button type='button' style='margin-top:5px; font-size:8pt' class='ui tiny labeled icon fluid grey disabled button' id='btnMoreData'>"
        End If
        sAction = sAction & "<i class='portrait icon'></i>"
        sAction = sAction & "Recruit Details"
        sAction = sAction & "</button>"


        ' The scholarship and scheduling sections are built only for the two coaching roles of a
        ' loaded team.
        If iTeam > 0 And (bGM = True Or bAC = True) Then

            ' Film always costs 20.
            iCosts(1) = 5
            iCosts(2) = 20

            ' Costs depend on distance. A far state costs 850/750/900 for live scouting, hosting
            ' and a visit, or 1850/2350/2100 for a recruit whose Country is not 1. The same state,
            ' or a recruit from MD with a team in DC, costs 75/125/125. Other close states cost
            ' 650/550/700. The same-state test is only reached when GetCloseStates returned True.
            Dim bCloseState As Boolean = GetCloseStates(TeamList.Item(iTeam).GetState, RecruitList.Item(iSelectedPlayer).GetHomeState)

            If bCloseState = False Then
                If RecruitList.Item(iSelectedPlayer).Country = 1 Then
                    iCosts(3) = 850
                    iCosts(4) = 750
                    iCosts(5) = 900
                Else
                    iCosts(3) = 1850
                    iCosts(4) = 2350
                    iCosts(5) = 2100
                End If
            ElseIf RecruitList.Item(iSelectedPlayer).GetHomeState = TeamList.Item(iTeam).GetState Or (RecruitList.Item(iSelectedPlayer).GetHomeState = "MD" And TeamList.Item(iTeam).GetState = "DC") Then
                iCosts(3) = 75
                iCosts(4) = 125
                iCosts(5) = 125
            Else
                iCosts(3) = 650
                iCosts(4) = 550
                iCosts(5) = 700
            End If

            'if he is gone how many slots are left:
            For i = 1 To 10
                ' Free slots are counted from the first empty index: with tapes in slots 1 to 3,
                ' slot 4 is empty and 11 - 4 = 7 remain. When every slot is full the counter keeps
                ' its default 0. The three loops below use the same rule with 4 - i and 5 - i.
                If TeamList.Item(iTeam).GetGameTapes(i) = 0 Then
                    iWatched = (11 - i)
                    i = 10
                End If
            Next

            For i = 1 To 3
                If TeamList.Item(iTeam).GetScoutLive(i) = 0 Then
                    iCalled = (4 - i)
                    i = 3
                End If
            Next

            For i = 1 To 3
                If TeamList.Item(iTeam).GetHosting(i) = 0 Then
                    iHostLeft = (4 - i)
                    i = 3
                End If
            Next

            For i = 1 To 4
                If TeamList.Item(iTeam).GetVisiting(i) = 0 Then
                    iVisitLeft = (5 - i)
                    i = 4
                End If
            Next


            sAction = sAction & "<h5 class='ui inverted header'>"
            sAction = sAction & "<i class='graduation cap icon'></i>"
            sAction = sAction & "<div class='content'>"
            sAction = sAction & "Scholarship"
            sAction = sAction & "</div>"
            sAction = sAction & "</h5>"
            ' Scholarship section. An accepted offer shows a disabled badge. An open offer shows a
            ' revoke button that is live only for the first coach. With no offer, the offer button
            ' needs scholarships left and the first coach. From GameDate 274, a high-school
            ' recruit whose SAT is under the school minimum gets a disabled button without an id.
            ' For example, with a minimum of 1000, SAT 950 and Year 0, the button is disabled.
            If rr.GetScholarshipOffer(iTeam) Then
                If rr.CommittedTeam = iTeam Then
                    sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid green disabled button' style='font-size:8pt'>"
                    sAction = sAction & "<i class='graduation cap icon'></i>"
                    sAction = sAction & "Scholarship Accepted"
                    sAction = sAction & "</button>"
                Else
                    If bGM = True Then
                        sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid red button' style='font-size:8pt' id='btnRevokeScholarship'>"
                    Else
                        sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid red disabled button' style='font-size:8pt' id='btnRevokeScholarship'>"
                    End If
                    sAction = sAction & "<i class='graduation cap icon'></i>"
                    sAction = sAction & "Revoke Scholarship"
                    sAction = sAction & "</button>"
                End If
            Else
                If TeamList.Item(iTeam).ScholarshipsAvail > 0 Then
                    If bGM = True Then
                        If League.GameDate >= 274 Then
                            If rr.SAT < GetMinTestScore(iTeam) And rr.Year = 0 Then
                                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid red disabled button' style='font-size:8pt; margin-top:-5px'>"
                            Else
                                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid green button' style='font-size:8pt; margin-top:-5px' id='btnOfferScholarship'>"
                            End If
                        Else
                            sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid green button' style='font-size:8pt; margin-top:-5px' id='btnOfferScholarship'>"
                        End If
                    Else
                        sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid green disabled button' style='font-size:8pt; margin-top:-5px' id='btnOfferScholarship'>"
                    End If
                    sAction = sAction & "<i class='graduation cap icon'></i>"
                    sAction = sAction & "Offer Scholarship"
                    sAction = sAction & "</button>"
                Else
                    sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid green disabled button' style='font-size:8pt; margin-top:-5px'>"
                    sAction = sAction & "<i class='graduation cap icon'></i>"
                    sAction = sAction & "No Scholarships Left"
                    sAction = sAction & "</button>"
                End If
            End If

            sAction = sAction & "<h5 class='ui inverted header'>"
            sAction = sAction & "<i class='video icon'></i>"
            sAction = sAction & "<div class='content'>"
            sAction = sAction & "Watch (F)ilm"
            sAction = sAction & "</div>"
            sAction = sAction & "</h5>"
            sAction = sAction & "<div class='ui two column grid' style='margin-top:-20px'>"
            sAction = sAction & "<div class='ui column'>"
            sAction = sAction & "<div class='ui small blue label'>"
            sAction = sAction & "<i class='money bill wave icon'></i>" & " $" & iCosts(2) & "</br>"
            sAction = sAction & "</div>"
            sAction = sAction & "</div>"
            sAction = sAction & "<div class='ui column'>"
            sAction = sAction & "<div class='ui small blue label'>"
            sAction = sAction & "<i class='video icon'></i>" & iWatched & " left"
            sAction = sAction & "</div>"
            sAction = sAction & "</div>"
            sAction = sAction & "</div><br>"
            ' Film is open in every stage. It is blocked only when already scheduled, when the
            ' budget is below the cost, or when slot 10 is taken. Only the enabled branch sets
            ' bOKtoFilm.
            bFound = False
            For i = 1 To 10
                If TeamList.Item(iTeam).GetGameTapes(i) = iSelectedPlayer Then bFound = True
            Next
            If bFound Then
                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-15px'>"
                sAction = sAction & "<i class='video icon'></i>"
                sAction = sAction & "Scheduled"
                sAction = sAction & "</button>"
            Else
                If TeamList.Item(iTeam).CurrentBudget < iCosts(2) Then
                    sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-15px'>"
                    sAction = sAction & "<i class='video icon'></i>"
                    sAction = sAction & "No Budget Left"
                    sAction = sAction & "</button>"
                Else
                    ' Slot 10 holding an id is taken to mean all tape slots are used, since
                    ' loadGameTape always fills the first empty slot.
                    If TeamList.Item(iTeam).GetGameTapes(10) = 0 Then
                        If bGM Or bAC Then
                            sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue button' id='btnGameTape' style='font-size:8pt; margin-top:-15px'>"
                            bOKtoFilm = True
                        Else
                            sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' id='btnGameTape' style='font-size:8pt; margin-top:-15px'>"
                        End If
                        sAction = sAction & "<i class='video icon'></i>"
                        sAction = sAction & "Watch Film"
                        sAction = sAction & "</button>"
                    Else
                        sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-15px'>"
                        sAction = sAction & "<i class='video icon'></i>"
                        sAction = sAction & "Zero Remain"
                        sAction = sAction & "</button>"
                    End If
                End If
            End If

            sAction = sAction & "<h5 class='ui inverted header'>"
            sAction = sAction & "<i class='plane icon'></i>"
            sAction = sAction & "<div class='content'>"
            sAction = sAction & "Scout (L)ive"
            sAction = sAction & "</div>"
            sAction = sAction & "</h5>"
            sAction = sAction & "<div class='ui two column grid' style='margin-top:-20px'>"
            sAction = sAction & "<div class='ui column'>"
            sAction = sAction & "<div class='ui small blue label'>"
            sAction = sAction & "<i class='money bill wave icon'></i>" & " $" & iCosts(3) & "</br>"
            sAction = sAction & "</div>"
            sAction = sAction & "</div>"
            ' Live scouting is open only in the E stage. In C, Q and D the panel shows an
            ' Unavailable button and no slot count.
            bFound = False
            For i = 1 To 3
                If TeamList.Item(iTeam).GetScoutLive(i) = iSelectedPlayer Then bFound = True
            Next
            If bFound Then
                sAction = sAction & "<div class='ui column'>"
                sAction = sAction & "<div class='ui small blue label'>"
                sAction = sAction & "<i class='plane icon'></i>" & iCalled & " left"
                sAction = sAction & "</div>"
                sAction = sAction & "</div>"
                sAction = sAction & "</div><br>"
                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-15px'>"
                sAction = sAction & "<i class='plane icon'></i>"
                sAction = sAction & "Scheduled"
                sAction = sAction & "</button>"
            Else
                If sStage = "C" Or sStage = "Q" Or sStage = "D" Then
                    sAction = sAction & "<div class='ui column'>"
                    sAction = sAction & "<div class='ui small grey disabled label'>"
                    sAction = sAction & "<i class='plane icon'></i>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div><br>"
                    sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid grey disabled button' style='font-size:8pt; margin-top:-15px'>"
                    sAction = sAction & "<i class='plane icon'></i>"
                    sAction = sAction & "Unavailable"
                    sAction = sAction & "</button>"
                Else
                    sAction = sAction & "<div class='ui column'>"
                    sAction = sAction & "<div class='ui small blue label'>"
                    sAction = sAction & "<i class='plane icon'></i>" & iCalled & " left"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div><br>"

                    If TeamList.Item(iTeam).CurrentBudget < iCosts(3) Then
                        sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-15px'>"
                        sAction = sAction & "<i class='plane icon'></i>"
                        sAction = sAction & "No Budget Left"
                        sAction = sAction & "</button>"
                    Else
                        ' As with film, an occupied last slot (3) is read as all slots used.
                        If TeamList.Item(iTeam).GetScoutLive(3) = 0 Then
                            If bGM Or bAC Then
                                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue button' style='font-size:8pt; margin-top:-15px' id='btnLiveGame'>"
                                bOKtoLive = True
                            Else
                                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-15px' id='btnLiveGame'>"
                            End If
                            sAction = sAction & "<i class='plane icon'></i>"
                            sAction = sAction & "Scout Live"
                            sAction = sAction & "</button>"
                        Else
                            sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-15px'>"
                            sAction = sAction & "<i class='plane icon'></i>"
                            sAction = sAction & "Zero Remain"
                            sAction = sAction & "</button>"
                        End If
                    End If
                End If
            End If

            sAction = sAction & "<h5 class='ui inverted header'>"
            sAction = sAction & "<i class='school icon'></i>"
            sAction = sAction & "<div class='content'>"
            sAction = sAction & "(H)ost Recruit"
            sAction = sAction & "</div>"
            sAction = sAction & "</h5>"
            sAction = sAction & "<div class='ui two column grid' style='margin-top:-20px'>"
            sAction = sAction & "<div class='ui column'>"
            sAction = sAction & "<div class='ui small blue label'>"
            sAction = sAction & "<i class='money bill wave icon'></i>" & " $" & iCosts(4) & "</br>"
            sAction = sAction & "</div>"
            sAction = sAction & "</div>"
            ' Hosting is blocked only in the D stage. Besides a free slot and enough budget, it
            ' also needs the recruit not to have visited; GetVisited is called with the team's
            ' TeamID here.
            bFound = False
            For i = 1 To 3
                If TeamList.Item(iTeam).GetHosting(i) = iSelectedPlayer Then bFound = True
            Next
            If bFound Then
                sAction = sAction & "<div class='ui column'>"
                sAction = sAction & "<div class='ui small blue label'>"
                sAction = sAction & "<i class='school icon'></i>" & iHostLeft & " left"
                sAction = sAction & "</div>"
                sAction = sAction & "</div>"
                sAction = sAction & "</div><br>"
                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-15px'>"
                sAction = sAction & "<i class='school icon'></i>"
                sAction = sAction & "Scheduled"
                sAction = sAction & "</button>"
            Else
                If sStage = "D" Then
                    sAction = sAction & "<div class='ui column'>"
                    sAction = sAction & "<div class='ui small grey disabled label'>"
                    sAction = sAction & "<i class='school icon'></i>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div><br>"
                    sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid grey disabled button' style='font-size:8pt; margin-top:-15px'>"
                    sAction = sAction & "<i class='school icon'></i>"
                    sAction = sAction & "Unavailable"
                    sAction = sAction & "</button>"
                Else
                    sAction = sAction & "<div class='ui column'>"
                    sAction = sAction & "<div class='ui small blue label'>"
                    sAction = sAction & "<i class='school icon'></i>" & iHostLeft & " left"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div><br>"

                    If TeamList.Item(iTeam).CurrentBudget < iCosts(4) Then
                        sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-15px'>"
                        sAction = sAction & "<i class='school icon'></i>"
                        sAction = sAction & "No Budget Left"
                        sAction = sAction & "</button>"
                    Else
                        If TeamList.Item(iTeam).GetHosting(3) = 0 Then
                            ' The assigned coach may host, unlike home visits, which need the
                            ' first coach.
                            If (bGM Or bAC) And rr.GetVisited(TeamList.Item(iTeam).TeamID) = False Then
                                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue button' style='font-size:8pt; margin-top:-15px' id='btnHost'>"
                                bOKtoHost = True
                            Else
                                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-15px' id='btnHost'>"
                            End If
                            sAction = sAction & "<i class='school icon'></i>"
                            sAction = sAction & "Host Recruit"
                            sAction = sAction & "</button>"
                        Else
                            sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-15px'>"
                            sAction = sAction & "<i class='school icon'></i>"
                            sAction = sAction & "Zero Remain"
                            sAction = sAction & "</button>"
                        End If
                    End If
                End If
            End If

            sAction = sAction & "<h5 class='ui inverted header'>"
            sAction = sAction & "<i class='home icon'></i>"
            sAction = sAction & "<div class='content'>"
            sAction = sAction & "(V)isit Recruit"
            sAction = sAction & "</div>"
            sAction = sAction & "</h5>"
            sAction = sAction & "<div class='ui two column grid' style='margin-top:-20px'>"
            sAction = sAction & "<div class='ui column'>"
            sAction = sAction & "<div class='ui small blue label'>"
            sAction = sAction & "<i class='money bill wave icon'></i>" & " $" & iCosts(5) & "</br>"
            sAction = sAction & "</div>"
            sAction = sAction & "</div>"
            ' Home visits are open only in the C stage, and only the first coach gets an active
            ' button. The pitch dropdown values 0 to 7 are sent to loadVisit as iPitch.
            bFound = False
            For i = 1 To 4
                If TeamList.Item(iTeam).GetVisiting(i) = iSelectedPlayer Then bFound = True
            Next
            If bFound Then
                sAction = sAction & "<div class='ui column'>"
                sAction = sAction & "<div class='ui small blue label'>"
                sAction = sAction & "<i class='home icon'></i>" & iVisitLeft & " left"
                sAction = sAction & "</div>"
                sAction = sAction & "</div>"
                sAction = sAction & "</div>"
                ' Once a visit is booked the pitch dropdown is shown disabled with no options,
                ' because the pitch is already stored in the visiting slot.
                sAction = sAction & "<div class='ui tiny search selection fluid disabled inverted dropdown' style='background-color: #1F2125; margin-top:10px' id='pitchselect'>"
                sAction = sAction & "<input type='hidden' name='selectedpitch'>"
                sAction = sAction & "<i class='dropdown icon'></i>"
                sAction = sAction & "<div class='default text'>Pitch Selected</div>"
                sAction = sAction & "<div id='ddselectpitch' class='menu'>"
                sAction = sAction & "</div>"
                sAction = sAction & "</div><br>"
                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt'>"
                sAction = sAction & "<i class='home icon'></i>"
                sAction = sAction & "Scheduled"
                sAction = sAction & "</button>"
            Else
                If sStage = "Q" Or sStage = "D" Or sStage = "E" Then
                    sAction = sAction & "<div class='ui column'>"
                    sAction = sAction & "<div class='ui small grey disabled label'>"
                    sAction = sAction & "<i class='home icon'></i>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "<div class='ui tiny search selection fluid disabled dropdown' style='background-color: #1F2125; margin-top:10px' id='pitchselect'>"
                    sAction = sAction & "<input type='hidden' name='selectedpitch'>"
                    sAction = sAction & "<i class='dropdown icon'></i>"
                    sAction = sAction & "<div class='default text'>Not Available</div>"
                    sAction = sAction & "<div id='ddselectpitch' class='menu'>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div><br>"
                    sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid grey disabled button'>"
                    sAction = sAction & "<i class='home icon'></i>"
                    sAction = sAction & "Unavailable"
                    sAction = sAction & "</button>"
                Else
                    sAction = sAction & "<div class='ui column'>"
                    sAction = sAction & "<div class='ui small blue label'>"
                    sAction = sAction & "<i class='home icon'></i>" & iVisitLeft & " left"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "<div class='ui tiny search selection fluid inverted dropdown' style='background-color: #1F2125; margin-top:10px' id='pitchselect'>"
                    sAction = sAction & "<input type='hidden' name='selectedpitch'>"
                    sAction = sAction & "<i class='dropdown icon'></i>"
                    sAction = sAction & "<div class='default text'>Select Pitch</div>"
                    sAction = sAction & "<div id='ddselectpitch' class='menu'>"
                    sAction = sAction & "<div class='item' data-value='0'><i class='times icon'></i>No Pitch</div>"
                    sAction = sAction & "<div class='item' data-value='1'><i class='chalkboard teacher icon'></i>Good Education</div>"
                    sAction = sAction & "<div class='item' data-value='2'><i class='star outline icon'></i>Prestige</div>"
                    sAction = sAction & "<div class='item' data-value='3'><i class='hand rock icon'></i>Discipline</div>"
                    sAction = sAction & "<div class='item' data-value='4'><i class='stopwatch icon'></i>Playing Time</div>"
                    sAction = sAction & "<div class='item' data-value='5'><i class='map marker alternate icon'></i>Location</div>"
                    sAction = sAction & "<div class='item' data-value='6'><i class='star icon'></i>Conf. Prestige</div>"
                    sAction = sAction & "<div class='item' data-value='7'><i class='dumbbell icon'></i>Facilities</div>"
                    sAction = sAction & "</div>"
                    sAction = sAction & "</div><br>"

                    ' The budget check compares against this recruit's visit cost, which was just
                    ' computed in iCosts(5).
                    If TeamList.Item(iTeam).CurrentBudget < iCosts(5) Then
                        sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-10px'>"
                        sAction = sAction & "<i class='home icon'></i>"
                        sAction = sAction & "No Budget Left"
                        sAction = sAction & "</button>"
                    Else
                        If TeamList.Item(iTeam).GetVisiting(4) = 0 Then
                            If bGM Then
                                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue button' style='font-size:8pt; margin-top:-10px' id='btnVisit'>"
                                bOKtoVisit = True
                            Else
                                sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-10px' id='btnVisit'>"
                            End If
                            sAction = sAction & "<i class='home icon'></i>"
                            sAction = sAction & "Visit Recruit"
                            sAction = sAction & "</button>"
                        Else
                            sAction = sAction & "<button type='button' class='ui tiny labeled icon fluid ddscb-blue disabled button' style='font-size:8pt; margin-top:-10px'>"
                            sAction = sAction & "<i class='home icon'></i>"
                            sAction = sAction & "Zero Remain"
                            sAction = sAction & "</button>"
                        End If
                    End If
                End If

            End If
        End If

        sAction = sAction & "</div>"
        sAction = sAction & "</div>"
        rr = Nothing




        ' Writes the panel into #recruitactions and returns the four flags. They stay False for
        ' users outside the coaching roles and whenever the matching button was disabled.
        webui.html("#recruitactions", sAction, False)

        aMessage.Add("film", bOKtoFilm)
        aMessage.Add("scout", bOKtoLive)
        aMessage.Add("host", bOKtoHost)
        aMessage.Add("visit", bOKtoVisit)

        Return aMessage

    End Function

    ''' <summary>
    ''' Fills the recruit details dialog: the header name and home town, scouting notes newest
    ''' first, the recruit's and parents' pitch preferences as progress bars, parent facts once
    ''' unlocked, and the top-ten school list when a report reveals it. Bar values are passed to the
    ''' page through vbUpdatePlayerInfo and vbUpdateParentInfo after the bar markup is written.
    ''' </summary>
    Public Function loadMoreData(webui As WebUI, jsonObj As Object) As Object
        Dim aValue As New List(Of Dictionary(Of String, Object))
        Dim aThisKey As Dictionary(Of String, Object)
        Dim aDetails As String
        Dim i As Integer, j As Integer
        Dim iLower As Integer, iHigher As Integer
        Dim aList As String

        Dim aLocalPitch(7) As Integer
        Dim aLocalParent(7) As Integer
        Dim iTemp As Integer
        Dim aResults As String

        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)
        If iSelectedPlayer > 0 Then
            Dim r As clsRecruit
            r = RecruitList.Item(iSelectedPlayer)

            webui.html("#moredata_name", r.GetFirstName & " " & r.GetLastName & " (" & r.GetHomeTown & ", " & r.GetHomeState & ")", False)


            ' Get Recruit Notes.
            aDetails = "<h4>Recruit Notes</h4>"
            aDetails = aDetails & "<div class='ui tiny inverted message' style='max-height:600px'>"
            aDetails = aDetails & "<ul class='list' style='height:580px; overflow-y:scroll'>"
            ' Notes come from the coach's owner database, ordered by Date descending, and each is
            ' shown with its date formatted by ConvertDate.
            aValue = g_ownerDB.Item(League.CoachLoaded).loadDataListSQL("SELECT * FROM RecruitNotes WHERE RecruitID = " & iSelectedPlayer & " ORDER BY Date Desc")
            For Each aThisKey In aValue
                aDetails = aDetails & "<li>" & aThisKey("Note") & " (" & ConvertDate(aThisKey("Date")) & ")" & "</li>"
            Next
            aDetails = aDetails & "</ul></div>"
            webui.html("#moredata_notes", aDetails, False)


            '     Progress Bar Column 1 (Academics / School Prestige)

            aValue = g_ownerDB.Item(League.CoachLoaded).loadDataListSQL("Select * FROM RecruitSkills WHERE RecruitID = " & iSelectedPlayer)
            ' Preference values default to 0 when the recruit has no RecruitSkills row. Each is
            ' multiplied by 10, so a stored 7 becomes 70 for the bar. A zero value also renders
            ' its bar disabled.
            For i = 1 To 7
                aLocalPitch(i) = 0
            Next i
            If aValue.Count > 0 Then
                aLocalPitch(1) = aValue(0)("Academics")
                aLocalPitch(2) = aValue(0)("TeamPrestige")
                aLocalPitch(3) = aValue(0)("Discipline")
                aLocalPitch(4) = aValue(0)("PlayingTime")
                aLocalPitch(5) = aValue(0)("Location")
                aLocalPitch(6) = aValue(0)("ConfPrestige")
                aLocalPitch(7) = aValue(0)("Facilities")
            End If
            For i = 1 To 7
                aLocalPitch(i) = aLocalPitch(i) * 10
            Next i
            ' Now write out the HTML code instead of these numbers:
            aDetails = "<h4>Recruit Info</h4>"
            If aLocalPitch(1) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_r_academics'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_r_academics'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Academics</div>"
            aDetails = aDetails & "</div>"
            If aLocalPitch(2) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_r_schoolprestige'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_r_schoolprestige'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>School Prestige</div>"
            aDetails = aDetails & "</div>"
            If aLocalPitch(3) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_r_discipline'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_r_discipline'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Coach Discipline</div>"
            aDetails = aDetails & "</div>"
            If aLocalPitch(4) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_r_playingtime'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_r_playingtime'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Playing Time</div>"
            aDetails = aDetails & "</div>"
            If aLocalPitch(5) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_r_location'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_r_location'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Location</div>"
            aDetails = aDetails & "</div>"
            If aLocalPitch(6) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_r_confprestige'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_r_confprestige'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Conference Prestige</div>"
            aDetails = aDetails & "</div>"
            If aLocalPitch(7) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_r_facilities'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_r_facilities'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Facilities</div>"
            aDetails = aDetails & "</div>"
            webui.html("#moredata_recinfo", aDetails, False)
            ' The seven scaled values are passed in the same order as the bars above: academics,
            ' school prestige, discipline, playing time, location, conference prestige,
            ' facilities.
            g_webUI.executeJavaScript("vbUpdatePlayerInfo(" & aLocalPitch(1) & "," & aLocalPitch(2) & "," & aLocalPitch(3) & "," & aLocalPitch(4) & "," & aLocalPitch(5) & "," & aLocalPitch(6) & "," & aLocalPitch(7) & ")")

            ' Get Parent Info
            For i = 1 To 7
                aLocalParent(i) = 0
            Next i
            If aValue.Count > 0 Then
                aLocalParent(1) = aValue(0)("Academics_PAR")
                aLocalParent(2) = aValue(0)("TeamPrestige_PAR")
                aLocalParent(3) = aValue(0)("Discipline_PAR")
                aLocalParent(4) = aValue(0)("PlayingTime_PAR")
                aLocalParent(5) = aValue(0)("Location_PAR")
                aLocalParent(6) = aValue(0)("ConfPrestige_PAR")
                aLocalParent(7) = aValue(0)("Facilities_PAR")
            End If
            For i = 1 To 7
                aLocalParent(i) = aLocalParent(i) * 10
            Next i
            ' Now write out the HTML code instead of these numbers:
            aDetails = "<h4>Parent Info</h4>"
            If aLocalParent(1) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_p_academics'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_p_academics'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Academics</div>"
            aDetails = aDetails & "</div>"
            If aLocalParent(2) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_p_schoolprestige'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_p_schoolprestige'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>School Prestige</div>"
            aDetails = aDetails & "</div>"
            If aLocalParent(3) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_p_discipline'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_p_discipline'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Coach Discipline</div>"
            aDetails = aDetails & "</div>"
            If aLocalParent(4) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_p_playingtime'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_p_playingtime'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Playing Time</div>"
            aDetails = aDetails & "</div>"
            If aLocalParent(5) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_p_location'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_p_location'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Location</div>"
            aDetails = aDetails & "</div>"
            If aLocalParent(6) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_p_confprestige'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_p_confprestige'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Conference Prestige</div>"
            aDetails = aDetails & "</div>"
            If aLocalParent(7) > 0 Then
                aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_p_facilities'>"
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_p_facilities'>"
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Facilities</div>"
            aDetails = aDetails & "</div><br>"
            Dim aControl As Integer
            ' Parent control is PARControl averaged over TimesContacted, truncated, then scaled.
            ' For example, 17 over 3 contacts gives Int(5.67) = 5, shown as 50. Without contacts
            ' or without a row it is 0 and the bar is disabled.
            If aValue.Count > 0 Then
                If aValue(0)("TimesContacted") > 0 Then
                    aDetails = aDetails & "<div class='ui small indicating progress' style='background-color:#232525' id='moredata_p_control'>"
                    aControl = Int(aValue(0)("PARControl") / aValue(0)("TimesContacted")) * 10
                Else
                    aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_p_control'>"
                    aControl = 0
                End If
            Else
                aDetails = aDetails & "<div class='ui small indicating disabled progress' style='background-color:#232525' id='moredata_p_control'>"
                aControl = 0
            End If
            aDetails = aDetails & "<div class='bar'></div>"
            aDetails = aDetails & "<div class='label' style='color:#D5D6D7'>Parent Control</div>"
            aDetails = aDetails & "</div>"
            If aValue.Count > 0 Then
                ' Parent facts need PARInfoUnlocked. One parent shows a single icon and that
                ' parent's school; otherwise two icons and both alma maters are shown, with N/A
                ' for a zero school id.
                If aValue(0)("PARInfoUnlocked") = True Then
                    If r.NumParents = 1 Then
                        aDetails = aDetails & "<div class='ui inverted basic label'>"
                        aDetails = aDetails & "Parent(s) : <i class='user icon'></i>"
                        aDetails = aDetails & "</div><br><br>"
                        If r.GetParentsSchools(1) > 0 Then
                            aDetails = aDetails & "<div class='ui inverted basic label'>"
                            aDetails = aDetails & "School(s) : " & TeamList.Item(r.GetParentsSchools(1)).GetSchoolName
                            aDetails = aDetails & "</div><br><br>"
                        Else
                            aDetails = aDetails & "<div class='ui inverted basic label'>"
                            aDetails = aDetails & "School(s) : N/A"
                            aDetails = aDetails & "</div><br><br>"
                        End If
                    Else
                        aDetails = aDetails & "<div class='ui inverted basic label'>"
                        aDetails = aDetails & "Parent(s) : <i class='user icon'></i><i class='user icon'></i>"
                        aDetails = aDetails & "</div><br><br>"
                        If r.GetParentsSchools(1) > 0 Then
                            aDetails = aDetails & "<div class='ui inverted basic label'>"
                            aDetails = aDetails & "Alma Mater : " & TeamList.Item(r.GetParentsSchools(1)).GetSchoolName
                            aDetails = aDetails & "</div><br><br>"
                        Else
                            aDetails = aDetails & "<div class='ui inverted basic label'>"
                            aDetails = aDetails & "Alma Mater : N/A"
                            aDetails = aDetails & "</div><br><br>"
                        End If
                        If r.GetParentsSchools(2) > 0 Then
                            aDetails = aDetails & "<div class='ui inverted basic label'>"
                            aDetails = aDetails & "Alma Mater  : " & TeamList.Item(r.GetParentsSchools(2)).GetSchoolName
                            aDetails = aDetails & "</div><br><br>"
                        Else
                            aDetails = aDetails & "<div class='ui inverted basic label'>"
                            aDetails = aDetails & "Alma Mater  : N/A"
                            aDetails = aDetails & "</div><br><br>"
                        End If
                    End If
                    aDetails = aDetails & "<div class='ui inverted basic label'>"
                    ' Wealth icons: 9 or more gives five, 7 to 8 four, 5 to 6 three, 3 to 4 two,
                    ' and anything below 3 one.
                    If r.ParentsWealth >= 9 Then
                        aDetails = aDetails & "Wealth : " & "<i class='green dollar sign icon'></i><i class='green dollar sign icon'></i><i class='green dollar sign icon'></i><i class='green dollar sign icon'></i><i class='green dollar sign icon'></i>"
                    ElseIf r.ParentsWealth >= 7 Then
                        aDetails = aDetails & "Wealth : " & "<i class='green dollar sign icon'></i><i class='green dollar sign icon'></i><i class='green dollar sign icon'></i><i class='green dollar sign icon'></i>"
                    ElseIf r.ParentsWealth >= 5 Then
                        aDetails = aDetails & "Wealth : " & "<i class='green dollar sign icon'></i><i class='green dollar sign icon'></i><i class='green dollar sign icon'></i>"
                    ElseIf r.ParentsWealth >= 3 Then
                        aDetails = aDetails & "Wealth : " & "<i class='green dollar sign icon'></i><i class='green dollar sign icon'></i>"
                    Else
                        aDetails = aDetails & "Wealth : " & "<i class='green dollar sign icon'></i>"
                    End If
                    aDetails = aDetails & "</div><br>"
                End If
            End If
            webui.html("#moredata_parinfo", aDetails, False)
            ' aControl is sent as the eighth value after the seven parent preferences.
            g_webUI.executeJavaScript("vbUpdateParentInfo(" & aLocalParent(1) & "," & aLocalParent(2) & "," & aLocalParent(3) & "," & aLocalParent(4) & "," & aLocalParent(5) & "," & aLocalParent(6) & "," & aLocalParent(7) & "," & aControl & ")")

            ' GET THE TOP 10 SCHOOLS:
            Dim iReg As Integer
            ' Top ten. The region report for the recruit's home group is checked first, then
            ' report 7. When the team owns the regional report but the recruit is not in it, the
            ' list is empty and report 7 is not tried. Without either report, a team that has
            ' spent points sees only its own place among the ten slots and the rest as Unknown;
            ' with no points it sees "Unknown at this time". With no team only the heading is
            ' written.
            iReg = GetRegionByGroup(r.GetHomeState)

            aDetails = "<h4>Top Ten Schools</h4>"
            If iTeam > 0 Then
                If TeamList.Item(iTeam).GetRecReport(iReg) Then
                    aDetails = aDetails & "<div class='ui ordered inverted list'>"
                    For i = 1 To 200
                        If RecruitReportList.Item(iReg).GetPlayer(i) = iSelectedPlayer Then
                            For j = 1 To 10
                                If r.GetPlayerTop(j) > 0 Then
                                    aDetails = aDetails & "<div class='item'><image src='disk://graphics/logos/" & TeamList.Item(r.GetPlayerTop(j)).GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp;" & TeamList.Item(r.GetPlayerTop(j)).GetSchoolName & "</div>"
                                Else
                                    aDetails = aDetails & "<div class='item'>N/A</div>"
                                End If
                                ' i is set inside the j loop so that the outer scan ends once the
                                ' recruit's entry has been found and listed.
                                i = 200
                            Next j
                        End If
                    Next i
                    aDetails = aDetails & "</div>"
                ElseIf TeamList.Item(iTeam).GetRecReport(7) Then
                    aDetails = aDetails & "<div class='ui ordered inverted list'>"
                    For i = 1 To 150
                        If RecruitReportList.Item(7).GetPlayer(i) = iSelectedPlayer Then
                            For j = 1 To 10
                                If r.GetPlayerTop(j) > 0 Then
                                    aDetails = aDetails & "<div class='item'><image src='disk://graphics/logos/" & TeamList.Item(r.GetPlayerTop(j)).GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp;" & TeamList.Item(r.GetPlayerTop(j)).GetSchoolName & "</div>"
                                Else
                                    aDetails = aDetails & "<div class='item'>N/A</div>"
                                End If
                                i = 150
                            Next j
                        End If
                    Next i
                    aDetails = aDetails & "</div>"
                Else
                    If r.GetPointsSpent(iTeam) > 0 Then
                        aDetails = aDetails & "<div class='ui ordered inverted list'>"
                        For i = 1 To 10
                            If r.GetPlayerTop(i) = iTeam Then
                                aDetails = aDetails & "<div class='item'><image src='disk://graphics/logos/" & TeamList.Item(r.GetPlayerTop(i)).GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp;" & TeamList.Item(r.GetPlayerTop(i)).GetSchoolName & "</div>"
                            Else
                                aDetails = aDetails & "<div class='item'>Unknown</div>"
                            End If
                        Next i
                        aDetails = aDetails & "</div>"
                    Else
                        aDetails = aDetails & "<p>Unknown at this time</p>"
                    End If
                End If
            Else
                aDetails = aDetails & ""

            End If

            webui.html("#moredata_topten", aDetails, False)

            r = Nothing
        End If


        Return Nothing

    End Function

    ''' <summary>
    ''' Hands the recruit id to the page's vbRecruitingCall function; no state changes here.
    ''' </summary>
    Public Function loadMakeRecCall(webui As WebUI, jsonObj As Object) As Object
        iSelectedPlayer = getValueFromJSDataObject(jsonObj, "iRecruit", Nothing)
        Dim tj As String
        tj = "vbRecruitingCall(" & iSelectedPlayer & ")"
        g_webUI.executeJavaScript(tj)

        Return Nothing

    End Function

    ''' <summary>
    ''' Lets the page reorder cards by storing one recruit id at the given CardOrder position.
    ''' </summary>
    Public Function loadUpdateCardOrder(webui As WebUI, jsonObj As Object) As Object

        Dim iCounter As Integer
        Dim iRecID As Integer
        iCounter = getValueFromJSDataObject(jsonObj, "listcounter", Nothing)
        iRecID = getValueFromJSDataObject(jsonObj, "recruitid", Nothing)

        CardOrder(iCounter) = iRecID

        Return Nothing

    End Function

    ''' <summary>
    ''' Shows the quick-key toggle as ON or OFF in #QKlabel; the value itself is not stored by this
    ''' handler.
    ''' </summary>
    Public Function loadQK(webui As WebUI, jsonObj As Object) As Object
        Dim bOn As Boolean
        bOn = getValueFromJSDataObject(jsonObj, "quickkeyson", Nothing)

        If bOn = True Then
            g_webUI.html("#QKlabel", "ON", False)
        Else
            g_webUI.html("#QKlabel", "OFF", False)
        End If
        Return Nothing
    End Function

End Class
