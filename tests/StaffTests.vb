Imports System.IO
Imports Xunit
Imports EVVITO.ModGlobals

''' <summary>
''' Tests on their own league (I5C), in name order: the coach retires from team 5 and
''' starts anew without a team (E2), applies in the carousel on day 344 (E3), finishes it (E4) and,
''' now head coach of team 5, fills a staff vacancy in the hiring stage of day 351 (G4).
''' </summary>
<TestCaseOrderer("Tests.ByNameOrderer", "Tests")>
Public Class StaffTests
    Private Shared ReadOnly Built As New Lazy(Of String)(Function()
                                                             Dim o = Leagues.NewLeague("I5C")
                                                             Leagues.CoachHistory()
                                                             Return o
                                                         End Function)

    Private Shared Function Run(ParamArray commands() As String) As String
        Assert.Contains("page: dashboard", Built.Value)
        Return PageHost.Run(commands)
    End Function

    Private Shared Function Mails(subject As String) As Integer
        Return g_ownerDB(1).loadDataListSQL("SELECT Subject FROM Emails").Where(Function(r) CStr(r("Subject")) = subject).Count
    End Function

    <Fact>
    Public Sub E2_RetireAndStartANewCoach()
        Dim o = Run("go office.html", "call loadUpdateNewCoach {""s1"":""Bo"",""s2"":""Gray""}")
        Assert.Contains("page: office", o.Substring(o.IndexOf("> call loadUpdateNewCoach")))
        Assert.Equal("Ann", g_gameDB.loadDataListSQL("SELECT FirstName FROM RetiredCoaches")(0)("FirstName"))
        Assert.Equal("Bo", CoachList.Item(1).GetFirstName)
        Assert.Equal(0, CoachList.Item(1).TeamID)
        Assert.False(TeamList.Item(5).HumanOwned)
        Assert.True(File.Exists(Path.Combine(My.Application.Info.DirectoryPath, "app", "disk", "saves", "I5C", "Bo Gray.coa")))
        ' Without a team the coach is refused the assignments screen.
        Assert.Contains("js: _e.include.msgboxToast('You cannot enter the coach assignments screen')", Run("call sidemenu.loadAssign"))
    End Sub

    <Fact>
    Public Sub E3_CarouselRefusesAWeakApplicantThenHiresAStrongOne()
        League.GameDate = 344
        Dim o = Run("go jobsearch.html", "call returnItems", "call loadVacancies")
        Assert.Contains("return: {""isMP"":""N"",""advance"":""Y""}", o)
        Assert.Matches("There are currently [1-9][0-9]* head coaching vacancies", o)
        ' Too little reputation for team 5: the school writes back and the coach stays without a team.
        CoachList.Item(1).CurrentRep = 0 : CoachList.Item(1).HistoricalRep = 0
        Run("call loadApply {""iTeamChosen"":5,""iLevelChosen"":1,""keepstrat"":false}")
        Assert.Equal(1, Mails("Job Inquiry"))
        Assert.Equal(0, CoachList.Item(1).TeamID)
        Assert.Contains("js: vbUpdateJobScreen()", Run("call loadRun"))
        CoachList.Item(1).CurrentRep = 100 : CoachList.Item(1).Academics = 5
        Run("call loadApply {""iTeamChosen"":5,""iLevelChosen"":1,""keepstrat"":false}")
        Assert.Equal(1, Mails("Welcome Coach!"))
        Assert.Equal(5, CoachList.Item(1).TeamID)
        Assert.Equal(1, TeamList.Item(5).GetCoachID(1))
        Assert.True(TeamList.Item(5).HumanOwned)
    End Sub

    <Fact>
    Public Sub E4_FinishingTheCarouselFillsEveryHeadCoachJob()
        Dim o = Run("call loadAdvance")
        Assert.All(Enumerable.Range(1, TeamList.Count), Sub(t) Assert.True(TeamList.Item(t).GetCoachID(1) > 0))
        Assert.Equal(1, Mails("Staff Hiring"))
        Assert.Contains("page: dashboard", o)
    End Sub

    <Fact>
    Public Sub G4_HiringStageOfferCancelAndOneRound()
        League.GameDate = 351
        ' Team 5's 3rd assistant leaves; a free computer coach is offered the slot.
        Dim asst = TeamList.Item(5).GetCoachID(4)
        If asst > 0 Then TeamList.Item(5).SetCoachID(0, 4) : CoachList.Item(asst).TeamID = 0
        Dim o = Run("go hirestaff.html", "call loadPageItems", "call loadPrepTeam {""iTeam"":5}", "call loadShowCoaches {""b2"":false,""b3"":false,""b4"":true}")
        Assert.Contains("Your team has coaching vacancies and you cannot advance until they fill!", o)
        Assert.Contains("""needcoach"":""Y"",""startpos"":4", o)
        ' The weakest free coach: the computer teams' offers go to the strongest one their slot allows.
        Dim fa = Enumerable.Range(1, CoachList.Count).Where(Function(c) CoachList.Item(c).TeamID = 0 And Not CoachList.Item(c).IsHuman).
            OrderBy(Function(c) CoachList.Item(c).GetOffSkill(1) + CoachList.Item(c).GetDefSkill(1) + CoachList.Item(c).GetDevPlayer(1) + CoachList.Item(c).GetRecruiting(1) + CoachList.Item(c).GetScouting(1)).First()
        Dim name = CoachList.Item(fa).GetFirstName & " " & CoachList.Item(fa).GetLastName
        Dim offer = "{""iCoach"":" & fa & ",""level"":""4"",""i1"":1000000,""i2"":5}"
        Assert.Contains("html #otheroffers: <li>" & name & " (3rd Assistant)</li>", Run("call loadShowCoachToHire " & offer, "call loadMakeOffer " & offer))
        Assert.Contains("html #otheroffers: " & vbLf, Run("call loadCancelOffer " & offer))
        Assert.Equal(0, TeamList.Item(5).GetCoachOffering(4))
        o = Run("call loadMakeOffer " & offer, "call loadAdvanceOne")
        Assert.Contains("html #coachfaresultstext: ", o)
        Assert.Equal(fa, TeamList.Item(5).GetCoachID(4))
        Assert.Equal(5, CoachList.Item(fa).TeamID)
        Assert.Contains("page: staff", Run("call loadViewStaff"))
    End Sub
End Class
