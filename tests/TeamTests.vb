Imports System.IO
Imports Xunit
Imports EVVITO.ModGlobals

''' <summary>
''' The team pages and the ticker on one quick-start league (coach Ann Lee, team 5), logged in on
''' the dashboard; each test runs host commands on it and reads what the host printed.
''' </summary>
Public Class TeamTests
    ''' <summary>
    ''' Lazy builds the quick-start league once, on first use, and every test in the class then
    ''' shares it, including the changes earlier tests made. Its value is the text the host printed
    ''' while building the league.
    ''' </summary>
    Private Shared ReadOnly built As New Lazy(Of String)(Function() Leagues.NewLeague("I5A"))

    ''' <summary>Logs coach 1 in again (dashboard), then runs the commands; returns the host output.</summary>
    Friend Shared Function Run(ParamArray commands() As String) As String
        ' Reading built.Value here triggers the build on first use. The assert makes each test
        ' fail at once if building did not end on the dashboard, instead of running commands with
        ' no league.
        Assert.Contains("page: dashboard", built.Value)
        ' Every command list is preceded by a login of coach 1, so each test starts as the same
        ' user on the dashboard. League data that other tests changed is not reset.
        Return PageHost.Run({"call sidemenu.loadLogin {""i1"":1}"}.Concat(commands).ToArray())
    End Function

    <Fact>
    Public Sub D1_LoginSwitchesUserAndOpensOffices()
        ' Logging in as user 0 is expected to open the commissioner's office. Logging back in as
        ' coach 1 and loading the office then shows coach 1's own office, with team 5 in the side
        ' menu.
        Dim o = Run("call sidemenu.loadLogin {""i1"":0}", "call sidemenu.loadLogin {""i1"":1}", "call sidemenu.loadOffice")
        Assert.Contains("page: commishoffice", o)
        Assert.Contains("updateSideMenuStatus(5,0,", o)
        Assert.Contains("page: office", o)
        Assert.Contains("html #user: <a coachID=1 class='coach-link'>Ann Lee</a>", o)
    End Sub

    <Fact>
    Public Sub D2_TeamMenuSwitchesTheTeamViewed()
        ' The first pick after a render only arms the menu; the next one reloads the page for team 10.
        Dim o = Run("call sidemenu.loadTeamMenu {""i1"":10}", "call sidemenu.loadTeamMenu {""i1"":10}")
        ' Team 10 is now shown in the side menu, and the league's loaded team is 10.
        Assert.Contains("updateSideMenuStatus(10,1,", o)
        ' Splitting on the marker gives one more piece than there are matches. For example, two
        ' dashboard renders give three pieces, so the result is 2: one render from the login in
        ' Run and one from the second pick.
        Assert.Equal(2, o.Split({"page: dashboard"}, StringSplitOptions.None).Length - 1)
        Assert.Equal(10, League.TeamLoaded)
    End Sub

    <Fact>
    Public Sub D3_GoBackReopensThePreviousPageAndNothingAfterLogin()
        Dim o = Run("call sidemenu.loadGoBack")
        ' Only the text after the go-back command is searched, since the login itself may print
        ' goto lines. Straight after login there is no earlier page, so no goto should follow.
        Assert.DoesNotContain("goto:", o.Substring(o.IndexOf("> call sidemenu.loadGoBack")))
        o = Run("go teamroster.html", "call sidemenu.loadGoBack")
        ' After visiting the roster page, going back is expected to return to the dashboard that
        ' the login opened.
        Assert.Contains("goto: dashboard.html", o.Substring(o.IndexOf("> call sidemenu.loadGoBack")))
    End Sub

    <Fact>
    Public Sub D4_MenuShowsStageMailAlertsAndTeamBannerOnTeamPagesOnly()
        Dim o = Run("go office.html")
        ' The regex takes any unread count in the inbox label, because the count depends on the
        ' shared league's mail.
        Assert.Matches("html #mnuEmail: .*Inbox</b><div class='ui left pointing ddscb-blue tiny label'>\d+</div>", o)
        Assert.Contains("html #stage: <b><i class='calendar alternate outline icon'></i>", o)
        Assert.Contains("html #alerttext:", o)
        ' On the office page the top menu still marks Dashboard and never marks Office.
        Assert.Contains("js: _e.include.updateTopMenuStatus('Dashboard')", o)
        Assert.DoesNotContain("updateTopMenuStatus('Office')", o)
    End Sub

    <Fact>
    Public Sub D5_CoachNotesPersist()
        ' The JSON \n becomes a line break in the saved note. The dates page then renders it as CR
        ' and LF entities inside the textarea, which shows that the note outlives the page it was
        ' typed on.
        Dim o = Run("call sidemenu.loadSaveNotes {""s1"":""buy shoes\nrun drills""}", "go dates.html")
        Assert.Contains("<textarea id='txtNotes' style='background-color:#333333; color:white'>buy shoes&#013;&#010;run drills</textarea>", o)
    End Sub

    <Fact>
    Public Sub E1_OfficePhilosophyChangesTheCoachAndTeam()
        ' The chosen pace must show both in the page's returned items, as phil3, and on coach 1 in
        ' CoachList.
        Dim o = Run("go office.html", "call loadChangePace {""i1"":3}", "call returnItems")
        Assert.Contains("""phil3"":3", o)
        Assert.Equal(3, CoachList.Item(1).OffPace)
    End Sub

    <Fact>
    Public Sub F1_DashboardShowsRosterCardsAndStandings()
        Dim o = Run("call returnDashboard")
        Assert.Contains("html #cardarea: <div class='ui six inverted cards'>", o)
        Assert.Contains("html #dashstandingsheader: TEAM RECORDS", o)
        Assert.DoesNotContain("error:", o)
    End Sub

    <Fact>
    Public Sub F2_F3_RosterRatingsAndCut()
        ' pid is the last player on team 5's roster, at index NumPlayers. n is taken before the
        ' cut so the count can be checked afterward.
        Dim team = TeamList.Item(5), pid = team.GetCurrentPlayers(team.NumPlayers), n = team.NumPlayers
        Dim o = Run("go teamroster.html", "call loadShowRatings", "call loadSetButtons {""iPlayer"":" & pid & "}", "call loadCutPlayer", "call loadAcceptCutPlayer")
        Assert.Contains("<th>PLAYER</th><th>FGI</th>", o)
        Assert.Contains("return: {""cutok"":true", o)
        Assert.Contains("If you wish to cut " & PlayerList.Item(pid).GetFirstName, o)
        Assert.Equal(n - 1, team.NumPlayers)
        ' A cut player keeps his record but has team 0.
        Assert.Equal(0, PlayerList.Item(pid).TeamID)
    End Sub

    <Fact>
    Public Sub F3_RosterMovesRefusedOnAnotherTeam()
        ' Viewing team 10, whose head coach is not the one logged in: no move is offered.
        Dim o = Run("call sidemenu.loadTeamMenu {""i1"":10}", "go teamroster.html", "call loadSetButtons {""iPlayer"":" & TeamList.Item(10).GetCurrentPlayers(1) & "}")
        ' With another team's roster in view, all three move flags come back false.
        Assert.Contains("return: {""cutok"":false,""redshirtok"":false,""offerok"":false}", o)
    End Sub

    <Fact>
    Public Sub F4_DepthChartAndSubMatrix()
        ' a and b are the first two depth chart entries. After swapping slots 1 and 2, slot 1 must
        ' hold b.
        Dim team = TeamList.Item(5), a = team.GetDepthChart(1), b = team.GetDepthChart(2)
        Dim o = Run("go depth.html", "call loadShowDepth", "call loadSwapDepth {""iPlayer"":" & a & ",""iPlayer2"":" & b & ",""iDepthSwap1"":1,""iDepthSwap2"":2,""swapboth"":false}", "call loadAISuggest")
        Assert.Contains("1st Half", o)
        Assert.DoesNotContain("error:", o)
        Assert.Equal(b, team.GetDepthChart(1))
    End Sub

    <Fact>
    Public Sub F5_StrategyFocus()
        Dim o = Run("go strategy.html", "call loadUpdateFocus {""offfocus"":2}", "call returnItems")
        Assert.Contains("""offfocus"":2", o)
    End Sub

    <Fact>
    Public Sub F6_F7_PracticePlanAndAssignments()
        Dim o = Run("call sidemenu.loadPractice", "call returnItems", "call sidemenu.loadAssign", "call returnItems")
        Assert.Contains("page: practice", o)
        Assert.Contains("return: {""ishuman"":""Y"",""off1""", o)
        Assert.Contains("page: assignments", o)
        Assert.Contains("""hasC1"":""Y""", o)
        Assert.DoesNotContain("error:", o)
    End Sub

    <Fact>
    Public Sub F9_TeamInfoAndAwardHistory()
        Dim o = Run("go teaminfo.html", "call returnItems", "call loadShowAward {""option"":1}")
        Assert.Contains("page: teaminfo", o)
        Assert.DoesNotContain("error:", o)
        ' A team with no earlier seasons (as a database may hold) shows its pct from this season's games.
        Dim team = TeamList.Item(5), before = {team.TeamWins, team.TeamLosses, team.Wins, team.Losses}
        ' With no earlier seasons, TeamWins and TeamLosses are 0, so the pct comes from Wins and
        ' Losses: 3 / (3 + 1) = .750.
        team.TeamWins = 0 : team.TeamLosses = 0 : team.Wins = 3 : team.Losses = 1
        Try
            Assert.Contains("html #winpct: .750", Run("go teaminfo.html"))
        Finally
            ' The records are restored in Finally because every later test shares this team.
            team.TeamWins = before(0) : team.TeamLosses = before(1) : team.Wins = before(2) : team.Losses = before(3)
        End Try
    End Sub

    <Fact>
    Public Sub F10_F11_F12_ScheduleStatsInsightsHistory()
        Dim o = Run("go teamschedule.html", "call loadShowSchedule", "go teamstats.html", "call loadShowStats {""iStatType"":1,""iStatTime"":1,""iStatSeason"":0}",
                    "go insights.html", "call loadTeamPrestige", "go teamhistory.html", "call loadAllTimeWL")
        ' Each of the four pages must have been rendered by the chained go commands.
        For Each p In {"teamschedule", "teamstats", "insights", "teamhistory"}
            Assert.Contains("page: " & p, o)
        Next
        Assert.DoesNotContain("error:", o)
    End Sub

    <Fact>
    Public Sub G1_G2_StaffFirePromote()
        ' c3 is the coach in staff slot 3. Promoting slot 3 should move him into slot 2.
        Dim team = TeamList.Item(5), c3 = team.GetCoachID(3)
        Dim o = Run("go staff.html", "call returnItems", "call loadPromoteCoach {""i1"":3}", "call loadAcceptPromoteCoach")
        Assert.Contains("""hasC1"":""Y""", o)
        Assert.Contains("is very interested in the promotion", o)
        Assert.Equal(c3, team.GetCoachID(2))
        o = Run("go staff.html", "call loadFireCoach {""i1"":4}", "call loadAcceptFireCoach")
        Assert.Contains("You are about to fire", o)
        ' Firing the coach in slot 4 leaves a 0 there.
        Assert.Equal(0, team.GetCoachID(4))
    End Sub

    <Fact>
    Public Sub G3_FreeAgentListFromStaff()
        Dim o = Run("go staff.html", "call loadViewCoaches", "call loadShowCoaches {""b2"":true,""b3"":true,""b4"":true}")
        Assert.Contains("page: coachfa", o)
        Assert.Contains("class='coach-link'", o)
    End Sub

    <Fact>
    Public Sub G3_HireFreeAgentIntoEmptySlotAndNotWithoutBudget()
        ' A run with no commands only logs in, which makes sure the league exists before TeamList
        ' is read.
        Run()
        Dim team = TeamList.Item(5)
        ' Slot 4 is emptied here, since test order is not fixed and G1 may not have run yet.
        Run("go staff.html", "call loadFireCoach {""i1"":4}", "call loadAcceptFireCoach")
        Assert.Equal(0, team.GetCoachID(4))
        Dim fa = 0
        For i = 1 To CoachList.Count
            Dim c = CoachList.Item(i)
            If c Is Nothing Then Continue For
            With c
                ' This takes the first coach with no team who is not human and whose five level-1
                ' ratings sum to at most 200. If none qualifies, fa stays 0.
                If fa = 0 AndAlso .TeamID = 0 AndAlso Not .IsHuman AndAlso .GetOffSkill(1) + .GetDefSkill(1) + .GetDevPlayer(1) + .GetRecruiting(1) + .GetScouting(1) <= 200 Then fa = i
            End With
        Next
        Dim budget = team.CurrentBudget
        ' With the budget at zero the hire must be refused, and slot 4 must stay empty.
        team.CurrentBudget = 0
        Dim o = Run("go coachfa.html", "call returnItems", "call loadShowCoachToHire {""cID"":" & fa & ",""level"":""4""}", "call loadHire {""cID"":" & fa & ",""level"":""4""}")
        Assert.True(o.Contains("You do not have enough left in your budget"), o)
        Assert.Equal(0, team.GetCoachID(4))
        ' The budget is restored before the second attempt, which should succeed and charge the
        ' team.
        team.CurrentBudget = budget
        ' The level is sent as the string "4", the same way the page's JSON sends it.
        o = Run("go coachfa.html", "call loadShowCoachToHire {""cID"":" & fa & ",""level"":""4""}", "call loadHire {""cID"":" & fa & ",""level"":""4""}")
        Assert.Contains("Asking : $", o)
        Assert.Contains("goto: html/staff.html", o)
        Assert.Equal(fa, team.GetCoachID(4))
        Assert.Equal(5, CoachList.Item(fa).TeamID)
        ' The salary is taken from the budget, so the budget ends below its old value.
        Assert.True(team.CurrentBudget < budget)
    End Sub

    <Fact>
    Public Sub D4_TickerRunsOnInLeaguePagesAndKeepsItsPlace()
        ' The ticker position set on one page must carry to the next: the office page restores it
        ' with vbUpdateTicker(3).
        Dim o = Run("call ticker.loadTickerPos {""currentActive"":3}", "go office.html")
        Assert.Contains("html #tickerarea: <a href='#' class='news-single active'>", o)
        Assert.Contains("js: vbUpdateTicker(3)", o)
    End Sub

    <Fact>
    Public Sub F8_TeamIdentityEdits()
        Run()
        Dim team = TeamList.Item(5), color = team.PrimeColor
        ' An empty file at a fixed path is enough for the logo pick. Dialogs.Answer is given this
        ' path along with the commands, and the stored logo path keeps only the file name.
        File.WriteAllText("/tmp/i5logo.png", "")
        Dim o = ""
        Dialogs.Answer("/tmp/i5logo.png", Sub() o = Run("go teaminfo.html", "call loadEditTeam", "call loadChangeLogo"))
        Assert.Contains("html #editactions: <div class='ui left labeled input'>", o)
        Assert.Equal("i5logo.png", team.GetLogoPath())
        ' With Nothing as the answer, the primary colour must stay as it was.
        Dialogs.Answer(Nothing, Sub() o = Run("go teaminfo.html", "call loadEditPrimeColor"))
        Assert.Equal(color, team.PrimeColor)
        ' Setting rival 9 is two-way: team 9's rival becomes 5 as well.
        o = Run("go teaminfo.html", "call loadEditRival {""rival"":9}", "call loadAcceptEditTeam {""s1"":""Elm"",""s2"":""Owls"",""s3"":""ELM"",""s4"":""Elmtown"",""s5"":""The Nest"",""s6"":""OH"",""i1"":9000}")
        Assert.Equal(9, team.NCRival)
        Assert.Equal(5, TeamList.Item(9).NCRival)
        Assert.Equal("Elm", team.GetSchoolName)
        Assert.Equal(9000, team.Capacity)
        Assert.DoesNotContain("error:", o)
        ' An empty capacity keeps the old one, and a name with an apostrophe comes back whole.
        o = Run("go teaminfo.html", "call loadAcceptEditTeam {""s1"":""Elm's"",""s2"":""Owls"",""s3"":""ELM"",""s4"":""Elmtown"",""s5"":""The Nest"",""s6"":""OH"",""i1"":""""}", "call loadEditTeam")
        Assert.Equal(9000, team.Capacity)
        ' The apostrophe comes back as &#39; inside the single-quoted value attribute, so the
        ' school name is not cut short.
        Assert.Contains("value='Elm&#39;s' id='txtschool'", o)
        Assert.DoesNotContain("error:", o)
    End Sub

    <Fact>
    Public Sub F13_ScoutReportOnTheNextOpponent()
        Run()
        Dim day = League.GameDate
        ' The date is set to 198 and a game on 199, with team 5 at home against 6, is added. This
        ' makes team 6 the next opponent that the scout report expects.
        League.GameDate = 198
        ScheduleList(3).Add(New EVVITO.clsSchedule With {.GameNo = 99501, .GameDate = 199, .Home = 5, .Visitor = 6})
        Try
            ' Ratings for teams 5 and 6 are computed before the scout pages read them.
            EVVITO.modRatePlayers.RatePlayers(5, 6)
            Dim o = Run("go staff.html", "call returnItems", "go scoutreport.html", "call returnItems", "call loadComparison", "call loadSRTeamStats", "call loadSRLeaders", "call loadOppDashboard")
            Assert.Contains("href='scoutreport.html'", o)
            Assert.Contains("page: scoutreport", o)
            Assert.Contains("""opp"":6", o)
            Assert.DoesNotContain("error:", o)
        Finally
            ' The last schedule entry is removed and the game date restored, so later tests on the
            ' shared league see their earlier values.
            ScheduleList(3).Delete(ScheduleList(3).Count)
            League.GameDate = day
        End Try
    End Sub
End Class
