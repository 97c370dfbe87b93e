Imports Xunit
Imports Xunit.Abstractions
Imports Xunit.Sdk
Imports EVVITO.ModGlobals

''' <summary>Runs a class's tests in name order, so the league's calendar moves as the tests expect.</summary>
Public Class ByNameOrderer
    Implements ITestCaseOrderer
    ''' <summary>
    ''' Sorts by the method name alone, using the default string comparison, so numeric parts
    ''' compare character by character. For example, "I10_…" sorts before "I3b_…" because '1' comes
    ''' before '3', and "I3b_…" sorts before "R1_…". Within this class the run order is therefore
    ''' I01 to I10, then I3b, then R1 to R4.
    ''' </summary>
    Public Function OrderTestCases(Of T As ITestCase)(testCases As IEnumerable(Of T)) As IEnumerable(Of T) Implements ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(c) c.TestMethod.Method.Name)
    End Function
End Class

''' <summary>
''' One league (I7A): day 1 tries the recruiting page, then budgeting and summer travel
''' lead to day 57 where recruiting opens. I01-I07 act in the first week, I08 advances the weeks to
''' day 141, and the later tests use the commitments made by then.
''' </summary>
<TestCaseOrderer("Tests.ByNameOrderer", "Tests")>
Public Class RecruitingTests
    ''' <summary>
    ''' The league is built once, on the first read of Value, by whichever test runs first. The
    ''' string it holds is the transcript of these setup commands. R1 searches it for the refusal on
    ''' day 1 and for the order of the page markers, and I01 checks that it ends on the recruiting
    ''' page.
    ''' </summary>
    Private Shared ReadOnly Start As New Lazy(Of String)(Function() Leagues.NewLeague("I7A",
        "call sidemenu.loadRecruiting", "call sidemenu.loadAdvance", "go budgeting.html", "call loadSuggest", "call loadAdvance",
        "call sidemenu.loadAdvance", "go summertravel.html", "call loadAdvance", "call sidemenu.loadRecruiting"))
    ''' <summary>
    ''' The human's team index. Every TeamList lookup and every interest or offer check in this
    ''' class uses it.
    ''' </summary>
    Private Const T As Integer = 5
    ''' <summary>
    ''' I04 sets this and R3 reads it, so R3 depends on the name ordering. If R3 runs without I04
    ''' having run, the value is still 0.
    ''' </summary>
    Private Shared hosted As Integer

    Private Shared Function Run(ParamArray commands() As String) As String
        ' Reading Start.Value guarantees the league and its recruit list exist before any command
        ' is sent to the page host.
        Dim s = Start.Value
        Return PageHost.Run(commands)
    End Function

    ''' <summary>
    ''' Scans RecruitList from index 1 and returns the index of the (skip+1)-th recruit that passes
    ''' the test. For example, skip = 2 returns the third match. If fewer matches exist, it returns
    ''' 0. Tests pass different skip counts with the same predicate so that they reach different
    ''' recruits.
    ''' </summary>
    Private Shared Function Pick(test As Func(Of EVVITO.clsRecruit, Boolean), Optional skip As Integer = 0) As Integer
        ' Forces the lazy league build, as Run does, so RecruitList is populated before the loop
        ' reads its Count.
        Dim n = Start.Value.Length
        For i = 1 To RecruitList.Count
            If test(RecruitList(i)) Then
                If skip = 0 Then Return i
                skip -= 1
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Produces "First Last", the form the page messages use, so tests can look for it inside the
    ''' returned text.
    ''' </summary>
    Private Shared Function Name(r As Integer) As String
        Return RecruitList(r).GetFirstName & " " & RecruitList(r).GetLastName
    End Function

    ''' <summary>
    ''' Reads this recruit's rows from RecruitSkills in the first owner database. The list is empty
    ''' until something has recorded skills for him, which is why I06 polls Count.
    ''' </summary>
    Private Shared Function Skills(r As Integer) As List(Of Dictionary(Of String, Object))
        Return g_ownerDB(1).loadDataListSQL("SELECT * FROM RecruitSkills WHERE RecruitID = " & r)
    End Function

    ''' <summary>
    ''' Builds the JSON argument for loadRecruits. In I01, pool 108 with position 1 returns every
    ''' position-1 recruit in the league. Pool 43 with position 8 returns every recruit from state
    ''' 43, whatever his position. So 108 leaves the state open and 8 leaves the position open. In
    ''' I02, list 4 returns only the one recruit just put on the lists.
    ''' </summary>
    Private Shared Function Filter(pool As Integer, list As Integer, position As Integer) As String
        Return "call loadRecruits {""selectpool"":" & pool & ",""selectlist"":" & list & ",""selectavail"":1,""selectjuco"":1,""selectposition"":" & position & ",""selectstar"":9,""colsort"":0,""datatoggle"":0}"
    End Function

    ''' <summary>
    ''' Counts the occurrences of the recruit-link class in the HTML, which stands in for the number
    ''' of listed rows.
    ''' </summary>
    Private Shared Function Rows(html As String) As Integer
        Return Text.RegularExpressions.Regex.Matches(html, "class='recruit-link'").Count
    End Function

    <Fact>
    Public Sub I01_PoolFiltersByStateAndPositionAndKeepsChoice()
        Dim s = Start.Value
        Assert.Contains("page: recruiting", s)
        ' Two filter calls and then returnItems. The last filter sent (pool 43, position 8) should
        ' be what returnItems reports back.
        Dim o = Run(Filter(108, 1, 1), Filter(43, 1, 8), "call returnItems")
        ' The transcript separates commands with "> call". parts(0) holds whatever came before the
        ' first command, and parts(1) to parts(3) hold the outputs of the three calls in order.
        Dim parts = o.Split(New String() {"> call"}, StringSplitOptions.None)
        Assert.Equal(Enumerable.Range(1, RecruitList.Count).Count(Function(i) RecruitList(i).Position = 1), Rows(parts(1)))
        Assert.Equal(Enumerable.Range(1, RecruitList.Count).Count(Function(i) RecruitList(i).GetHomeState = GetStateByNumber(43)), Rows(parts(2)))
        Assert.Contains("""selectposition"":8", parts(3))
        Assert.Contains("""selectpool"":43", parts(3))
    End Sub

    <Fact>
    Public Sub I02_CallAndWatchListsFromPageAndCard()
        ' a is the first recruit in the list and b the second, since the always-true test matches
        ' everyone.
        Dim a = Pick(Function(r) True), b = Pick(Function(r) True, 1)
        ' Adding a to the call list a second time must be refused with a message. The list-4
        ' filter then shows the single recruit on it.
        Dim o = Run("call loadAddBoth {""iRecruit"":" & a & "}", "call loadAddCall {""iRecruit"":" & a & "}", Filter(108, 4, 8))
        Assert.Contains(Name(a) & " has been added to both lists", o)
        Assert.Contains(Name(a) & " is already on the call list", o)
        Assert.Equal(1, Rows(o))
        ' Adding from the card places b in watch slot 2, because a already holds slot 1 from
        ' loadAddBoth.
        o = Run("modal recruitcard?recruitID=" & b, "call recruitcard.loadRCAddWatchList")
        Assert.Equal(b, TeamList(T).GetWatchList(2))
        ' Removing a from both lists drops the call count back to 0 and moves b up into watch slot
        ' 1.
        o = Run("close", "call loadRemoveBoth {""iRecruit"":" & a & "}")
        Assert.Contains("html #labCalls: 0/50", o)
        Assert.Equal(b, TeamList(T).GetWatchList(1))
        ' Clearing everything leaves watch slot 1 empty, which reads as 0.
        o = Run("call loadClearAllActions")
        Assert.Contains("Your call and watch lists have been cleared", o)
        Assert.Equal(0, TeamList(T).GetWatchList(1))
    End Sub

    <Fact>
    Public Sub I03_OfferAndRevokeScholarship()
        ' A recruit with positive interest in team 5, so the offer and revoke messages apply to
        ' him.
        Dim r = Pick(Function(x) x.GetInterest(T) > 0)
        ' Both values are captured before the offer so the later steps can be checked as exact
        ' differences.
        Dim left = TeamList(T).ScholarshipsAvail, interest = RecruitList(r).GetInterest(T)
        Dim o = Run("call loadOfferScholarship {""iRecruit"":" & r & "}")
        Assert.Contains("html #labScholarships: " & (left - 1), o)
        Assert.True(RecruitList(r).GetScholarshipOffer(T))
        o = Run("call loadRevokeScholarship {""iRecruit"":" & r & "}")
        Assert.Contains(Name(r) & " has had his scholarship offer revoked!", o)
        Assert.False(RecruitList(r).GetScholarshipOffer(T))
        ' A revoke costs 40 interest. For example, an interest of 70 before the offer becomes 30
        ' after the revoke.
        Assert.Equal(interest - 40, RecruitList(r).GetInterest(T))
        ' Offering again from the card restores the offer. Remaining scholarships end at left - 1
        ' again, which shows the revoke had returned the first one.
        Run("modal recruitcard?recruitID=" & r, "call recruitcard.loadRCOfferScholarship", "close")
        Assert.True(RecruitList(r).GetScholarshipOffer(T))
        Assert.Equal(left - 1, TeamList(T).ScholarshipsAvail)
    End Sub

    <Fact>
    Public Sub I04_FilmAndHostAndVisitAreBookedAndCharged()
        Dim st = TeamList(T).GetState
        ' A home-state recruit ranked past 1000 still agrees in R3 after the weeks have moved the ranks.
        hosted = Pick(Function(x) x.GetWSSNRank(1) > 1000 And x.GetHomeState = st)
        ' This test uses the second positive-interest recruit (skip 1), leaving the first to I03.
        Dim film = Pick(Function(x) x.GetInterest(T) > 0, 1)
        Dim budget = TeamList(T).CurrentBudget
        Dim o = Run("call loadRecruitPlayer {""iRecruit"":" & film & "}", "call loadGameTape {""iRecruit"":" & film & "}")
        ' Day 57 is the quiet period: film and hosting are open, live scouting and home visits are not.
        Assert.Contains("""film"":true,""scout"":false,""host"":true,""visit"":false", o)
        Assert.Contains("We will watch game film of " & Name(film), o)
        Assert.Equal(film, TeamList(T).GetGameTapes(1))
        ' Booking film costs 20 from the current budget. For example, 500 becomes 480.
        Assert.Equal(budget - 20, TeamList(T).CurrentBudget)
        ' Hosting is requested twice: the first request books him and the second returns the
        ' "already set" message. loadVisit then records pitch 3 against the same slot 1.
        o = Run("call loadRecruitPlayer {""iRecruit"":" & hosted & "}", "call loadHost {""iRecruit"":" & hosted & "}", "call loadHost {""iRecruit"":" & hosted & "}",
                "call loadVisit {""iRecruit"":" & hosted & ",""iPitch"":3}")
        Assert.Contains("We will host " & Name(hosted) & " for a visit", o)
        Assert.Contains(Name(hosted) & " is already set to visit our school.", o)
        Assert.Equal(hosted, TeamList(T).GetHosting(1))
        Assert.Equal(hosted, TeamList(T).GetVisiting(1))
        Assert.Equal(3, TeamList(T).GetVisitPitch(1))
        ' A third recruit is filmed from his card. His tape goes to slot 2 and is charged the same
        ' 20.
        Dim card = Pick(Function(x) x.GetInterest(T) > 0, 2)
        budget = TeamList(T).CurrentBudget
        Run("modal recruitcard?recruitID=" & card, "call recruitcard.ShowRecruitCardItems", "call recruitcard.loadRCFilm", "close")
        Assert.Equal(card, TeamList(T).GetGameTapes(2))
        Assert.Equal(budget - 20, TeamList(T).CurrentBudget)
    End Sub

    <Fact>
    Public Sub I05_RecruitCardAndDetailsAndNextCard()
        Dim r = Pick(Function(x) x.GetInterest(T) > 0, 3)
        ' The filter runs first, then the card opens. CardOrder is read afterwards to find which
        ' recruit ShowNextRecruit should move to.
        Dim o = Run(Filter(108, 1, 8), "modal recruitcard?recruitID=" & r, "call recruitcard.ShowRecruitCardItems", "call loadMoreData {""iRecruit"":" & r & "}")
        Assert.Contains("html #recruitcardheader: ", o)
        Assert.Contains(UCase(RecruitList(r).GetLastName) & "</b></p>", o)
        ' With no scouting yet, the card hides the ratings but still shows his national WSSN rank.
        Assert.Contains("html #reccard_ratingsarea: <i>Ratings Not Scouted</i>", o)
        Assert.Contains("WSSN RANKINGS</h4><div class='ui list'><div class='item'><div class='ui horizontal  label' style='background-color:#e6b219; color:white'>National - Overall</div>#" & RecruitList(r).GetWSSNRank(1), o)
        Assert.Contains("html #moredata_name: " & Name(r) & " (", o)
        ' Next steps from the linked recruit's place in the list's card order.
        Dim nxt = CardOrder(Array.IndexOf(CardOrder, r) + 1)
        o = Run("call recruitcard.ShowNextRecruit", "close")
        Assert.Contains("js: vbDisplayNewRecruitCard()", o)
        Assert.Contains(UCase(RecruitList(nxt).GetLastName) & "</b></p>", o)
    End Sub

    <Fact>
    Public Sub I06_TextingPitchRecordsRecruitPriority()
        Dim r = Pick(Function(x) x.GetInterest(T) > 0, 4)
        ' Response 2 opens the topic list. Discipline shows "No Info Yet" until the recruit has
        ' answered about it.
        Dim o = Run("modal recruitcard?recruitID=" & r, "call recruitcard.ShowRecruitCardItems", "call recruitcard.ShowText", "call recruitcard.loadRCResponse [2]")
        Assert.Contains("Hey Coach. What's up?", o)
        Assert.Contains("Pitch Coach Discipline <sup> No Info Yet</sup>", o)
        ' The recruit answers when a roll is within the coach's recruiting rating; otherwise he
        ' brushes it off and the topics show again.
        For i = 1 To 6
            If Skills(r).Count > 0 Then Exit For
            o = Run("call recruitcard.loadRCResponse [3]")
            If Skills(r).Count = 0 Then Run("call recruitcard.loadRCResponse [2]")
        Next
        Run("close")
        ' Pitching topic 3 records the recruit's third want in the Discipline column.
        Assert.Equal(RecruitList(r).GetPlayerWants(3), CInt(Skills(r)(0)("Discipline")))
        Assert.Contains("html #rccallerresponse: ", o)
        ' Each text spends a question, so the count has dropped below 20.
        Assert.True(TeamList(T).QuestionsLeft < 20)
    End Sub

    <Fact>
    Public Sub I07_PhoneCallsRecruitAndAthleticDirector()
        Dim r = Pick(Function(x) x.GetInterest(T) > 0, 5)
        ' Watch-listing the recruit makes him appear among the phone's callers in list 1. The call
        ' then runs from dialing through one response to hang-up.
        Dim o = Run("call loadAddWatch {""iRecruit"":" & r & "}", "call loadMakeRecCall {""iRecruit"":" & r & "}", "modal phone", "call phone.loadShowCallers [1]",
                    "call phone.loadMakeCall [" & r & ",1]", "call phone.loadResponse [1]", "call phone.loadEndCall")
        Assert.Contains("js: vbRecruitingCall(" & r & ")", o)
        Assert.Contains("Athletic Director</div>", o)
        Assert.Contains("data-value='" & r & "'>" & RecruitList(r).GetLastName & ", " & RecruitList(r).GetFirstName, o)
        Assert.Contains("html #callername: <h2>" & Name(r) & "</h2>", o)
        Assert.Contains("What did you want to discuss?", o)
        Assert.Contains("Let's talk about your parents", o)
        Assert.Contains("js: vbEndCall()", o)
        ' Caller list 2 holds the athletic director, dialed with recruit 0. His answer to response
        ' 2 sets the schedule level to 2.
        o = Run("call phone.loadShowCallers [2]", "call phone.loadMakeCall [0,2]", "call phone.loadResponse [2]", "close")
        Assert.Contains("html #callername: <h2>Athletic Director</h2>", o)
        Assert.Contains("OK I will do my best but can't promise anything.", o)
        Assert.Equal(2, TeamList(T).ScheduleLevel)
    End Sub

    <Fact>
    Public Sub I08_WeeksScoutRecruitsAndBringCommitments()
        ' The recruit whose film I04 booked in slot 1.
        Dim filmed = TeamList(T).GetGameTapes(1)
        ' Skip 20 takes the 21st qualified recruit without a verbal who is ranked past 1200, which
        ' keeps him away from the recruits picked earlier.
        Dim mine = Pick(Function(x) x.Qualified And Not x.Verbal And x.GetWSSNRank(1) > 1200, 20)
        ' Our own input: a recruit who wants only us, with an offer, commits once verbals open (day 124).
        RecruitList(mine).SetInterest(300, T)
        ' The offer is made before the advance so that the weeks that follow see both his interest
        ' and the offer.
        Dim o = Run("call loadOfferScholarship {""iRecruit"":" & mine & "}", "call sidemenu.loadAdvance")
        Assert.Contains("""action"":true", o)
        ' The film booked in I04 is processed by this first advance and counts as one scouting.
        Assert.Equal(1, CInt(Skills(filmed)(0)("TimesScouted")))
        ' Day 65 is an evaluation period: live scouting opens and always brings a staff note.
        Dim live = Pick(Function(x) x.GetInterest(T) > 0, 6)
        o = Run("call loadRecruitPlayer {""iRecruit"":" & live & "}", "call loadLiveGame {""iRecruit"":" & live & "}")
        Assert.Contains("""scout"":true", o)
        ' Advances week by week, up to 25 times, until the schedule setup page appears. That stop
        ' is expected on day 141.
        For i = 1 To 25
            o = Run("call sidemenu.loadAdvance")
            If o.Contains("setupschedule.html") Then Exit For
        Next
        Assert.Equal(141, League.GameDate)
        ' At least one note on the live-scouted recruit must carry the staff's in-person remark.
        Assert.Contains(g_ownerDB(1).loadDataListSQL("SELECT Note FROM RecruitNotes WHERE RecruitID = " & live), Function(n) n("Note").ToString.Contains(" play in person, our staff "))
        ' Every verbal row in Signings must match the recruit's own state, both Verbal and the
        ' committed team. More than one such row must exist.
        Dim verbals = g_gameDB.loadDataListSQL("SELECT * FROM Signings WHERE Type = 'V'")
        Assert.True(verbals.Count > 1)
        Assert.All(verbals, Sub(v) Assert.True(RecruitList(CInt(v("Recruit"))).Verbal And RecruitList(CInt(v("Recruit"))).CommittedTeam = CInt(v("Team"))))
        Assert.Equal(T, RecruitList(mine).CommittedTeam)
        ' The recruit filmed in I04 has been scouted by now, so his card shows the Overall rating
        ' label instead of "Ratings Not Scouted".
        o = Run("modal recruitcard?recruitID=" & filmed, "call recruitcard.ShowRecruitCardItems", "close")
        Assert.Contains("<div class='label' style='display:flex; align-items:left; color:#F3F4F4'>Overall</div>", o)
        o = Run("go recruitrankings.html", "call loadRankings {""iConf"":0}", "call loadShowTeamRecruits {""iTeam"":" & T & "}")
        Assert.Contains("<a teamID = " & T & " class ='team-link'>", o)
        Assert.Contains(Name(mine) & "</a><br>", o)
        Assert.Contains(") Verbal</td>", o)
    End Sub

    <Fact>
    Public Sub I09_IncomingClassShowsCommitsOffersAndInterest()
        ' The first recruit committed to team 5, which I08 guarantees exists.
        Dim mine = Pick(Function(x) x.CommittedTeam = T)
        ' The eighth uncommitted positive-interest recruit, so that he receives a fresh offer.
        Dim offered = Pick(Function(x) x.CommittedTeam = 0 And x.GetInterest(T) > 0, 7)
        Dim o = Run("go recruiting.html", "call loadOfferScholarship {""iRecruit"":" & offered & "}", "go incomingrecruits.html", "call loadShowCommits", "call loadShowOffers", "call loadShowInterest")
        ' parts(0) holds the page load and the offer, and parts(1) to parts(3) hold the commits,
        ' offers and interest outputs in that order.
        Dim parts = o.Split(New String() {"> call loadShow"}, StringSplitOptions.None)
        Assert.Contains("page: incomingrecruits", parts(0))
        Assert.Contains("<div class='value'>" & Enumerable.Range(1, RecruitList.Count).Count(Function(i) RecruitList(i).CommittedTeam = T) & "</div><div class='label'>COMMITMENTS</div>", parts(0))
        Assert.Contains(Name(mine) & "</a>", parts(1))
        Assert.Contains("Verbal</div>", parts(1))
        Assert.Contains(Name(offered) & "</a>", parts(2))
        ' A committed recruit is listed under commitments and not under offers.
        Assert.DoesNotContain(Name(mine) & "</a>", parts(2))
        Assert.Contains("<th>STATUS</th>", parts(3))
    End Sub

    <Fact>
    Public Sub I10_CommitmentRevealEndsOnCommittedSchool()
        ' The press conference with the fewest schools on the table (it pauses 3 s per school).
        Dim best = 0, fewest = 6
        For i = 1 To RecruitList.Count
            ' Counts the top-five slots that hold a school. For example, schools in slots 1, 2 and
            ' 4 give n = 3.
            Dim n = Enumerable.Range(1, 5).Count(Function(k) RecruitList(i).GetPlayerTop(k) > 0)
            If RecruitList(i).Verbal And n < fewest Then best = i : fewest = n
        Next
        Dim o = Run("modal recruitcard?recruitID=" & best, "modal schoolreveal", "close")
        Assert.Contains("html #spot1: ", o)
        Assert.Contains("html #spot3: ", o)
        ' Spot 4 must name the committed school, and its logo must be placed at the 730px
        ' position.
        Assert.Contains("html #spot4: " & TeamList(RecruitList(best).CommittedTeam).GetSchoolName, o)
        Assert.Contains("src='disk://graphics/logos/" & TeamList(RecruitList(best).CommittedTeam).GetLogoPath & "' style='position:absolute; left:730px", o)
        Assert.Contains("js: vbEndReveal()", o)
    End Sub

    ''' <summary>Once I08 has brought verbals (by name it runs after I10): revoking an offer, on the
    ''' page or on the card, leaves the recruit's verbal with another school.</summary>
    <Fact>
    Public Sub I3b_RevokeLeavesAnotherSchoolsVerbal()
        ' A recruit with a verbal to another school and no offer from team 5, so the offer and
        ' revoke are both new actions.
        Dim r = Pick(Function(x) x.Verbal And x.CommittedTeam <> T And Not x.GetScholarshipOffer(T))
        Dim team = RecruitList(r).CommittedTeam
        ' The revoke happens on the page and again on the card. Each time, the other school's
        ' verbal must survive.
        Dim o = Run("go recruiting.html", "call loadOfferScholarship {""iRecruit"":" & r & "}", "call loadRevokeScholarship {""iRecruit"":" & r & "}")
        Assert.Contains(Name(r) & " has had his scholarship offer revoked!", o)
        Assert.True(RecruitList(r).Verbal)
        Assert.Equal(team, RecruitList(r).CommittedTeam)
        Run("modal recruitcard?recruitID=" & r, "call recruitcard.loadRCOfferScholarship", "call recruitcard.loadRCRevokeScholarship", "close")
        Assert.False(RecruitList(r).GetScholarshipOffer(T))
        Assert.True(RecruitList(r).Verbal)
        Assert.Equal(team, RecruitList(r).CommittedTeam)
    End Sub

    <Fact>
    Public Sub R1_RecruitingClosedUntilJune26()
        Dim s = Start.Value
        ' Reads only the setup transcript. The refusal must come after its start and before the
        ' budgeting page.
        Dim closed = s.IndexOf("Recruiting is not available until June 26!")
        Assert.True(closed > 0 And closed < s.IndexOf("page: budgeting"))
        ' The recruiting page opens only after summer travel has been passed.
        Assert.True(s.IndexOf("page: recruiting") > s.IndexOf("page: summertravel"))
    End Sub

    <Fact>
    Public Sub R2_NoScholarshipLeftDisablesOffer()
        ' Skip 30 sets aside an uncommitted recruit with no offer, and the loop below never offers
        ' to him.
        Dim r = Pick(Function(x) x.CommittedTeam = 0 And Not x.GetScholarshipOffer(T), 30)
        ' Offers start at recruit 40 and move up, skipping anyone already offered and the
        ' set-aside r. The loop ends when no scholarships are left. It assumes enough recruits
        ' exist past 40 to use them all up.
        Dim k = 40
        Run("go recruiting.html")
        While TeamList(T).ScholarshipsAvail > 0
            If Not RecruitList(k).GetScholarshipOffer(T) And k <> r Then Run("call loadOfferScholarship {""iRecruit"":" & k & "}")
            k += 1
        End While
        Dim o = Run("call loadRecruitPlayer {""iRecruit"":" & r & "}", "modal recruitcard?recruitID=" & r, "call recruitcard.ShowRecruitCardItems", "close")
        Assert.Contains("<i class='graduation cap icon'></i>No Scholarships Left</button>", o)
        Assert.Contains("html #rcscholarship_area: <button type='button' class='ui labeled icon fluid green disabled button' id='btnrc_offerscholarship'>", o)
    End Sub

    <Fact>
    Public Sub R3_HostingRefusalsAndLimit()
        Dim st = TeamList(T).GetState
        ' A recruit ranked past 1000 from outside the home state and its close states. R3 expects
        ' him to refuse to visit.
        Dim far = Pick(Function(x) x.GetWSSNRank(1) > 1000 And x.GetHomeState <> st And Not GetCloseStates(st, x.GetHomeState))
        Dim budget = TeamList(T).CurrentBudget
        ' The recruit hosted in I04 has visited during I08's weeks. Neither refusal may charge the
        ' budget.
        Dim o = Run("call loadHost {""iRecruit"":" & hosted & "}", "call loadHost {""iRecruit"":" & far & "}")
        Assert.Contains(Name(hosted) & " has already visited our school.", o)
        Assert.Contains(Name(far) & " has declined to visit your school.", o)
        Assert.Equal(budget, TeamList(T).CurrentBudget)
        ' Recruits ranked 301 to 1000, from the home state or a close one, who have not yet
        ' visited.
        Dim near As Func(Of EVVITO.clsRecruit, Boolean) = Function(x) x.GetWSSNRank(1) > 300 And x.GetWSSNRank(1) <= 1000 And (x.GetHomeState = st Or GetCloseStates(st, x.GetHomeState)) And Not x.GetVisited(T)
        ' Hosting three of them uses up the remaining host slots. The fourth recruit's page must
        ' then show "Zero Remain".
        For i = 0 To 2
            Run("call loadRecruitPlayer {""iRecruit"":" & Pick(near, i) & "}", "call loadHost {""iRecruit"":" & Pick(near, i) & "}")
        Next
        o = Run("call loadRecruitPlayer {""iRecruit"":" & Pick(near, 3) & "}")
        Assert.Contains("<i class='school icon'></i>Zero Remain</button>", o)
        ' Day 141 is a contact period: home visits open, live scouting closed.
        Assert.Contains("""scout"":false,""host"":false,""visit"":true", o)
    End Sub

    <Fact>
    Public Sub R4_TextsAndCallsStopWhenQuestionsRunOut()
        ' A recruit with no interest in team 5, who turns every text away.
        Dim r = Pick(Function(x) x.GetInterest(T) <= 0)
        Run("modal recruitcard?recruitID=" & r, "call recruitcard.ShowRecruitCardItems")
        ' Each text is refused yet still spends a question. The loop ends only when QuestionsLeft
        ' reaches 0.
        While TeamList(T).QuestionsLeft > 0
            Assert.Contains("Sorry Coach but I'm busy.", Run("call recruitcard.ShowText", "call recruitcard.loadRCResponse [1]"))
        End While
        ' With no questions left, the text is ended at once and the phone offers no call. The
        ' watch list alone is not enough to reach the recruit.
        Dim o = Run("call recruitcard.ShowText", "call recruitcard.loadRCResponse [1]", "close", "call loadAddWatch {""iRecruit"":" & r & "}", "modal phone", "call phone.loadShowCallers [1]", "close")
        Assert.Contains("g2g Coach. Later.", o)
        Assert.Contains("js: vbNoCall()", o)
        ' Past day 123 the athletic director no longer takes schedule calls.
        Assert.DoesNotContain("Athletic Director", o)
    End Sub
End Class
