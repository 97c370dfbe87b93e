Imports Xunit
Imports EVVITO
Imports EVVITO.ModGlobals

''' <summary>
''' The season's day schedule, sims and live games, on one quick-start league (coach
''' Ann Lee at team 5) whose schedule is built as day 141 builds it. A test picks the day it needs
''' by setting League.GameDate.
''' </summary>
Public Class GameTests
    Implements IClassFixture(Of GameTests.League8)

    Public Class League8
        Public Sub New()
            Leagues.NewLeague("I8A")
            Call New CSchedule().InitializeSchedule()
            ' The tests pick their days out of order, so the day before is often unplayed; the ticker,
            ' which shows the day before's played games, stays off here.
            g_webUI.DefaultIncludes = g_webUI.DefaultIncludes.Where(Function(n) n <> "ticker").ToArray()
        End Sub
    End Class

    Private Const Me5 As Integer = 5

    Public Sub New(l As League8)
    End Sub

    Private Shared Function Games(d As Integer) As List(Of clsSchedule)
        Dim l As New List(Of clsSchedule)
        For g = 1 To ScheduleList(d).Count
            l.Add(ScheduleList(d).Item(g))
        Next
        Return l
    End Function

    Private Shared Function HasMe(d As Integer) As Boolean
        For g = 1 To ScheduleList(d).Count
            If ScheduleList(d).Item(g).Home = Me5 Or ScheduleList(d).Item(g).Visitor = Me5 Then Return True
        Next
        Return False
    End Function

    ''' <summary>Whether both teams of every game on day d are known: a tournament round the tests
    ''' jump to may still wait for the day before's winners.</summary>
    Private Shared Function Known(d As Integer) As Boolean
        Return Games(d).All(Function(s) s.Home > 0 And s.Visitor > 0)
    End Function

    ''' <summary>The unplayed schedule day (1-112) with the fewest games but at least one, all with
    ''' both teams known, without team 5.</summary>
    Private Shared Function QuietDay() As Integer
        Dim best As Integer = 0
        For d = 1 To 112
            If ScheduleList(d).Count > 0 AndAlso Not HasMe(d) AndAlso Known(d) AndAlso Games(d).All(Function(s) s.VisitorScore = 0) AndAlso (best = 0 OrElse ScheduleList(d).Count < ScheduleList(best).Count) Then best = d
        Next
        Return best
    End Function

    ''' <summary>Opens the day schedule on schedule day d (GameDate d + 196), after the computer
    ''' teams' roster moves the close of the day before makes (CheckEndSimDay.ComputerMoves). The user
    ''' first takes the depth chart page's AI lineup: the day schedule refuses to stage his game with a
    ''' starter that an earlier live game has injured.</summary>
    Private Shared Function OpenDay(d As Integer) As String
        Run("go depth.html", "call loadFullAISuggest")
        League.GameDate = d + 196
        For Each s In Games(d)
            For Each t In {s.Home, s.Visitor}
                If t > 0 AndAlso Not TeamList.Item(t).HumanOwned Then Call New CRosterSetup().Initialize(t, False)
            Next
        Next
        Dim conf = TeamList.Item(If(HasMe(d), Me5, ScheduleList(d).Item(1).Home)).ConferenceID
        Return Run("go dayschedule.html", "call loadSetupDay", "call loadDisplayDay {""iConf"":" & conf & ",""iDate"":" & d & "}")
    End Function

    ''' <summary>Goes to the next day with an unplayed team 5 game and plays it on from the day
    ''' schedule to the tip-off (team 5 human, the other AI); returns the host output.</summary>
    Private Shared Function StartUserGame(ByRef d As Integer) As String
        d = 1
        While Not HasMe(d) OrElse Not Known(d) OrElse Games(d).Any(Function(s) (s.Home = Me5 Or s.Visitor = Me5) And s.VisitorScore > 0)
            d += 1
        End While
        Dim text = OpenDay(d) & Run("call loadPlaySim {""b1"":false,""b2"":false}")
        Assert.True(text.Contains("js: vbPrepGame("), "the day schedule did not stage the user's game: " & text)
        Return text & Run("call loadPlay2D {""iActrl"":" & AwayControlTemp & ",""iHctrl"":" & HomeControlTemp & ",""iAjer"":1,""iHjer"":0}", "call loadTipOff")
    End Function

    Private Shared Function MyGame(d As Integer) As clsSchedule
        Return Games(d).First(Function(s) s.Home = Me5 Or s.Visitor = Me5)
    End Function

    <Fact>
    Public Sub J1_DayScheduleShowsGamesAndStandings()
        Dim d = QuietDay()
        Dim text = OpenDay(d)
        Assert.Contains("page: dayschedule", text)
        Assert.Contains("html #ddselectdaystosim: ", text)
        Assert.Contains("html #simareastandings: ", text)
        Assert.Contains("id='chk-play1'", text)
        Assert.Contains("return: {""playsim"":true}", text)
    End Sub

    <Fact>
    Public Sub J2_SimDayPlaysTheDayAndAdvancesTheDate()
        Dim d = QuietDay()
        OpenDay(d)
        Dim text = Run("call loadChooseSimTime {""iDaysToSim"":1}", "call loadPlaySim {""b1"":false,""b2"":false}")
        Assert.Contains("html #simarea: ", text)
        Assert.Equal(d + 197, League.GameDate)
        Assert.All(Games(d), Sub(s) Assert.True(s.HomeScore + s.VisitorScore > 0))
        Assert.True(bKillSim)
    End Sub

    <Fact>
    Public Sub J2_SimStopsAtTheUserGameAndStagesIt()
        Dim d = 1
        While Not HasMe(d) OrElse Not Known(d) OrElse ScheduleList(d).Count > 45 OrElse MyGame(d).VisitorScore > 0
            d += 1
        End While
        OpenDay(d)
        Dim text = Run("call loadChooseSimTime {""iDaysToSim"":7}", "call loadPlaySim {""b1"":false,""b2"":false}")
        Assert.Contains("js: vbPrepGame(", text)
        Assert.Equal(d + 196, League.GameDate)
        Assert.Equal(0, MyGame(d).VisitorScore)
        Assert.All(Games(d).Where(Function(s) Not s.PlayWatch), Sub(s) Assert.True(s.VisitorScore > 0))
    End Sub

    <Fact>
    Public Sub J2_CancelStopsTheSimAfterTheCurrentDay()
        Dim d = QuietDay()
        OpenDay(d)
        ' The cancel click arrives while the sim pumps messages, as the page's button does.
        Dim text = Run("call loadChooseSimTime {""iDaysToSim"":7}", "reply updateProgress( cancelProcess",
                       "call loadPlaySim {""b1"":false,""b2"":false}", "reply")
        Assert.Contains("reply: cancelProcess", text)
        Assert.Equal(d + 197, League.GameDate)
        Assert.Equal(6, DaysToSim)
    End Sub

    <Fact>
    Public Sub J3_PreviewAndTodaysBest()
        Dim d = QuietDay()
        OpenDay(d)
        Dim text = Run("call loadShowPreview {""iBox"":1}", "call loadTodaysBest")
        Assert.DoesNotContain("error", text)
        Assert.Matches("html #\w+: .*" & TeamList.Item(ScheduleList(d).Item(1).Home).GetSchoolName, text)
    End Sub

    <Fact>
    Public Sub J6_StartUserGameReachesTheGameScreen()
        Dim d As Integer
        Dim text = StartUserGame(d)
        Assert.Contains("page: startinglineups", text)
        Assert.Contains("html #visitorplayers: ", text)
        Assert.Contains("page: gamescreen2d", text)
        Assert.Contains("js: vbGameInit()", text)
        Run("call loadKillGame")
    End Sub

    <Fact>
    Public Sub J6_HumanScoutAnswersTheQuizThenTipsOff()
        Dim d As Integer
        Dim team = TeamList.Item(Me5)
        Dim scout = team.GetAssignedCoach(2)
        team.SetAssignedCoach(1, 2)          ' the head coach scouts the opponent himself
        Try
            Dim text = StartUserGame(d)
            Assert.Contains("modal: asstcoachscout", text)
            Assert.DoesNotContain("page: gamescreen2d", text)
            Dim mine = If(AsstCoachSide = 0, HomeBonus, AwayBonus)
            Dim quiz = Run(Enumerable.Repeat("call asstcoachscout.loadAnswer [1]", 6).ToArray())
            Assert.Contains("html #scoutquestion: Question 6 of 6", quiz)
            Assert.Contains("page: gamescreen2d", quiz)
            Assert.Equal(6, QuizQuestion)
            Assert.Equal(mine + 2 * QuizRight - 6, If(AsstCoachSide = 0, HomeBonus, AwayBonus))
            Run("call loadKillGame")
        Finally
            team.SetAssignedCoach(scout, 2)
        End Try
    End Sub

    <Fact>
    Public Sub J7_J9_J10_LiveGameRunsToTheFinalBuzzerAndIsSaved()
        ' Two games in a row: the game screen keeps its page instance, and the second game is saved too.
        For n = 1 To 2
            Dim d As Integer
            StartUserGame(d)
            Dim wins = TeamList.Item(Me5).Wins + TeamList.Item(Me5).Losses
            ' The page's animations call loadEndAnimation when they finish.
            Dim text = Run("call loadUpdateOptions {""b1"":true,""b2"":false,""b3"":false,""b4"":false,""b5"":true}",
                           "reply Animate( loadEndAnimation", "call loadPlay {""bFF"":false}", "call loadPlay {""bFF"":false}", "reply")
            Assert.Contains("html #gameclock: 0:00", text)
            Assert.Contains("js: vbShowHalfPost('P')", text)
            Dim g = MyGame(d)
            Assert.True(g.HomeScore > 0 And g.VisitorScore > 0 And g.HomeScore <> g.VisitorScore)
            Assert.Equal(wins + 1, TeamList.Item(Me5).Wins + TeamList.Item(Me5).Losses)
            Dim post = Run("call loadHalfPost {""sType"":""P""}", "call loadKillGame")
            Assert.Contains("Player of the Game", post)
            Assert.Contains("page: dayschedule", post)
        Next
    End Sub

    <Fact>
    Public Sub J8_CoachingDuringTheGame()
        Dim d As Integer
        StartUserGame(d)
        Dim side = If(MyGame(d).Home = Me5, 0, 1)
        ' Pause at stops: play runs to the first dead ball.
        Dim text = Run("call loadUpdateOptions {""b1"":false,""b2"":true,""b3"":false,""b4"":false,""b5"":true}",
                       "reply Animate( loadEndAnimation", "call loadPlay {""bFF"":false}",
                       "call loadCallFullTimeOut {""iTeam"":" & side & "}", "call loadPlay {""bFF"":false}",
                       "call loadDisplayCoaching {""stratdisplayteam"":" & side & "}", "call loadShowMotivate {""stratdisplayteam"":" & side & "}",
                       "call loadMotivatePlayers {""stratdisplayteam"":" & side & ",""motapproach"":1,""mottarget"":0}",
                       "call loadMakeSub {""stratdisplayteam"":" & side & ",""pos"":1,""iSubPlayer"":6}",
                       "call loadWorkRef {""iTeam"":" & side & "}", "call loadYellRef {""iTeam"":" & side & "}",
                       "call loadDisplayHRoster", "call loadDisplayVStats", "call loadPlay {""bFF"":false}", "reply", "call loadKillGame")
        Assert.Contains("js: vbUpdatePlay('Y')", text)
        Assert.DoesNotContain("error:", text)
    End Sub

    <Fact>
    Public Sub J11_BoxScoreOfASimmedGameAndItsLog()
        Dim d = QuietDay()
        League.MakeGameLogs = True
        OpenDay(d)
        Run("call loadChooseSimTime {""iDaysToSim"":1}", "call loadPlaySim {""b1"":false,""b2"":false}")
        Dim g = ScheduleList(d).Item(1)
        Dim text = Run("go boxscore.html?boxscoreID=" & g.GameNo, "call returnCharts")
        Assert.DoesNotContain("error", text)
        Assert.Contains("html #awaysboxgrid: ", text)
        Assert.Contains(TeamList.Item(g.Home).GetSchoolName, text)
        Assert.Contains("F<br>" & g.VisitorScore & "<br>" & g.HomeScore & "</font>", text)
        ' The banner links the log only when this game's log file exists.
        Assert.Contains("<u>View Game Log</u>", text)
    End Sub

    <Fact>
    Public Sub J2_SimStopsForAnInjuryOrAnActionEmail()
        Dim team = TeamList.Item(Me5)
        Dim p = PlayerList.Item(team.GetCurrentPlayers(1))
        Dim d = QuietDay()
        OpenDay(d)
        p.DayInjured = League.GameDate : p.TimeInjured = 10
        Dim text = Run("call loadChooseSimTime {""iDaysToSim"":7}", "call loadPlaySim {""b1"":true,""b2"":false}")
        p.DayInjured = 0 : p.TimeInjured = 0
        Assert.Contains("js: injuryToast('" & p.GetFirstName, text)
        Assert.Equal(d + 197, League.GameDate)
        d = QuietDay()
        OpenDay(d)
        Dim ps As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite) From {New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate}, New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = Me5}}
        g_ownerDB(team.GetCoachID(1)).preparedInsert(query:="INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES ('AD', 'S', 'M', @Day, 1, 1, 0, 0, 0, @TeamID, 0)", parameters:=ps)
        Run("call loadChooseSimTime {""iDaysToSim"":7}", "call loadPlaySim {""b1"":false,""b2"":true}")
        Assert.Equal(d + 197, League.GameDate)
    End Sub

    <Fact>
    Public Sub J4_ConferenceTournamentBracket()
        Dim x = Show.Value
        Dim tn = Enumerable.Range(1, 142).SelectMany(Function(d) Games(d)).First(Function(s) s.TournamentNumber > 19 And s.TournamentNumber < 90).TournamentNumber
        Dim text = Run("go dayschedule.html", "call loadDesignBracket {""iView"":" & tn & "}", "call loadShowBracket {""iView"":" & tn & ",""region"":0}")
        Assert.Contains(ConferenceList.Item(tn - 19).GetConfName & " Tournament</h2>", text)
        Assert.Contains("return: {""region"":0}", text)
        Assert.Matches("html #TGame1: .*team-top", text)
    End Sub

    ''' <summary>Sims as the AI from day 112 (GameDate 308): the conference tournaments are set up
    ''' and played, and the sim stops for the selection show.</summary>
    Private Shared ReadOnly Season As New Lazy(Of String)(Function() SimAsAI(112, 9))

    Private Shared Function SimAsAI(d As Integer, days As Integer) As String
        ' The award watch list InitializeRecruiting builds on a day these tests jump over.
        If League.GetNortonList(1) = 0 Then
            For i = 1 To 50
                League.SetNortonList(PlayerList.Item(i).PlayerID, i)
            Next
        End If
        TeamList.Item(Me5).HumanOwned = False
        ' The roster moves the closes of the days these tests jump over make, for every team (the
        ' tournament rounds are set up after the close that would see them).
        For t = 1 To TeamList.Count
            Call New CRosterSetup().Initialize(t, False)
        Next
        Try
            Return OpenDay(d) & Run("call loadChooseSimTime {""iDaysToSim"":" & days & "}", "call loadPlaySim {""b1"":false,""b2"":false}")
        Finally
            TeamList.Item(Me5).HumanOwned = True
        End Try
    End Function

    ''' <summary>The selection show (day 316) as its page runs it, once for the class, right after the
    ''' season's sim (the other tests move the date).</summary>
    Private Shared ReadOnly Show As New Lazy(Of String)(Function()
                                                            Dim x = Season.Value
                                                            Return Run("go selectionshow.html", "call loadSetupBrackets", "call loadStartShow1", "call loadStartShow2",
                                                                       "call loadShowGame", "call loadShowGame", "call loadShowGame", "call loadShowGame", "call loadShowGame", "call loadSecondComment", "call loadEndShow")
                                                        End Function)

    <Fact>
    Public Sub J12_SelectionShowRevealsTheFieldOf68()
        Dim text = Show.Value
        Assert.Contains("js: vbStartSelectionShow()", text)
        Assert.Contains("js: showSSToast1('", text)
        Assert.Contains("html #regionlocation: ", text)
        Assert.Contains("page: dashboard", text)
        Assert.DoesNotContain("error", text)
        Assert.Equal(32, Games(124).Concat(Games(125)).Count(Function(s) s.TournamentNumber = 90))
    End Sub

    <Fact>
    Public Sub J4_PostseasonBracket()
        Dim x = Show.Value
        Dim g = Games(124).First(Function(s) s.TournamentNumber = 90 And s.Region = 1 And s.Visitor > 0)
        Dim text = Run("go dayschedule.html", "call loadDesignBracket {""iView"":90}", "call loadShowBracket {""iView"":90,""region"":1}")
        Assert.Contains("id='btnRegion1'", text)
        ' From GameDate 336 (the final days) the Finals button is selected.
        Assert.Contains("return: {""region"":" & If(League.GameDate >= 336, 5, 1) & "}", text)
        Assert.Matches("html #(East|West)R1_\d: .*" & TeamList.Item(g.Home).GetSchoolName, text)
    End Sub

    <Fact>
    Public Sub J5_RecapOfThePlayedTournament()
        Dim x = Show.Value
        SimAsAI(121, 2000)
        Dim final = ScheduleList(142).Item(1)
        Assert.True(final.HomeScore > 0 And final.VisitorScore > 0)
        Dim text = Run("call loadShowRecap", "call loadGetItems", "call loadGetGame", "call loadGetRecapPlayer {""spot"":1}", "call loadGetRecapPlayer {""spot"":7}", "call loadGetChamp")
        Assert.Contains("page: cs_recap", text)
        Assert.DoesNotContain("error", text)
        Dim top = PlayerList.Item(iRecapPlayers(1))
        Assert.Contains(top.GetLastName & """,""stattext2"":""" & iRecapStats(1) & " Points Per Game", text)
        Assert.Contains("Most Outstanding Player", text)
    End Sub

End Class
