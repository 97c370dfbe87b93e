Imports System.Text.RegularExpressions
Imports ElectricUI.Au.DataAccess
Imports EVVITO
Imports EVVITO.ModGlobals
Imports Xunit

''' <summary>
''' One league that has played a day: built once, with the recruiting
''' weeks that make the watch list, the schedule and the season preview, then the first game day
''' simulated through the day schedule's own sim.
''' </summary>
Public Class LeagueInfoFixture
    ''' <summary>
    ''' xUnit builds this fixture once for LeagueInfoTests through IClassFixture, so every test in
    ''' that class reads the same league and the same simulated day; tests that change dates or
    ''' records put them back afterwards.
    ''' </summary>
    Public Sub New()
        ' Builds and enters a fresh league under its own abbreviation; the returned page text is
        ' not needed here.
        Leagues.NewLeague("I9A")
        PageHost.Run(Sub()
                         ' A zero entry skips the assignment, so that pass starts from whatever
                         ' GameDate the previous InitializeRecruiting call left instead of
                         ' resetting it.
                         For Each d In {92, 134, 0, 0}   ' 92 -> 99 watch list; 134 -> 141 schedule, 148, 155 preview
                             If d > 0 Then League.GameDate = d
                             ' A new CRecruiting object is made for each pass; nothing is kept
                             ' between passes except the global league state it changes.
                             Call New CRecruiting().InitializeRecruiting(True)
                         Next
                         ' The date is set before the day schedule page opens, so that page loads
                         ' against this date.
                         League.GameDate = 197
                         ' Opens the page through the host first; the sim further down runs on a
                         ' separate new dayschedule object but is given the same g_webUI.
                         g_webUI.Execute("go dayschedule.html")
                         ' Selects day 1, the same index whose ScheduleList entry is walked just
                         ' below.
                         intDay4Sim = 1
                         ' Every game of day 1 gets PlayWatch cleared before the sim, so none of
                         ' them is left flagged for watching.
                         For g = 1 To ScheduleList(1).Count
                             ScheduleList(1).Item(g).PlayWatch = False
                         Next
                         ' RunSim is a non-public instance method, so it is found by reflection
                         ' and invoked with g_webUI as its single argument; if it is renamed or
                         ' its signature changes, GetMethod returns Nothing and the Invoke call
                         ' throws.
                         GetType(dayschedule).GetMethod("RunSim", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(New dayschedule, {g_webUI})
                     End Sub)
    End Sub
End Class

''' <summary>
''' All tests share the fixture's league, so a test that moves GameDate or edits a team restores it
''' in a Finally block, keeping the other tests' expectations valid.
''' </summary>
Public Class LeagueInfoTests
    Implements IClassFixture(Of LeagueInfoFixture)

    ''' <summary>
    ''' The parameter is there only so that xUnit hands over the shared fixture; the constructor
    ''' keeps nothing.
    ''' </summary>
    Public Sub New(f As LeagueInfoFixture)
    End Sub

    ''' <summary>The text of the first line starting with start (html #id:, return:), tags removed.</summary>
    Private Shared Function Line(output As String, start As String) As String
        ' Splitting on LF alone can leave a trailing CR on a line; StartsWith ignores it, and a
        ' missing line fails with the whole output in the message.
        Dim l = output.Split({vbLf}, StringSplitOptions.None).FirstOrDefault(Function(x) x.StartsWith(start))
        Assert.True(l IsNot Nothing, "no line " & start & " in: " & output)
        ' Each tag turns into a "|" rather than vanishing, so neighbouring cells stay apart:
        ' "<td>A</td><td>B</td>" becomes "|A||B|", which is why callers search for texts such as
        ' "|Points|".
        Return Regex.Replace(l, "<[^>]*>", "|")
    End Function

    ''' <summary>The tables the page's calls returned, in order; not the rest of the page, whose ticker
    ''' links the players, coaches and teams of the day's news.</summary>
    Private Shared Function Tables(output As String) As List(Of String)
        ' Only returned table strings start this way, so index 0 is the first table-returning call
        ' of the run, index 1 the next, and so on.
        Return output.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("return: ""<thead>")).ToList()
    End Function

    Private Shared Function Ids(text As String, attr As String) As List(Of Integer)
        ' The attribute name goes into the pattern as it is; the optional spaces let both
        ' "playerID=12" and "playerID = 12" give 12, and match order is kept, so the first item is
        ' the first row.
        Return Regex.Matches(text, attr & " ?= ?(\d+)").Cast(Of Match)().Select(Function(m) CInt(m.Groups(1).Value)).ToList()
    End Function

    <Fact>
    Public Sub K1_StandingsRankTeamsOfTheCoachsConference()
        ' The conference is taken from the home team of day 1's first game, a conference that is
        ' known to have played.
        Dim conf = TeamList.Item(ScheduleList(1).Item(1).Home).ConferenceID
        Dim o = Run("go standings.html", "call loadPageItems", "call loadStandings {""iConf"":" & conf & "}")
        ' The page's own default conference is checked against team 5, apart from the conference
        ' passed to loadStandings.
        Assert.Contains("return: {""conf"":" & TeamList.Item(5).ConferenceID & "}", o)
        ' Groups: 1 team name, 2 and 3 the first two number cells, then two free cells, then 4 and
        ' 5 the wins and losses of the "W-L" cell.
        Dim rows = Regex.Matches(o, "team-link'>([^<]+)</a></td><td>(\d+)</td><td>(\d+)</td><td>[^<]*</td><td>[^<]*</td><td>(\d+)-(\d+)</td>").Cast(Of Match)().ToList()
        ' One row per team of the conference, so no team is missing or listed twice.
        Assert.Equal(ConferenceList.Item(conf).NumTeams, rows.Count)
        ' before conference play teams rank on the overall record
        For i = 1 To rows.Count - 1
            ' Win minus loss may not rise down the table: a 1-0 team (margin 1) may stand above a
            ' 0-1 team (margin -1), but never below it.
            Assert.True(CInt(rows(i - 1).Groups(4).Value) - CInt(rows(i - 1).Groups(5).Value) >= CInt(rows(i).Groups(4).Value) - CInt(rows(i).Groups(5).Value), rows(i).Value)
        Next
    End Sub

    <Fact>
    Public Sub K1_StandingsInConferencePlayRankOnConferenceRecordAndShowGamesBehind()
        ' The first two teams of conference 1 get set records; the rest keep their fixture values.
        Dim c = ConferenceList.Item(1), a = TeamList.Item(c.GetTeams(1)), b = TeamList.Item(c.GetTeams(2))
        ' Saved together so the Finally block can put back the date and all four record fields.
        Dim saved = {League.GameDate, a.ConfWins, a.ConfLosses, b.ConfWins, b.ConfLosses}
        Try
            ' A date the test treats as conference play, so ranking switches to conference
            ' records.
            League.GameDate = 260
            a.ConfWins = 1 : a.ConfLosses = 2
            ' With b at 3-0 leading, games behind follow half the win gap plus half the loss gap:
            ' a at 1-2 gives (2+2)/2 = 2, and a 0-0 team gives (3+0)/2 = 1.5.
            b.ConfWins = 3 : b.ConfLosses = 0
            ' Here group 2 is the fifth cell, the games-behind value.
            Dim rows = Regex.Matches(Run("go standings.html", "call loadStandings {""iConf"":1}"), "team-link'>([^<]+)</a></td><td>\d+</td><td>\d+</td><td>[^<]*</td><td>([^<]*)</td>").Cast(Of Match)().ToList()
            ' b, the only unbeaten team, must head the table at zero games behind.
            Assert.Contains(b.GetSchoolName, rows.First().Groups(1).Value)
            Assert.Equal("0", rows.First().Groups(2).Value)
            Assert.Contains(a.GetSchoolName, rows.Last().Groups(1).Value)
            Assert.Equal("2", rows.Last().Groups(2).Value)
            ' the tied 0-0 teams share one games-behind value
            Assert.All(rows.Skip(1).Take(rows.Count - 2), Sub(m) Assert.Equal("1.5", m.Groups(2).Value))
        Finally
            League.GameDate = saved(0) : a.ConfWins = saved(1) : a.ConfLosses = saved(2) : b.ConfWins = saved(3) : b.ConfLosses = saved(4)
        End Try
    End Sub

    <Fact>
    Public Sub K2_QuadsShowTeamSheetAndBubbleOnlyInMarch()
        ' Team 5's sheet at the fixture's date, when the bubble area is expected to be empty.
        Dim o = Run("go quads.html", "call returnItems", "call loadTeamSheet {""iTeam"":5}")
        ' CRs are dropped so an empty bubble reads exactly as the id, a space and then LF.
        Assert.Contains("html #bubblein: " & vbLf, o.Replace(vbCr, ""))
        Assert.Contains("return: {""iTeam"":5}", o)
        ' "&nbsp;" is an entity, not a tag, so it survives the tag replacement made by Line.
        Assert.Contains(TeamList.Item(5).GetSchoolName & "&nbsp;&nbsp;" & TeamList.Item(5).Wins & "-" & TeamList.Item(5).Losses, Line(o, "html #teamrecord:"))
        Assert.Contains("html #netquadgrid4:", o)
        Dim saved = League.GameDate
        Try
            League.GameDate = 280
            ' "reload" runs the current page again at the later date; its output replaces o, and
            ' the date is restored before the assertion.
            o = Run("reload")
        Finally
            League.GameDate = saved
        End Try
        Assert.Contains("&nbsp;", Line(o, "html #bubblein:"))
    End Sub

    <Fact>
    Public Sub K3_LeadersRankPointsPerGameAndKeepMinimumsForPercentages()
        ' Tables keeps only returned tables, so returns(0), (1) and (2) are the three loadLeaders
        ' calls: category 2, category 9, and category 2 again with statchoice 1.
        Dim o = Run("go leaders.html", "call loadConfChange {""conf"":0,""pagetype"":1}",
                    "call loadLeaders {""conf"":0,""pagetype"":1,""categorychosen"":2,""stattype"":0,""statchoice"":0,""posfilter"":0,""yearfilter"":0}",
                    "call loadLeaders {""conf"":0,""pagetype"":1,""categorychosen"":9,""stattype"":0,""statchoice"":0,""posfilter"":0,""yearfilter"":0}",
                    "call loadLeaders {""conf"":0,""pagetype"":1,""categorychosen"":2,""stattype"":0,""statchoice"":1,""posfilter"":0,""yearfilter"":0}")
        Dim returns = Tables(o)
        Dim ppg = Ids(returns(0), "playerID")
        Dim best = ppg.Max(Function(p) CurrentStatsList.Item(p).PPG)
        ' The first listed player must hold the highest PPG of all the players listed.
        Assert.Equal(best, CurrentStatsList.Item(ppg(0)).PPG)
        ' The header uses one decimal: a best of 12 shows as "12.0 POINTS PER GAME".
        Assert.Contains(Format(best, "0.0") & " POINTS PER GAME", Line(o, "html #statppg:"))
        ' FG% lists only players with 3.5 made field goals per team game
        Dim fg = Ids(returns(1), "playerID")
        Assert.NotEmpty(fg)
        ' The minimum scales with the team's games: a team at 1-0 needs 3.5 made field goals, one
        ' at 2-1 needs 10.5.
        Assert.All(fg, Sub(p) Assert.True(CurrentStatsList.Item(p).FGM >= 3.5 * (TeamList.Item(PlayerList.Item(p).TeamID).Wins + TeamList.Item(PlayerList.Item(p).TeamID).Losses)))
        ' no tournament played yet: an empty tournament table
        Assert.Empty(Ids(returns(2), "playerID"))
    End Sub

    <Fact>
    Public Sub K4_SearchFiltersByConferencePositionAndYear()
        ' The first search ticks position 1 and all four years in conference 1; the second ticks
        ' only position 2 and no year.
        Dim o = Run("go search.html", "call loadSearch {""conf"":1,""pos1"":true,""yr1"":true,""yr2"":true,""yr3"":true,""yr4"":true,""iView"":1}",
                    "call loadSearch {""conf"":1,""pos2"":true,""iView"":1}")
        Dim returns = Tables(o)
        Dim found = Ids(returns(0), "playerID")
        Assert.NotEmpty(found)
        ' Every hit must be a position-1 player whose team is in conference 1.
        Assert.All(found, Sub(p) Assert.True(PlayerList.Item(p).Position = 1 AndAlso TeamList.Item(PlayerList.Item(p).TeamID).ConferenceID = 1))
        ' no class year ticked: no match
        Assert.EndsWith("<tbody></tbody>""", returns(1).TrimEnd())
    End Sub

    <Fact>
    Public Sub K5_CompareTwoPlayers()
        Dim o = Run("go compare.html", "call loadTeamPlayers {""i1"":5,""i2"":1}")
        ' Searching only after the first "> call" leaves out what the page load printed; each
        ' entry is "data-value='id'>Name (ABBREV)".
        Dim roster = Regex.Matches(o.Substring(o.IndexOf("> call")), "data-value='(\d+)'>([^<]+\))").Cast(Of Match)().ToList()
        Assert.Equal(TeamList.Item(5).NumPlayers, roster.Count)
        Assert.All(roster, Sub(m) Assert.EndsWith("(" & TeamList.Item(5).GetTeamAbbrev & ")", m.Groups(2).Value))
        ' The first two roster entries give two players of team 5 for the comparison.
        Dim p1 = PlayerList.Item(CInt(roster(0).Groups(1).Value)), p2 = PlayerList.Item(CInt(roster(1).Groups(1).Value))
        ' i2 picks the slot, 1 or 2, which is why each player's bio lands in its own element.
        o = Run("call loadShowPlayers {""i1"":" & p1.PlayerID & ",""i2"":1}", "call loadShowPlayers {""i1"":" & p2.PlayerID & ",""i2"":2}")
        ' Both sides are upper-cased, so the comparison ignores how the bio cases the name.
        Assert.Contains(UCase(p1.GetLastName), UCase(Line(o, "html #player1bio:")))
        Assert.Contains(UCase(p2.GetLastName), UCase(Line(o, "html #player2bio:")))
        Assert.Contains("html #player2ratings:", o)
    End Sub

    <Fact>
    Public Sub K6_AlmanacRecordsSchoolsAndConferences()
        Dim o = Run("go almanac.html", "call loadPlayerRecCats {""timeselect"":1}", "call loadShowPlayerRecord {""conf"":0,""recordselect"":10,""timeselect"":1}",
                    "call loadShowSchools {""conf"":1}", "call loadShowConferences {""conf"":0}")
        Assert.Contains("|Points|", Line(o, "html #ddselectpreccat:"))
        ' Matches the first-ranked row: the fourth cell holds the number, and the fifth starts
        ' with the current season.
        Dim top = Regex.Match(o, "<td>1\.</td><td>[^<]*</td><td>[^<]*</td><td>(\d+)</td><td>" & League.SeasonID)
        Assert.True(top.Success, o)
        ' The listed record must equal the highest Points total among players 1 to
        ' PlayerList.Count.
        Assert.Equal(Enumerable.Range(1, PlayerList.Count).Max(Function(p) CurrentStatsList.Item(p).Points), CInt(top.Groups(1).Value))
        Assert.Contains(TeamList.Item(ConferenceList.Item(1).GetTeams(1)).GetSchoolName, o)
        Assert.Contains(ConferenceList.Item(1).GetConfName, Line(o, "return: ""<thead><tr><th>CONFERENCE"))
    End Sub

    <Fact>
    Public Sub K7_LineageListsTeamStaffAndCoachTree()
        ' Slot 1 of team 5's coaches is the head coach whose tree is asked for.
        Dim hc = CoachList.Item(TeamList.Item(5).GetCoachID(1))
        Dim o = Run("go lineage.html", "call loadLineage {""iTeam"":5,""sType"":""T""}", "call loadLineage {""iCoach"":" & hc.CoachID & ",""sType"":""C""}")
        ' team(0) is the team lineage (sType T) and team(1) the coach tree (sType C), in call
        ' order.
        Dim team = o.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("return:")).ToList()
        Assert.Contains(hc.GetFirstName & " " & hc.GetLastName & "</a>", team(0))
        Assert.Contains("Head Coach", team(0))
        Assert.Contains("3rd Assistant", team(0))
        ' The coach's own tree lists his assistants but not himself as a link.
        Assert.DoesNotContain(hc.GetFirstName & " " & hc.GetLastName & "</a>", team(1))
        Assert.Contains("1st Assistant", team(1))
    End Sub

    <Fact>
    Public Sub K8_TournamentsListPreseasonAndPostseasonEvents()
        Dim o = Run("go tournaments.html")
        Assert.Contains("Pre-Season Tournament", Line(o, "html #tourneyinfo1:"))
        Assert.Contains("Postseason Tournament", Line(o, "html #tourneyinfo20:"))
    End Sub

    <Fact>
    Public Sub K9_LeagueMediaNewsPollsAwardsInjuriesAndWatchList()
        ' Any story tied to a conference will do; its Conf picks the conference view first.
        Dim story = g_gameDB.loadDataListSQL("SELECT Title, Conf FROM MediaNews WHERE Conf > 0 LIMIT 1")(0)
        Dim o = Run("go leaguemedia_daily.html", "call loadShowNews {""conf"":" & story("Conf") & "}", "call loadShowNews {""conf"":0}", "call loadShowPolls {""polltype"":1}",
                    "call loadShowAwards {""conf"":0}", "call loadShowInjuries {""conf"":0}")
        ' The first entry of the league's watch list must be shown first by name.
        Dim norton = PlayerList.Item(League.GetNortonList(1))
        Assert.Contains(norton.GetFirstName & " " & norton.GetLastName, Line(o, "html #norton1name:"))
        ' the whole league's news shows only the bigger stories (StoryValue 10 and up)
        Assert.Contains(CStr(story("Title")), Line(o, "html #newsarea:"))
        ' Cutting at the league-wide call's argument text makes Line find that call's newsarea; a
        ' conference id above zero cannot produce the text "{"conf":0}".
        Dim news = Line(o.Substring(o.IndexOf("{""conf"":0}")), "html #newsarea:")
        Dim big = g_gameDB.loadDataListSQL("SELECT Title FROM MediaNews WHERE StoryValue >= 10").Select(Function(r) CStr(r("Title"))).ToList()
        ' Titles that also belong to a big story are removed, so a repeated title cannot fail the
        ' check.
        Dim small = g_gameDB.loadDataListSQL("SELECT Title FROM MediaNews WHERE StoryValue < 10").Select(Function(r) CStr(r("Title"))).Except(big).ToList()
        Assert.All(big, Sub(t) Assert.Contains(t, news))
        ' Wrapping the title in "|" matches whole cells only, so a small title inside a longer one
        ' does not count.
        Assert.All(small, Sub(t) Assert.DoesNotContain("|" & t & "|", news))
        Assert.Contains("1.", Line(o, "html #rankarea:"))
        Assert.Contains("No award winners yet", Line(o, "html #awardareafull:"))
        Assert.Contains("html #injuryarea:", o)
    End Sub

    <Fact>
    Public Sub K10_PlayerCardFromLinkShowsRatingsStatsAndGameLog()
        ' The first player of the points-per-game leaders table.
        Dim pid = Ids(Tables(Run("go leaders.html", "call loadLeaders {""conf"":0,""pagetype"":1,""categorychosen"":2,""stattype"":0,""statchoice"":0,""posfilter"":0,""yearfilter"":0}"))(0), "playerID")(0)
        Dim p = PlayerList.Item(pid), pts = CurrentStatsList.Item(pid).Points
        Dim o = Run("modal playercard?playerID=" & pid, "call playercard.ShowPlayerCardItems", "call playercard.ShowPCStats 0",
                    "call playercard.ShowPCGameLogs", "call playercard.ShowPCHistory", "call playercard.ShowPCAwards")
        Assert.Contains(UCase(p.GetLastName), Line(o, "html #playercardheader:"))
        Assert.Contains("html #ratingsarea:", o)
        ' One game in the current season, matching the single day the fixture simulated.
        Assert.Matches("Current Season</td><td>1</td>", o)
        ' A game-log row: the player's points, a signed number, then the box score link.
        Assert.Matches("<td>" & pts & "</td><td>-?\d+</td><td><a boxscoreID", o)
        Assert.Contains("""cardorder"":""N""", o)
    End Sub

    <Fact>
    Public Sub K10_PlayerCardPreviousAndNextFollowTheRosterOrder()
        ' Opening the roster and its ratings fills CardOrder, which the next and previous buttons
        ' follow.
        Run("go teamroster.html", "call loadShowRatings {}")
        ' From position 2, next then previous twice gives headers for 2, 3, 2 and 1.
        Dim o = Run("modal playercard?playerID=" & CardOrder(2), "call playercard.ShowNextPlayer", "call playercard.ShowLastPlayer", "call playercard.ShowLastPlayer")
        Dim heads = o.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("html #playercardheader:")).ToList()
        Assert.Equal(4, heads.Count)
        ' Each pair is (header index, CardOrder position).
        For Each pair In {(0, 2), (1, 3), (2, 2), (3, 1)}
            Assert.Contains(UCase(PlayerList.Item(CardOrder(pair.Item2)).GetLastName), heads(pair.Item1))
        Next
    End Sub

    <Fact>
    Public Sub K11_TalkToMyPlayerAboutHisGame()
        ' The first current player of team 5 is the one called.
        Dim pid = TeamList.Item(5).GetCurrentPlayers(1)
        Dim n = SuggestionList.Count
        ' The answers 1, 1, 2 and 1 walk the dialogue to a suggestion and a length of trial.
        Dim o = Run("modal playercard?playerID=" & pid, "call playercard.ShowPhone", "call playercard.loadPCResponse 1",
                    "call playercard.loadPCResponse 1", "call playercard.loadPCResponse 2", "call playercard.loadPCResponse 1")
        Assert.Contains("Hey Coach. What's up?", o)
        Assert.Contains("OK so what do you want me to work on?", o)
        Assert.Contains("You should shoot fewer midrange jumpers", o)
        Assert.Contains("OK and how long should I try this out for?", o)
        ' Only the last call's response is read, so earlier replies cannot satisfy the pattern.
        Assert.Matches("(I will do my best|I don't like the sound|Forget it|Fine, Coach)", Line(o.Substring(o.LastIndexOf("> call")), "html #pccallerresponse:"))
        ' At least as many suggestions as before, since a refusal may add none.
        Assert.True(SuggestionList.Count >= n)
    End Sub

    <Fact>
    Public Sub K12_CoachCardAndRetiredCardsFromLinks()
        Dim hc = CoachList.Item(TeamList.Item(5).GetCoachID(1))
        Dim o = Run("modal coachcard?coachID=" & hc.CoachID, "call coachcard.ShowCoachCardItems", "call coachcard.ShowCCHistory", "call coachcard.ShowCCPipeline")
        Assert.Contains("modal: coachcard?coachID=" & hc.CoachID, o)
        Assert.Contains("LEE", UCase(o))
        Assert.DoesNotContain("error", o)
        ' a retired player and coach of the league's past (own rows)
        Dim p As New List(Of insertParameterSQLite) From {New insertParameterSQLite With {.name = "@id", .value = 990001}}
        g_gameDB.preparedInsert("INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@id, 'Old Timer', 2019, 'All-Conference', 5)", p, Nothing)
        ' The insert is positional, so it depends on the table's column order; the third cell
        ' checked below comes from these values.
        g_gameDB.preparedInsert("INSERT INTO SeasonStats VALUES (NULL, 2019, @id, 'Old Timer', 'Elvercrest State', 5, 30, 30, 900, 30, 300, 150, 0.5, 100, 80, 0.8, 50, 20, 0.4, 400, 13.3, 60, 2, 30, 90, 1, 3, 4, 20, 0.7, 10, 0.3, 40, 1.3, 0, 1, 0)", p, Nothing)
        g_gameDB.preparedInsert("INSERT INTO RetiredCoaches (CoachID, FirstName, LastName, Wins, Losses, ConfChamps, MainChamps) VALUES (@id, 'Old', 'Coach', 21, 9, 0, 0)", p, Nothing)
        ' The "(HC)" label and 21-9 give "21-9 (.700)": 21 / (21 + 9) = 0.700.
        g_gameDB.preparedInsert("INSERT INTO CoachHistory (Season, TeamID, Team, CoachName, CoachID, Wins, Losses, ConfWins, ConfLosses, Postseason, Rank) VALUES (2019, 5, 'Elvercrest State (HC)', 'Old Coach', @id, 21, 9, 12, 6, 'CBA', 14)", p, Nothing)
        o = Run("modal retiredplayercard?retiredplayerID=990001", "call retiredplayercard.ShowRPCAwards", "call retiredplayercard.ShowRPCStats",
                "modal retiredcoachcard?retiredcoachID=990001", "call retiredcoachcard.ShowRCCStats")
        Assert.Contains("All-Conference", o)
        Assert.Contains("<td>2019</td><td>Elvercrest State</td><td>30</td>", o)
        Assert.Contains("<td>2019</td><td>Elvercrest State (HC)</td><td>21-9 (.700)[Rank #14]</td><td>CBA</td>", o)
        Assert.DoesNotContain("error", o)
    End Sub

    <Fact>
    Public Sub K12_BoxscoreLinkSelectsTheGame()
        ' Two links in a row: each box score shows its own game's teams and final score.
        For Each game In {ScheduleList(1).Item(1), ScheduleList(1).Item(2)}
            ' The box score page takes the game number from the query, so each pass must show its
            ' own game.
            Dim o = Run("go boxscore.html?boxscoreID=" & game.GameNo, "call returnCharts")
            Assert.DoesNotContain("error", o)
            Assert.Contains(TeamList.Item(game.Visitor).GetSchoolName, Line(o, "html #awayteam:"))
            Assert.Contains(TeamList.Item(game.Home).GetSchoolName, Line(o, "html #hometeam:"))
            ' After tag replacement the banner cells read "F|visitor|home|".
            Assert.Contains("F|" & game.VisitorScore & "|" & game.HomeScore & "|", Line(o, "html #boxscorebanner:"))
        Next
    End Sub

    <Fact>
    Public Sub L1_MagazineRackKeepsGuidesForNextSeasonInTheFirstYear()
        Dim o = Run("go leaguemedia_mags.html", "call loadPageItems")
        Assert.Contains("""firstyr"":""Y""", o)
        Assert.Contains("Available Next Season", Line(o, "html #btnmag1:"))
    End Sub

    <Fact>
    Public Sub L2_SeasonPreviewTeamByTeam()
        ' Switching to conference 1 and then to team 1 shows two team previews.
        Dim o = Run("go magazinepreview.html", "call loadSwitchConf {""iConf"":1}", "call loadNextTeam {""iTeam"":1}")
        Dim teams = o.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("html #leftcol:")).ToList()
        Assert.Equal(2, teams.Count)
        Assert.Contains("Head Coach", teams(0))
        Assert.NotEqual(teams(0), teams(1))
        ' The preview table was filled during the fixture's recruiting passes.
        Assert.NotEmpty(g_gameDB.loadDataListSQL("SELECT * FROM SeasonPrev"))
    End Sub

    <Fact>
    Public Sub L3_RecruitGuidesAndGoingBackToNxtHoops()
        Dim o = Run("go magazinerecruit.html", "call loadNextTeam {""iTeam"":1}", "go magazinenxt.html", "call loadShowNXT {""iReport"":1}",
                    "go standings.html", "call sidemenu.loadGoBack")
        ' One team header from the recruit guide and one from the report.
        Assert.Equal(2, o.Split({vbLf}, StringSplitOptions.None).Count(Function(l) l.StartsWith("html #teamheader:")))
        Assert.Contains("Undecided", Line(o, "html #magdisplayarea:"))
        ' The goto just before the last "return: null" shows going back from standings to the page
        ' before it.
        Assert.EndsWith("goto: magazinenxt.html", o.Substring(0, o.LastIndexOf("return: null")).TrimEnd())
    End Sub

    <Fact>
    Public Sub L4_SummerCampGuide()
        ' The summer camp guide and then the transfer magazine; any error in either fails the
        ' test.
        Dim o = Run("go magazinesummer.html", "call loadShowCamp {""iCamp"":1}", "go magazinetransfer.html", "call loadMag {""iPage"":1}")
        Assert.Contains("<th>Interest</th><th>Recruited</th>", o)
        Assert.DoesNotContain("error", o)
    End Sub
End Class
