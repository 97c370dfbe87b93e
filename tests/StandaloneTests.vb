Imports System.IO
Imports Xunit
Imports EVVITO.ModGlobals

''' <summary>
''' The exhibition game, the tournament maker (make, open, run) and the linked-league
''' exports, on one quick-start league saved as O12.
''' </summary>
Public Class StandaloneTests
    Implements IClassFixture(Of StandaloneTests.League)

    ''' <summary>
    ''' xUnit builds this fixture once for the class and hands the same instance to every test.
    ''' Leftover tournament files are deleted before the league is made, so a tournament name such
    ''' as O2twice succeeds on its first save in each run.
    ''' </summary>
    Public Class League
        Public ReadOnly Save As String
        Public Sub New()
            For Each old In Directory.GetFiles(Path.Combine(My.Application.Info.DirectoryPath, "app", "disk", "tournaments"), "O*.trn")
                File.Delete(old)
            Next
            Leagues.NewLeague("O12")
            ' The path of the save file the league was written to. The tests answer the file
            ' dialogs with it.
            Save = Path.Combine(My.Application.Info.DirectoryPath, "app", "disk", "saves", "O12.cbb")
        End Sub
    End Class

    Private ReadOnly save As String
    Private ReadOnly tournaments As String = Path.Combine(My.Application.Info.DirectoryPath, "app", "disk", "tournaments")

    ''' <summary>
    ''' Each test instance copies the save path from the shared fixture.
    ''' </summary>
    Public Sub New(league As League)
        save = league.Save
    End Sub

    ''' <summary>The main menu's pick of a save for the exhibition, answered in its file dialog.</summary>
    Private Function Exhibition() As Action
        ' Wraps the main menu's exhibition load so its file dialog is answered with the league
        ' save. The step is returned as an Action so it can be queued among the string commands.
        Return Sub() Dialogs.Answer(save, Sub() Call New EVVITO.mainmenu().loadExhibition(g_webUI, Nothing))
    End Function

    ''' <summary>A command whose file dialog is answered with path.</summary>
    Private Function Picked(path As String, command As String) As Action
        ' Answers the file dialog opened by the given command with the given path.
        Return Sub() Dialogs.Answer(path, Sub() g_webUI.Execute(command))
    End Function

    ''' <summary>The tournament maker with the league picked and a 16-team tournament NAME begun.</summary>
    Private Function MakerSteps(name As String, ParamArray more() As Object) As Object()
        ' Picking the league must come before the create command, which names the tournament and
        ' asks for 16 teams. Any further steps run after both.
        Dim steps As New List(Of Object) From {
            Picked(save, "call loadPickLg"), "call loadCreateTM {""s1"":""" & name & """,""i1"":16}"}
        steps.AddRange(more)
        Return steps.ToArray()
    End Function

    <Fact>
    Public Sub O1_ExhibitionGoesFromThePickersToTheGame()
        ' Teams 5 and 6 take the two sides, with a jersey on side 0 and a control choice on side
        ' 1. The advance must then reach the game screen.
        Dim o = PageHost.Open("tournamentmakersetup.html", Exhibition(), "call loadPageItems",
                              "call loadShowTeam {""team"":5,""side"":0}", "call loadShowTeam {""team"":6,""side"":1}",
                              "call loadJersey {""jersey"":2,""side"":0}", "call loadControl {""teamcontrol"":0,""side"":1}",
                              "call loadAdvanceExhib")
        Assert.Contains("page: exhibition", o)
        Assert.Contains("return: {""ok"":true}", o)
        Assert.Contains("page: gamescreen2d", o)
        Assert.Contains("It's time for the opening tip", o)
    End Sub

    <Fact>
    Public Sub O1_ExhibitionOfATeamAgainstItselfCannotStart()
        Dim o = PageHost.Open("tournamentmakersetup.html", Exhibition(),
                              "call loadShowTeam {""team"":5,""side"":0}", "call loadShowTeam {""team"":5,""side"":1}")
        ' With team 5 on both sides, the last reply must be ok false.
        Assert.EndsWith("return: {""ok"":false}", o.Trim())
    End Sub

    <Fact>
    Public Sub O2_MakeATournamentWritesItsFileAndBracket()
        ' Auto-filling region 1 seeds all 16 teams. Making the tournament writes O2.trn with the
        ' league's file name.
        Dim o = PageHost.Open("tournamentmakersetup.html", MakerSteps("O2", "call loadAutoFill {""region"":1}", "call loadMakeTM"))
        Assert.Contains("html #lableague: O12.cbb", o)
        Assert.Contains("page: tournamentmaker", o)
        Dim db As New ElectricUI.Au.DataAccess.SQLite(Path.Combine(tournaments, "O2.trn"))
        Assert.Equal("O12.cbb", db.loadDataListSQL("SELECT FileName FROM FileName")(0)("FileName"))
        Assert.Equal(16L, db.loadDataListSQL("SELECT COUNT(*) AS n FROM Seeds WHERE Region = 1 AND TeamID > 0")(0)("n"))
        ' Sixteen seeded teams make 8 first-round games, each with both a home and an away team.
        Assert.Equal(8L, db.loadDataListSQL("SELECT COUNT(*) AS n FROM Scores WHERE Region = 1 AND Home > 0 AND Away > 0")(0)("n"))
        db.Dispose()
    End Sub

    <Fact>
    Public Sub O2_ATournamentNameAlreadyUsedOrAnUnfilledBracketIsRefused()
        PageHost.Open("tournamentmakersetup.html", MakerSteps("O2twice"))
        ' The second create with the same name finds the file the first one left, so it is
        ' refused.
        Dim o = PageHost.Open("tournamentmakersetup.html", MakerSteps("O2twice"))
        Assert.Contains("You already have a saved tournament with that file name", o)
        Assert.EndsWith("return: {""ok"":false}", o.Trim())
        ' Without auto-fill, no seeds are assigned, so making the tournament is refused and the
        ' bracket page never opens.
        o = PageHost.Open("tournamentmakersetup.html", MakerSteps("O2empty", "call loadMakeTM"))
        Assert.Contains("One or more seeds still has not been assigned!", o)
        Assert.DoesNotContain("page: tournamentmaker" & vbLf, o)
    End Sub

    <Fact>
    Public Sub O3_OpenASavedTournament()
        PageHost.Open("tournamentmakersetup.html", MakerSteps("O3", "call loadAutoFill {""region"":1}", "call loadMakeTM"))
        Dim o = PageHost.Open("tournamentmakersetup.html", Picked(Path.Combine(tournaments, "O3.trn"), "call loadLoadTM"),
                              "call loadNextGame")
        Assert.Contains("page: tournamentmaker", o)
        Assert.Contains("return: {""region"":1,""ok"":true}", o)
        ' A tournament begun but never saved has no bracket: opening it is refused, and the page stays usable.
        PageHost.Open("tournamentmakersetup.html", MakerSteps("O3unsaved"))
        ' The unsaved file exists from its create step but has no bracket. The buttons must not be
        ' disabled.
        o = PageHost.Open("tournamentmakersetup.html", Picked(Path.Combine(tournaments, "O3unsaved.trn"), "call loadLoadTM"))
        Assert.Contains("That tournament file has no saved bracket.", o)
        Assert.DoesNotContain("vbDisableButtons", o)
    End Sub

    <Fact>
    Public Sub O4_SimulatedGamesFillScoresStatsAndTheNextRound()
        ' Region 1 game by game: the first round (games 1-8), then games 9-15, where each team plays again.
        PageHost.Open("tournamentmakersetup.html", MakerSteps("O4", "call loadAutoFill {""region"":1}", "call loadMakeTM"))
        Dim db As New ElectricUI.Au.DataAccess.SQLite(Path.Combine(tournaments, "O4.trn"))
        ' Region 1 has 8 + 4 + 2 + 1 = 15 games. Every game must be simulated in turn.
        For game = 1 To 15
            Dim before = db.loadDataListSQL("SELECT * FROM Stats")
            Assert.Contains("Simulate ", PageHost.Run("call loadNextGame", "call loadSimTM"))
            ' A player who sits a game out keeps his totals; one who plays adds a game.
            Dim after = db.loadDataListSQL("SELECT * FROM Stats")
            For Each b In before
                Dim a = after.First(Function(r) r("PlayerID") = b("PlayerID"))
                ' A player whose games count is unchanged must have an identical row. Otherwise
                ' his games count must have risen by exactly one.
                If a("G") = b("G") Then Assert.Equal(b, a) Else Assert.Equal(b("G") + 1, a("G"))
            Next
        Next
        Dim played = db.loadDataListSQL("SELECT * FROM Scores WHERE Region = 1 AND HomeScore + AwayScore > 0 ORDER BY GameNumber")
        Dim stats = db.loadDataListSQL("SELECT * FROM Stats")
        db.Dispose()
        Assert.Equal(15, played.Count)
        ' Game 9 is the first game of the second round. Its home team must be the winner of game
        ' 1.
        Assert.Equal(If(played(0)("HomeScore") > played(0)("AwayScore"), played(0)("Home"), played(0)("Away")), played(8)("Home"))
        ' Each team's Stats points are the points it scored in its games.
        For Each g In played
            For Each side In {"Home", "Away"}
                Dim team = TeamList(g(side)).GetSchoolName
                ' A team's points, summed over every game it played, must equal the Points column
                ' of its players' Stats rows, matched by school name. The check repeats for each
                ' game the team appears in.
                Assert.Equal(played.Sum(Function(x) If(x("Home") = g(side), CLng(x("HomeScore")), If(x("Away") = g(side), CLng(x("AwayScore")), 0L))),
                             stats.Where(Function(r) r("Team") = team).Sum(Function(r) CLng(r("Points"))))
            Next
        Next
        Dim o = PageHost.Run("call loadTMStats")
        Assert.Contains("<th>Player</th>", o)
    End Sub

    <Fact>
    Public Sub O5_ALinkedLeagueExportsItsPoolAndDataOnSaveAndItsRookies()
        Dim folder = Path.Combine(My.Application.Info.DirectoryPath, "app", "disk", "saves", "O12")
        ' The league is loaded through the main menu and continued as user 1, then linked in its
        ' options.
        PageHost.Open("tournamentmakersetup.html", CType(Sub() Dialogs.Answer(save, Sub() Call New EVVITO.mainmenu().loadLoadGame(g_webUI, Nothing)), Action),
                      "call loadPageItems", "call loadPassword {""user"":1}", "call loadContinue",
                      "go options.html", "call loadUpdateLinked {""bVal"":true}",
                      CType(Sub()
                                ' Setting the date to 2 and saving writes the linked pool and data
                                ' files. Marking player 1 as declaring makes DumpRookies export
                                ' him.
                                EVVITO.ModGlobals.League.GameDate = 2
                                autoSave()
                                PlayerList(1).Declaring = True
                                EVVITO.modProcesses.DumpRookies()
                            End Sub, Action))
        Dim pool As New ElectricUI.Au.DataAccess.SQLite(Path.Combine(folder, "DDSCB24Pool.rkf"))
        Assert.True(pool.loadDataListSQL("SELECT COUNT(*) AS n FROM Rookies")(0)("n") > 0)
        pool.Dispose()
        Dim link As New ElectricUI.Au.DataAccess.SQLite(Path.Combine(folder, "DDSCBlink.dat"))
        ' The link file must hold 363 team rows.
        Assert.Equal(363L, link.loadDataListSQL("SELECT COUNT(*) AS n FROM TeamList")(0)("n"))
        link.Dispose()
        Dim rookies As New ElectricUI.Au.DataAccess.SQLite(Path.Combine(folder, "rookies.cbb"))
        ' The first rookie row must be player 1, the one marked as declaring.
        Assert.Equal(CLng(PlayerList(1).PlayerID), rookies.loadDataListSQL("SELECT RookieID FROM Rookies")(0)("RookieID"))
        rookies.Dispose()
    End Sub
End Class
