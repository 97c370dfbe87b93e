Imports System.IO
Imports Xunit
Imports EVVITO
Imports EVVITO.ModGlobals

''' <summary>
''' Jobs J1-J12: the season's day schedule, sims and live games, on one quick-start league (coach
''' Ann Lee at team 5) whose schedule is built as day 141 builds it. A test picks the day it needs
''' by setting League.GameDate.
''' </summary>
Public Class GameTests
    Implements IClassFixture(Of GameTests.League8)

    Public Class League8
        Public Sub New()
            Leagues.NewLeague("I8A")
            Call New CSchedule().InitializeSchedule()
        End Sub
    End Class

    Private Const Me5 As Integer = 5

    Public Sub New(l As League8)
    End Sub

    ''' <summary>Runs host commands and returns what the host printed.</summary>
    Private Shared Function Run(ParamArray commands() As String) As String
        Dim output As New StringWriter
        Dim previous = Console.Out
        Console.SetOut(output)
        Try
            For Each line In commands
                g_webUI.Execute(line)
            Next
        Finally
            Console.SetOut(previous)
        End Try
        Return output.ToString()
    End Function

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

    ''' <summary>The unplayed schedule day (1-112) with the fewest games but at least one, all with
    ''' both teams known, without team 5.</summary>
    Private Shared Function QuietDay() As Integer
        Dim best As Integer = 0
        For d = 1 To 112
            If ScheduleList(d).Count > 0 AndAlso Not HasMe(d) AndAlso Games(d).All(Function(s) s.Home > 0 And s.Visitor > 0 And s.VisitorScore = 0) AndAlso (best = 0 OrElse ScheduleList(d).Count < ScheduleList(best).Count) Then best = d
        Next
        Return best
    End Function

    ''' <summary>Opens the day schedule on schedule day d (GameDate d + 196), after the computer
    ''' teams' roster moves the close of the day before makes (CheckEndSimDay.ComputerMoves).</summary>
    Private Shared Function OpenDay(d As Integer) As String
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
        While Not HasMe(d) OrElse Games(d).Any(Function(s) (s.Home = Me5 Or s.Visitor = Me5) And s.VisitorScore > 0)
            d += 1
        End While
        Dim text = OpenDay(d) & Run("call loadPlaySim {""b1"":false,""b2"":false}")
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
        While Not HasMe(d) OrElse ScheduleList(d).Count > 45 OrElse MyGame(d).VisitorScore > 0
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
        Assert.Contains("js: vbPrepGame(", text)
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
        ' What the page's boxscore-link sets before it opens the page.
        g_SelectedBox = CStr(g.GameNo)
        gameLoc1 = d
        gameLoc2 = 1
        Dim text = Run("go boxscore.html", "call returnCharts")
        Assert.DoesNotContain("error", text)
        Assert.Contains("html #awaysboxgrid: ", text)
        Assert.Contains(TeamList.Item(g.Home).GetSchoolName, text)
        Assert.NotEmpty(Directory.GetFiles(Path.Combine(My.Application.Info.DirectoryPath, "app", "disk", "saves", "I8A", "gamelogs"), "*.html"))
    End Sub

End Class
