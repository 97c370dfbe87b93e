Imports Xunit
Imports EVVITO
Imports EVVITO.ModGlobals

''' <summary>
''' The side menu's Advance button and each calendar stage's page, on one quick-start
''' league (coach 1 Ann Lee at team 5) shared by the class. Each test sets League.GameDate and the
''' smallest state its stage needs, then presses Advance / opens the stage page through the host.
''' H09a_F9_K6 reads the awards H09a stored back on the team pages and in the almanac, so it runs after H09a.
''' </summary>
<TestCaseOrderer("Tests.ByNameOrderer", "Tests")>
Public Class CalendarTests
    ''' <summary>
    ''' Lazy runs the league build once, on the first read of Value, and every test instance then
    ''' shares that league in memory. State one test leaves, such as the day, budgets, staff and
    ''' stored awards, is what the next test starts from. The name-based orderer makes that sequence
    ''' fixed.
    ''' </summary>
    Private Shared ReadOnly Built As New Lazy(Of String)(Function() Leagues.NewLeague("I6A"))

    ''' <summary>Logs coach 1 in on day DAY (dashboard), runs the commands and returns what the host printed.</summary>
    Public Sub New()
        ' The constructor runs before each test. The first read builds the league, and each test
        ' then fails if the build's printed output contains the text "error".
        Assert.DoesNotContain("error", Built.Value)
    End Sub

    ''' <summary>
    ''' Each test goes through this helper, so the shared globals are reset on every call, whatever
    ''' the previous test left. UserLoaded 1 puts coach 1 at the controls. AutoOffseason False makes
    ''' Advance stop at a stage's own page instead of running the stage by itself, as
    ''' H01_AutoOffseasonAdvancesBudgetDayByItself shows.
    ''' </summary>
    Private Shared Function At(day As Integer, ParamArray commands() As String) As String
        League.GameDate = day
        UserLoaded = 1
        League.AutoOffseason = False
        ' The commands are prefixed with a dashboard visit, so each run starts from the same page.
        ' For example, At(344, "call x") runs {"go dashboard.html", "call x"}.
        Return PageHost.Run({"go dashboard.html"}.Concat(commands).ToArray())
    End Function

    ''' <summary>
    ''' The query must alias its count as n. Only row 0 is read; a COUNT(*) query always returns
    ''' exactly one row.
    ''' </summary>
    Private Shared Function Rows(db As ElectricUI.Au.DataAccess.SQLite, sql As String) As Integer
        Return CInt(db.loadDataListSQL(sql)(0)("n"))
    End Function

    ''' <summary>Fills team 5's empty assistant slots with free computer coaches.</summary>
    Private Shared Sub FillStaff()
        ' Free coaches are the 1-based indices of coaches with no team who are not human. VB's And
        ' evaluates both sides here.
        Dim free = Enumerable.Range(1, CoachList.Count).Where(Function(c) CoachList(c).TeamID = 0 And Not CoachList(c).IsHuman).ToList()
        For slot = 2 To 4
            ' Only empty slots are filled, so assistants already in place are kept. The free list
            ' is zero-based and indexed by the slot number, so slot 2 takes the third free coach.
            ' At least five free coaches must exist, or free(4) is out of range.
            If TeamList(5).GetCoachID(slot) = 0 Then
                ' The coach's TeamID and Level are set to match the slot, so the coach list and
                ' the team agree on the hire.
                TeamList(5).SetCoachID(free(slot), slot) : CoachList(free(slot)).TeamID = 5 : CoachList(free(slot)).Level = slot
            End If
        Next
    End Sub

    ''' <summary>What a played season leaves for the awards and the season's end: player stats, wins,
    ''' conference tournament finals (days 109-120), the national tournament (days 131-142), the
    ''' Norton list and the seniors declared on day 308.</summary>
    Private Shared Sub PlayedSeason()
        ' The later loops and H07's count read every day from 1 to 142, so each missing day gets
        ' an empty list. Days that already hold games keep them.
        For d = 1 To 142
            If ScheduleList(d) Is Nothing Then ScheduleList(d) = New clsScheduleList
        Next
        ' Each pair is {day, games}: 4+4+2+2+2+1 gives 15 national tournament games, narrowing to
        ' one final on day 142. A day's list is replaced outright. Game g is team 3+2g at home
        ' against 4+2g, so g=1 is always team 5 against team 6. Team 5 therefore wins all six
        ' rounds 70-60, and day 140's second game is number 1402.
        For Each dn In {({131, 4}), ({132, 4}), ({133, 2}), ({134, 2}), ({140, 2}), ({142, 1})}
            ScheduleList(dn(0)) = New clsScheduleList
            For g = 1 To dn(1)
                ScheduleList(dn(0)).Add(New clsSchedule With {.GameNo = dn(0) * 10 + g, .GameDate = dn(0), .Home = 3 + 2 * g, .Visitor = 4 + 2 * g, .HomeScore = 70, .VisitorScore = 60, .Tournament = True, .TournamentNumber = 90})
            Next
        Next
        ' Day 120 is rebuilt with one final per conference of at least two teams. The conference's
        ' first team hosts its second and wins 70-60. The game number is 2000+c and the tournament
        ' number is ConferenceID + 19, so conference ID 1 gives tournament 20.
        ScheduleList(120) = New clsScheduleList
        For c = 1 To ConferenceList.Count
            If ConferenceList(c).NumTeams >= 2 Then ScheduleList(120).Add(New clsSchedule With {.GameNo = 2000 + c, .GameDate = 120, .Home = ConferenceList(c).GetTeams(1), .Visitor = ConferenceList(c).GetTeams(2), .HomeScore = 70, .VisitorScore = 60, .Tournament = True, .TournamentNumber = ConferenceList(c).ConferenceID + 19})
        Next
        ' Norton slots 1 to 50 get the first current player of teams 1 to 50, one candidate per
        ' team.
        For n = 1 To 50 : League.SetNortonList(TeamList(n).GetCurrentPlayers(1), n) : Next
        For k = 1 To PlayerList.Count
            ' Players with four or more years who are not redshirted are marked as declaring. H11
            ' counts these marks to limit how many recruits it leaves signed.
            PlayerList(k).Declaring = PlayerList(k).Experience >= 4 And Not PlayerList(k).Redshirt
            If PlayerList(k).TeamID > 0 Then
                ' Only rostered players get stats. The values come from the index, so there are no
                ' ties from randomness and the leaders are repeatable. For example, k = 20 gives
                ' 740 Mod 700 = 40 points, and 20 each for assists, defensive rebounds, steals and
                ' blocks.
                With CurrentStatsList(k) : .G = 30 : .Points = (k * 37) Mod 700 : .Assists = k Mod 90 : .DRebs = k Mod 150 : .Steals = k Mod 40 : .Blocks = k Mod 30 : End With
                ' Both assignments sit inside the single-line If. Only teams 5 and 6 play every
                ' tournament day above, and they are on all six days, so their players get six
                ' tournament games each.
                If PlayerList(k).TeamID = 5 Or PlayerList(k).TeamID = 6 Then TourneyStatsList(k).G = 6 : TourneyStatsList(k).Points = k Mod 100
            End If
        Next
        ' Wins cycle from 0 to 24. For example, team 30 gets 5 and team 25 gets 0.
        For t = 1 To TeamList.Count : TeamList(t).Wins = t Mod 25 : Next
    End Sub

    <Fact>
    Public Sub H01_AdvanceOpensTheStagePageOnUserDays()
        ' On a user day, Advance returns the stage page as nextpage instead of moving the
        ' calendar. That is why the date is still 344 afterwards.
        Dim o = At(344, "call sidemenu.loadMessage", "call sidemenu.loadAdvance")
        Assert.Contains("html #stage: <b><i class='calendar alternate outline icon'></i>COACH CAROUSEL</b>", o)
        Assert.Contains("View Stage", o)
        Assert.Contains("return: {""message"":""Please be patient while this process completes""}", o)
        Assert.Contains("return: {""reload"":false,""action"":false,""nextpage"":""jobsearch.html""}", o)
        Assert.Equal(344, League.GameDate)
        ' Opening the nextpage the Advance call returned is what takes the coach to the job
        ' search.
        o = At(344, "call sidemenu.loadNextPage {""nextpage"":""jobsearch.html""}")
        Assert.Contains("page: jobsearch", o)
        ' The commissioner gets his own schedule screen on day 141.
        At(141)
        ' The At(141) call above only sets the day and loads the dashboard as coach 1; its output
        ' is dropped.
        o = At141Commish()
        Assert.Contains("""nextpage"":""commishschedule.html""", o)
    End Sub

    Private Shared Function At141Commish() As String
        ' UserLoaded 0 is the commissioner's login. It is set for this one Run only, and Finally
        ' puts coach 1 back even when Run throws, so later tests still act as coach 1.
        UserLoaded = 0
        Try
            ' No dashboard visit is made here, so the command runs on the page At(141) left open.
            Return PageHost.Run("call sidemenu.loadAdvance")
        Finally
            UserLoaded = 1
        End Try
    End Function

    <Fact>
    Public Sub H01_AutoOffseasonAdvancesBudgetDayByItself()
        ' In the first season, budgeting leads straight to summer travel on day 56. H03 uses the
        ' second season, where the same day-1 Advance goes to day 22 and the transfer portal.
        League.SeasonID = League.FirstYear
        At(1)
        ' AutoOffseason is on only around this one Run. Finally switches it off even on failure,
        ' so At and the later tests don't inherit it.
        League.AutoOffseason = True
        Dim o As String
        Try
            o = PageHost.Run("call sidemenu.loadAdvance")
        Finally
            League.AutoOffseason = False
        End Try
        ' With AutoOffseason on, Advance runs the budget stage itself and asks for a reload with
        ' no nextpage, moving the day from 1 to 56.
        Assert.Contains("return: {""action"":true,""reload"":true,""nextpage"":""""}", o)
        Assert.Equal(56, League.GameDate)
    End Sub

    <Fact>
    Public Sub H02_BudgetingCapsSpendAndAdvancesToSummerTravel()
        League.SeasonID = League.FirstYear
        ' The budget is captured before anything is spent, so the check below can prove
        ' CurrentBudget falls by exactly the spend.
        Dim budget = TeamList(5).CurrentBudget
        ' The training request is far above any budget, to force the cap.
        Dim o = At(1, "call sidemenu.loadAdvance", "call sidemenu.loadNextPage {""nextpage"":""budgeting.html""}", "call returnItems",
                   "call loadUpdateTrain {""i1"":99999999}")
        Assert.Contains("""nextpage"":""budgeting.html""", o)
        Assert.Contains("Allocate Budget", o)
        ' Over the limit: training is cut to what the budget less staff leaves.
        Dim avail = TeamList(5).OrigBudget - (From s In {2, 3, 4} Where TeamList(5).GetCoachID(s) > 0 Select CoachList(TeamList(5).GetCoachID(s)).ContractPerYear).Sum()
        Assert.Equal(avail - TeamList(5).FacAmenitySpend - TeamList(5).FacWellnessSpend, TeamList(5).FacTrainSpend)
        Assert.Contains("html #labAvailable: $0,000", o)
        ' loadSuggest fills in a spend plan and loadAdvance applies it. CurrentBudget must then
        ' drop by the three facility spends together.
        o = At(1, "call sidemenu.loadNextPage {""nextpage"":""budgeting.html""}", "call loadSuggest", "call loadAdvance")
        Dim spent = TeamList(5).FacTrainSpend + TeamList(5).FacAmenitySpend + TeamList(5).FacWellnessSpend
        Assert.True(spent > 0)
        Assert.Equal(budget - spent, TeamList(5).CurrentBudget)
        Assert.Contains("SUMMER TRAVEL</b>", o)
        Assert.Equal(56, League.GameDate)
    End Sub

    <Fact>
    Public Sub H03_TransferPortalScoutsOffersAndRunsASession()
        ' In the second season, budgeting's Advance stops at day 22 for the transfer portal
        ' instead of going on to day 56.
        League.SeasonID = League.FirstYear + 1
        ' The staff is filled first: the session refuses to run with a vacancy, which this test
        ' checks on purpose further down.
        FillStaff()
        At(1, "call sidemenu.loadNextPage {""nextpage"":""budgeting.html""}", "call loadAdvance")
        Assert.Equal(22, League.GameDate)
        Assert.True(TransferList.Count > 0)
        ' Two scholarships are set so that one offer leaves the label at 1.
        TeamList(5).ScholarshipsAvail = 2
        ' An offer needs room on the roster (fewer than 15): the coach cuts players as a user would.
        For n = 1 To TeamList(5).NumPlayers - 14
            At(22, "go teamroster.html", "call loadShowRatings", $"call loadSetButtons {{""iPlayer"":{TeamList(5).GetCurrentPlayers(TeamList(5).NumPlayers)}}}", "call loadCutPlayer", "call loadAcceptCutPlayer")
        Next
        ' The count is taken before the session, so the session can be shown to remove players
        ' from the portal.
        Dim pid = TransferList(1).PlayerID, before = TransferList.Count
        ' The same player is scouted, contacted and offered, then shown again. The output
        ' therefore holds both the first offer's result and the page's later state.
        Dim o = At(22, "call sidemenu.loadAdvance", "call sidemenu.loadNextPage {""nextpage"":""recruittransfers.html""}",
                   $"call loadShowPlayer {{""iTransfer"":{pid}}}", $"call loadScout {{""iTransfer"":{pid}}}", $"call loadContact {{""iTransfer"":{pid}}}",
                   $"call loadOffer {{""iTransfer"":{pid}}}", $"call loadShowPlayer {{""iTransfer"":{pid}}}")
        Assert.Contains("""nextpage"":""recruittransfers.html""", o)
        Assert.Contains("Transfer Portal  [Session 1 of 10]", o)
        Assert.Contains("""offerok"":true}", o)
        Assert.Contains("html #labScholarships: 1", o)
        ' A second offer to the same player is refused.
        Assert.Contains("""offerok"":false}", o)
        ' A staff vacancy keeps the session from running.
        Dim asst = TeamList(5).GetCoachID(2)
        ' Clearing slot 2 opens a staff vacancy. The assistant is put back before the assertions,
        ' so a failing check can't leave the shared team short-staffed.
        TeamList(5).SetCoachID(0, 2)
        o = At(22, "call sidemenu.loadNextPage {""nextpage"":""recruittransfers.html""}", "call loadAdvance")
        TeamList(5).SetCoachID(asst, 2)
        Assert.Contains("missing one more more assistant coaches", o)
        Assert.Equal(22, League.GameDate)
        ' With the full staff back, the same Advance runs session 1 and moves the day from 22 to
        ' 26.
        o = At(22, "call sidemenu.loadNextPage {""nextpage"":""recruittransfers.html""}", "call loadAdvance")
        Assert.Equal(26, League.GameDate)
        Assert.True(TransferList.Count < before)
        Assert.Contains("TRANSFERS</b>", o)
    End Sub

    <Fact>
    Public Sub H04_SummerTravelRefusesCampsOverBudgetAndStartsRecruiting()
        ' A budget of 1000 can't pay for all nine camps, so the camp page answers advance "N" and
        ' the day stays put.
        TeamList(5).CurrentBudget = 1000
        Dim all = "{""b1"":true,""b2"":true,""b3"":true,""b4"":true,""b5"":true,""b6"":true,""b7"":true,""b8"":true,""b9"":true}"
        Dim o = At(56, "call sidemenu.loadAdvance", "call sidemenu.loadNextPage {""nextpage"":""summertravel.html""}", "call loadCamps " & all)
        Assert.Contains("""nextpage"":""summertravel.html""", o)
        Assert.Contains("You have selected more camps than you can afford in your budget", o)
        Assert.Contains("return: {""advance"":""N""}", o)
        ' 200000 pays for camp 1 alone. Only camp 1 is sent to loadAdvance, so only its visit is
        ' recorded, and the day moves from 56 to 57.
        TeamList(5).CurrentBudget = 200000
        o = At(56, "call sidemenu.loadNextPage {""nextpage"":""summertravel.html""}", "call loadCamps {""b1"":true}", "call loadAdvance {""b1"":true}")
        Assert.Contains("return: {""advance"":""Y""}", o)
        Assert.True(TeamList(5).GetCampVisit(1))
        Assert.False(TeamList(5).GetCampVisit(2))
        Assert.Equal(57, League.GameDate)
        Assert.Contains("RECRUITING</b>", o)
    End Sub

    <Fact>
    Public Sub H05_SummerCampRunsAndAnnouncesTheNextCamp()
        ' The day-1 reports put recruits into the national camps (1, 2, 3 and 9).
        For r = 1 To RecruitList.Count
            ' Recruits 1-100 go to camp 1, 101-200 to camp 2, 201-400 to camp 3 and 401-550 to
            ' camp 9; the rest attend none. For example, r = 250 goes to camp 3. With fewer than
            ' 550 recruits, the later camps are simply smaller.
            RecruitList(r).CampAttend = If(r <= 100, 1, If(r <= 200, 2, If(r <= 400, 3, If(r <= 550, 9, 0))))
        Next
        ' The mail is counted before the stage, so exactly one new commissioner email with that
        ' subject can be asserted.
        Dim mails = Rows(g_commishDB, "SELECT COUNT(*) AS n FROM Emails WHERE Subject = 'Las Vegas Revue'")
        Dim o = At(65, "call sidemenu.loadMessage", "call sidemenu.loadAdvance")
        Assert.Contains("SUMMER CAMP</b>", o)
        Assert.Contains("return: {""action"":true,""reload"":true,""nextpage"":""""}", o)
        Assert.DoesNotContain("error", o)
        Assert.Equal(68, League.GameDate)
        Assert.Equal(mails + 1, Rows(g_commishDB, "SELECT COUNT(*) AS n FROM Emails WHERE Subject = 'Las Vegas Revue'"))
    End Sub

    <Fact>
    Public Sub H06_RecruitingWeekAnnouncesNortonCandidates()
        ' Owner database 1's mail with this subject is counted before the stage, to prove the
        ' recruiting week adds exactly one.
        Dim mails = Rows(g_ownerDB(1), "SELECT COUNT(*) AS n FROM Emails WHERE Subject = 'Norton Candidates Announced'")
        Dim o = At(92, "call sidemenu.loadMessage", "call sidemenu.loadAdvance")
        Assert.Contains("Processing Recruiting. Please be patient", o)
        Assert.Contains("return: {""action"":true,""reload"":true,""nextpage"":""""}", o)
        Assert.DoesNotContain("error", o)
        Assert.Equal(99, League.GameDate)
        ' The stage must have filled at least Norton slot 1.
        Assert.True(League.GetNortonList(1) > 0)
        Assert.Equal(mails + 1, Rows(g_ownerDB(1), "SELECT COUNT(*) AS n FROM Emails WHERE Subject = 'Norton Candidates Announced'"))
    End Sub

    <Fact>
    Public Sub H07_ScheduleIsBuiltAndTheCoachFinalizesIt()
        ' Advancing from day 134 builds the schedule and lands on day 141.
        Dim o = At(134, "call sidemenu.loadAdvance")
        Assert.Equal(141, League.GameDate)
        Assert.Contains("SCHEDULING</b>", o)
        ' Team 5's games are counted over every day's list, as home side or visitor. This needs
        ' each of days 1 to 142 to hold a list, not Nothing.
        Dim games = Enumerable.Range(1, 142).Sum(Function(d) Enumerable.Range(1, ScheduleList(d).Count).Count(Function(g) ScheduleList(d)(g).Home = 5 Or ScheduleList(d)(g).Visitor = 5))
        Assert.True(games > 20, games & " games")
        o = At(141, "call sidemenu.loadAdvance", "call sidemenu.loadNextPage {""nextpage"":""setupschedule.html""}", "call returnItems", "call loadShowSchedule")
        Assert.Contains("""nextpage"":""setupschedule.html""", o)
        Assert.Contains("Finalize Scheduling", o)
        Assert.Contains("<td>False</td></tr>", o)
        ' Finalizing from the schedule page moves the day from 141 to 148.
        o = At(141, "call sidemenu.loadNextPage {""nextpage"":""setupschedule.html""}", "call loadAdvance")
        Assert.Equal(148, League.GameDate)
        Assert.Contains("RECRUITING</b>", o)
    End Sub

    <Fact>
    Public Sub H08_PracticeWeekRaisesAwareness()
        Dim players = Enumerable.Range(1, TeamList(5).NumPlayers).Select(Function(i) PlayerList(TeamList(5).GetCurrentPlayers(i))).ToList()
        ' Of the 20 practice sets, only sets 1 and 11 get minutes (100 each); all others get 0.
        For s = 1 To 20 : TeamList(5).SetPracticeSet(If(s = 1 Or s = 11, 100, 0), s) : Next
        ' Every player starts at 10 in offensive awareness 1 and 2 and in defensive awareness 1.
        ' With 13 players, a gain shows as a sum above 130. Offensive awareness 2 staying at 10
        ' shows that zero-minute sets add nothing.
        For Each p In players : p.SetOffenseAware(10, 1) : p.SetOffenseAware(10, 2) : p.SetDefenseAware(10, 1) : Next
        ' The practice week runs from day 155 and ends on day 162.
        Dim o = At(155, "call sidemenu.loadMessage", "call sidemenu.loadAdvance")
        Assert.Contains("Processing Recruiting and Running Practices", o)
        Assert.Contains("PRACTICE/RECRUIT</b>", o)
        Assert.DoesNotContain("error", o)
        Assert.Equal(162, League.GameDate)
        Assert.True(players.Sum(Function(p) p.GetOffenseAware(1)) > 10 * players.Count)
        Assert.True(players.Sum(Function(p) p.GetDefenseAware(1)) > 10 * players.Count)
        ' A set with no minutes gains nothing.
        Assert.All(players, Sub(p) Assert.Equal(10, p.GetOffenseAware(2)))
    End Sub

    <Fact>
    Public Sub H09a_AwardsAreChosenStoredAndJobsOpen()
        ' PlayedSeason supplies the stats, wins, finals and Norton list that the winners are
        ' calculated from.
        PlayedSeason()
        ' Winners are calculated, conference 0 is chosen, award 1 is shown, and loadEndAwards
        ' closes the stage, taking the day from 339 to 344.
        Dim o = At(339, "call sidemenu.loadAdvance", "call sidemenu.loadNextPage {""nextpage"":""yearawards.html""}", "call loadCalculateWinners",
                   "call loadChangeConf {""conf"":0}", "call loadShowAward {""award"":1}", "call loadEndAwards")
        Assert.Contains("""nextpage"":""yearawards.html""", o)
        Assert.Contains("Awards Presentation", o)
        Assert.Contains("html #cards: <div class='ui inverted cards'>", o)
        Assert.DoesNotContain("error", o)
        ' The Norton Award must be written to the game database for the current season. H09a_F9_K6
        ' reads these rows back later.
        Assert.True(Rows(g_gameDB, $"SELECT COUNT(*) AS n FROM Awards WHERE Season = {League.SeasonID} AND AwardName = 'Norton Award'") >= 1)
        Assert.True(Rows(g_ownerDB(1), "SELECT COUNT(*) AS n FROM Emails WHERE Subject = 'Coaching Jobs Available!'") >= 1)
        Assert.Equal(344, League.GameDate)
        Assert.Contains("COACH CAROUSEL</b>", o)
    End Sub

    <Fact>
    Public Sub H09a_F9_K6_TeamPagesAndAlmanacListTheAwardsTheStageStored()
        ' Awards H09a's stage chose, each under its option on the winner's team page and in the almanac's season.
        Dim almanac = At(344, "go almanac.html", "call loadShowAwardWinners {""yearselect"":" & League.SeasonID & ",""conf"":0}")
        Dim mop = League.GetMainTourn & " Tournament Most Outstanding Player"
        ' Each tuple holds the team-page option, the award name as stored, and the label the
        ' almanac shows. The coach award, for example, is stored with a trailing " Award" that the
        ' almanac drops.
        For Each award In {(25, "Norton Award", "Norton Award"), (26, mop, mop), (30, "WS Coach of the Year Award", "WS Coach of the Year")}
            ' The first stored row for the award is used. It exists only if H09a has run, which
            ' the name ordering guarantees.
            Dim row = g_gameDB.loadDataListSQL($"SELECT * FROM Awards WHERE Season = {League.SeasonID} AND AwardName = '{award.Item2}'")(0)
            ' The winner's team is opened through the side menu with the row's TeamID, and its
            ' award option then lists the winner with the season in brackets.
            Dim o = At(344, "call sidemenu.loadTeamMenu {""i1"":" & row("TeamID") & "}", "go teaminfo.html", "call loadShowAward {""option"":" & award.Item1 & "}")
            Assert.Contains($"<tr><td>{row("PlayerName")} ({League.SeasonID})</td></tr>", o)
            Assert.Contains($"<b>{award.Item3}</b></td><td><img src='disk://graphics/logos/{TeamList.Item(row("TeamID")).GetLogoPath}' style='width:29px; height:29px'>{row("PlayerName")}", almanac)
        Next
    End Sub

    <Fact>
    Public Sub H09b_JobSearchFillsEveryHeadCoachJob()
        ' Coach history is recorded before the job search, as the season's end needs too.
        Leagues.CoachHistory()
        ' Team 6's coach leaves.
        Dim hc = TeamList(6).GetCoachID(1)
        ' Clearing team 6's head coach, and the coach's team, guarantees at least one vacancy.
        ' That matches the pattern's [1-9][0-9]*, a count of one or more with no leading zero.
        TeamList(6).SetCoachID(0, 1) : CoachList(hc).TeamID = 0
        Dim o = At(344, "call sidemenu.loadNextPage {""nextpage"":""jobsearch.html""}", "call loadVacancies", "call loadAdvance")
        Assert.Matches("There are currently [1-9][0-9]* head coaching vacancies", o)
        ' After Advance, every team from 1 to Count must have a head coach in slot 1.
        Assert.All(Enumerable.Range(1, TeamList.Count), Sub(t) Assert.True(TeamList(t).GetCoachID(1) > 0))
        Assert.Equal(351, League.GameDate)
        Assert.Contains("STAFF HIRING</b>", o)
        ' The human coach 1 keeps team 5 through the carousel.
        Assert.Equal(5, CoachList(1).TeamID)
    End Sub

    <Fact>
    Public Sub H09c_HiringStaffNeedsAFullStaffToAdvance()
        ' If slot 3 is filled, it is emptied, so the staff is short when loadAdvanceAll runs.
        Dim asst = TeamList(5).GetCoachID(3)
        If asst > 0 Then TeamList(5).SetCoachID(0, 3)
        ' The offer to coach 30 asks for 9 years, above the 7-year limit, and the page refuses it.
        ' loadAdvanceAll with the slot still empty answers finishok "N", and the day stays at 351.
        Dim o = At(351, "call sidemenu.loadAdvance", "call sidemenu.loadNextPage {""nextpage"":""hirestaff.html""}", "call loadPageItems",
                   "call loadMakeOffer {""iCoach"":30,""level"":""3"",""i1"":1000,""i2"":9}", "call loadAdvanceAll")
        Assert.Contains("""nextpage"":""hirestaff.html""", o)
        Assert.Contains("You cannot offer more than 7 years", o)
        Assert.Contains("return: {""finishok"":""N""}", o)
        Assert.Equal(351, League.GameDate)
        ' The removed assistant is put back, and FillStaff fills any other empty slot before the
        ' second try.
        If asst > 0 Then TeamList(5).SetCoachID(asst, 3)
        FillStaff()
        ' Both mailboxes are counted before the stage, to show that it sends exactly one owner
        ' mail and one commissioner mail.
        Dim mails = Rows(g_ownerDB(1), "SELECT COUNT(*) AS n FROM Emails WHERE Subject = 'Year End Tasks'")
        Dim board = Rows(g_commishDB, "SELECT COUNT(*) AS n FROM Emails WHERE Subject = 'Board Requests'")
        ' With a full staff, finishing moves the day from 351 to 358.
        o = At(351, "call sidemenu.loadNextPage {""nextpage"":""hirestaff.html""}", "call loadAdvanceAll")
        Assert.Contains("return: {""finishok"":""Y""}", o)
        Assert.Equal(358, League.GameDate)
        Assert.Equal(mails + 1, Rows(g_ownerDB(1), "SELECT COUNT(*) AS n FROM Emails WHERE Subject = 'Year End Tasks'"))
        Assert.Equal(board + 1, Rows(g_commishDB, "SELECT COUNT(*) AS n FROM Emails WHERE Subject = 'Board Requests'"))
        Assert.Contains("YEAR END TASKS</b>", o)
    End Sub

    <Fact>
    Public Sub H10_YearEndTasksPetitionTheBoard()
        ' All of owner 1's mail is counted, since the board petition only has to add something.
        Dim mails = Rows(g_ownerDB(1), "SELECT COUNT(*) AS n FROM Emails")
        ' The board screen is opened, and loadAdvance ends the tasks, moving the day from 358 to
        ' 365.
        Dim o = At(358, "call sidemenu.loadAdvance", "call sidemenu.loadNextPage {""nextpage"":""yearendtasks.html""}", "call returnItems",
                   "call loadBoard2", "call loadAdvance")
        Assert.Contains("""nextpage"":""yearendtasks.html""", o)
        Assert.Contains("Year End Tasks", o)
        Assert.Contains("html #boardbudget: <i class='money bill icon' style='color:white'>", o)
        Assert.Contains("js: vbBoardDisplay()", o)
        Assert.Equal(365, League.GameDate)
        Assert.True(Rows(g_ownerDB(1), "SELECT COUNT(*) AS n FROM Emails") > mails)
        Assert.Contains("END SEASON</b>", o)
    End Sub

    <Fact>
    Public Sub H11_EndOfSeasonStartsTheNextSeason()
        ' A full played season and coach history are what the season's end processes.
        PlayedSeason()
        Leagues.CoachHistory()
        ' No more recruits signed than players leave: each signed recruit takes a leaving player's record.
        Dim places = Enumerable.Range(1, PlayerList.Count).Count(Function(k) PlayerList(k).Declaring)
        For r = 1 To RecruitList.Count
            If RecruitList(r).Signed Then places -= 1 : If places < 0 Then RecruitList(r).Signed = False
        Next
        Dim season = League.SeasonID
        ' GPAs are keyed by UniquePID, not by index, because the new season reuses leaving
        ' players' records for recruits. ToDictionary throws if two players share a UniquePID.
        Dim gpa = Enumerable.Range(1, PlayerList.Count).ToDictionary(Function(k) PlayerList(k).UniquePID, Function(k) PlayerList(k).GPA)
        Const sql = "SELECT COUNT(*) AS n FROM Transactions WHERE [Transaction] LIKE 'Declared academically ineligible%'"
        ' Ineligibility rows are counted before the season's end, so only the new rows are
        ' compared.
        Dim rowsBefore = Rows(g_gameDB, sql)
        ' The season's end wraps the date to day 1 and raises SeasonID by one.
        Dim o = At(365, "call sidemenu.loadMessage", "call sidemenu.loadAdvance")
        Assert.Contains("Processing season ending items", o)
        Assert.Contains("return: {""action"":true,""reload"":true,""nextpage"":""""}", o)
        Assert.DoesNotContain("error", o)
        Assert.Equal(1, League.GameDate)
        Assert.Equal(season + 1, League.SeasonID)
        Assert.Contains("BUDGETING</b>", o)
        ' Grades fall as well as rise. The season's last grade check records whom it declares
        ' ineligible, as does the new season's (whose marks stand), so there are more rows than marks.
        Assert.True(Enumerable.Range(1, PlayerList.Count).Any(Function(k) gpa.ContainsKey(PlayerList(k).UniquePID) AndAlso PlayerList(k).GPA < gpa(PlayerList(k).UniquePID)))
        ' marked counts the players whose InjuryID is 55 after the rollover. The new rows must
        ' exceed that count.
        Dim marked = Enumerable.Range(1, PlayerList.Count).Count(Function(k) PlayerList(k).InjuryID = 55)
        Assert.True(Rows(g_gameDB, sql) - rowsBefore > marked, marked & " marked")
    End Sub
End Class
