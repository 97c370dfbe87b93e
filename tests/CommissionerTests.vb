Imports System.IO
Imports System.Data.SQLite
Imports Xunit
Imports EVVITO.ModGlobals

''' <summary>
''' The commissioner's office, options, tournament names, human coaches, conference swaps,
''' the player and coach editors, the edit.db export and import, the HTML website and the default
''' database editor. One league (I10A) is built for the class and reused in memory.
''' </summary>
Public Class CommissionerTests
    ''' <summary>
    ''' Lazy builds the I10A league once, on first use, and every test in the class then shares it
    ''' in memory, including what earlier tests changed.
    ''' </summary>
    Private Shared ReadOnly Built As New Lazy(Of String)(Function() Leagues.NewLeague("I10A"))
    ''' <summary>
    ''' This is the folder the test binaries run from. The save, website and default-database paths
    ''' below are all combined with it.
    ''' </summary>
    Private Shared ReadOnly Bin As String = My.Application.Info.DirectoryPath

    ''' <summary>The league, with the commissioner logged in on commishoffice.html.</summary>
    Private Shared Function Commish(ParamArray commands() As String) As String
        ' The first call triggers the build, and each test fails unless the build ended on the
        ' dashboard.
        Assert.Contains("page: dashboard", Built.Value)
        ' Each test's commands run after opening the office, logging in as user 0 (the
        ' commissioner) and loading the page items.
        Dim steps As New List(Of String) From {"go commishoffice.html", "call sidemenu.loadLogin {""i1"":0}", "call loadPageItems"}
        steps.AddRange(commands)
        Return Run(steps.ToArray())
    End Function

    ''' <summary>Saves as the menu does, loads the save again as the main menu does and logs the commissioner in.</summary>
    Private Shared Function SaveAndReload() As String
        ' The league is saved the way the menu saves it, the in-memory structures are cleared, and
        ' the save file is loaded. Values checked afterwards have therefore gone through the file,
        ' not just memory.
        Dim path As String = New EVVITO.hamburger_helper().loadSaveGame(g_webUI, Nothing)
        EVVITO.modBinary.CleanStructure()
        EVVITO.modBinary.LoadGameBinary(path)
        ' The main menu's load steps for user 0 must end on the commissioner's office with no
        ' error text.
        Dim o = Run("go loadleague.html", "call loadPageItems", "call loadPassword {""user"":0}", "call loadContinue")
        Assert.Contains("page: commishoffice", o)
        Assert.DoesNotContain("error", o)
        Return o
    End Function

    <Fact>
    Public Sub M1_OfficeShowsSettingsAndTakesFtpChange()
        ' The five FTP fields are sent; loadPageItems must then echo the site, user, password and
        ' path.
        Dim o = Commish("call loadUpdateFTP {""s1"":"""",""s2"":""127.0.0.1"",""s3"":""i10"",""s4"":""pw"",""s5"":""I10Files""}")
        Assert.Contains("COMMISSIONERS OFFICE", o)
        Assert.Contains("""ismplg"":false", o)
        Assert.Contains("html #ddswapteam1select: <div class='item'", o)
        o = Run("call loadPageItems")
        Assert.Contains("""ftpsite"":""127.0.0.1"",""ftpuser"":""i10"",""ftppw"":""pw"",""ftppath"":""I10Files""", o)
    End Sub

    <Fact>
    Public Sub M2_OptionsSurviveSaveAndReload()
        ' Every option is set to a value other than its default where it can be, so a field that
        ' is lost on save would show up as a mismatch.
        Dim o = Commish("go options.html", "call loadUpdateInjuryStop {""bVal"":false}", "call loadUpdateEmailStop {""bVal"":false}",
                        "call loadUpdatePriorDay {""bVal"":false}", "call loadUpdateAutoSim {""bVal"":true}", "call loadUpdateSimStyle {""iVal"":2}",
                        "call loadUpdateAutoSave {""bVal"":true}", "call loadUpdateGameLogs {""bVal"":true}", "call loadUpdateLinked {""bVal"":true}",
                        "call loadConfMove {""bVal"":true}", "call loadUpdateAutoDepth {""bVal"":true}", "call loadTransferPortal {""bVal"":false}",
                        "call loadUpdateAutoManage {""bVal"":true}", "call loadUpdateAutoOffseason {""bVal"":true}", "call loadUpdateInjuryFactor {""injuryfactor"":150}",
                        "call loadUpdateJobPressure {""jobpressure"":3}", "call loadUpdateRecruitDiff {""recruitdiff"":2}", "call loadUpdateMaxReqYears {""maxreqfactor"":4}",
                        "call loadUpdateLeaveEarly {""leaveearlyfactor"":3}", "call loadUpdateTicker {""tickerfactor"":2}")
        Assert.DoesNotContain("error", o)
        ' The expected text is one exact run of the JSON, so the fields must come in this order
        ' with these values.
        Dim expected = """injurystop"":false,""emailstop"":false,""autosim"":true,""priorday"":false,""simstyle"":2,""autosave"":true,""gamelogs"":true,""autodepth"":true,""automanage"":true,""autooffseason"":true,""jobpressure"":3,""recruitdiff"":2,""injuryfactor"":150,""maxreqyears"":4,""leaveearlylevel"":3,""tickerlevel"":2,""confmove"":true,""transferportal"":false,""linkedleague"":true"
        Assert.Contains(expected, Run("call loadPageItems"))
        ' Linked leagues write extra files on every save; this test only needs the flag kept.
        SaveAndReload()
        o = Run("go options.html", "call loadPageItems")
        Assert.Contains(expected, o)
        ' These switches are turned back off, so later tests in the shared league don't run with
        ' linked-league files, auto saves or auto-management.
        Run("call loadUpdateLinked {""bVal"":false}", "call loadUpdateAutoSim {""bVal"":false}", "call loadUpdateAutoSave {""bVal"":false}",
            "call loadUpdateAutoOffseason {""bVal"":false}", "call loadUpdateAutoManage {""bVal"":false}")
    End Sub

    <Fact>
    Public Sub M3_RenameTournamentAndStages()
        Commish("go options.html")
        ' The logo is captured before the dialogs, to show that a cancelled picker changes
        ' nothing.
        Dim logo = League.GetTournLogo(2)
        Dim o As String
        ' The dialogs are answered with Nothing, which cancels the logo picker, while the
        ' tournament and stage names are still saved. o is set inside the callback.
        Dialogs.Answer(Nothing, Sub() o = Run("call loadCheckTournament {""tourney"":2}", "call loadChangeLogo",
                    "call loadAcceptEditTournament {""tourney"":2,""s1"":""I10 Cup""}",
                    "call loadAcceptEditStages {""s1"":""Sweet 16"",""s2"":""Elite 8"",""s3"":""Final 4""}"))
        Assert.Contains("""locked"":false", o)
        Assert.Contains("<div Class='item' data-value='2'>I10 Cup</div>", o)
        SaveAndReload()
        o = Run("go options.html", "call loadPageItems")
        Assert.Contains("data-value='2'>I10 Cup</div>", o)
        Assert.Contains("""t16round"":""Sweet 16"",""t8round"":""Elite 8"",""t4round"":""Final 4""", o)
        ' The picker was cancelled, so the logo stays the one loaded for that tournament.
        Assert.Equal(logo, League.GetTournLogo(2))
    End Sub

    <Fact>
    Public Sub M4_AddHumanCoach()
        ' The new human coach is appended, so its index is the list's new Count.
        Dim o = Commish("call loadUpdateNewCoach {""s1"":""Cy"",""s2"":""Vance""}")
        Dim cid = CoachList.Count
        Assert.Contains("data-value='" & cid & "'>Cy Vance</div>", o)
        ' Adding a human coach writes a .coa file named after the coach into the league's save
        ' folder.
        Assert.True(File.Exists(Path.Combine(Bin, "app/disk/saves/I10A/Cy Vance.coa")))
        ' The coach editor adds a computer coach to the same list.
        o = Run("call loadEditCoach", "call editcoach.loadNewCoach")
        Assert.Contains("""cid"":" & cid + 1, o)
        ' After reloading, the human coach is still listed, is still human, and stays distinct
        ' from the computer coach added after it.
        o = SaveAndReload()
        Assert.Contains("data-value='" & cid & "'>Cy Vance</div>", o)
        Assert.Equal(cid + 1, CoachList.Count)
        Assert.Equal("Vance", CoachList(cid).GetLastName)
        Assert.True(CoachList(cid).IsHuman)
        Assert.False(CoachList(cid + 1).IsHuman)
    End Sub

    <Fact>
    Public Sub M5_ManageHumanCoach()
        Dim o = Commish("call loadUpdateNewCoach {""s1"":""Di"",""s2"":""Moss""}")
        Dim cid = CoachList.Count
        ' j opens a JSON object with i1 set to the coach's index; each command closes or extends
        ' it.
        Dim j = "{""i1"":" & cid
        ' The password is set first. The coach is then assigned to team 9 (accepted), to team 10
        ' (refused, as he already coaches team 9) and to team 0 (refused, as no team was chosen).
        ' loadHuman then shows the password and team 9.
        o = Run("call loadUpdateHumanPW " & j & ",""s1"":""pw9""}", "call loadUpdateChangeTeam " & j & ",""i2"":9}",
                "call loadUpdateChangeTeam " & j & ",""i2"":10}", "call loadUpdateChangeTeam " & j & ",""i2"":0}", "call loadHuman " & j & "}")
        Assert.Contains("""ok"":true,""msg"":""Moss has been assigned to  " & TeamList(9).GetSchoolName, o)
        Assert.Contains("""ok"":false,""msg"":""Moss is already the coach of " & TeamList(9).GetSchoolName, o)
        Assert.Contains("You did not select a team to assign this coach to!", o)
        Assert.Contains("{""password"":""pw9"",""teamid"":9}", o)
        Assert.Contains("btnVacationModeOn", o)
        ' While the coach is on vacation, the page offers the off button and team 9 no longer
        ' counts as human-owned.
        Assert.Contains("btnVacationModeOff", Run("call loadHumanOnVacation " & j & "}", "call loadHuman " & j & "}"))
        Assert.False(TeamList(9).HumanOwned)
        Assert.Contains("btnVacationModeOn", Run("call loadHumanOffVacation " & j & "}", "call loadHuman " & j & "}"))
        ' After the round trip through the save file, the team's coach, its human ownership and
        ' the password are kept.
        SaveAndReload()
        Assert.Equal(cid, TeamList(9).GetCoachID(1))
        Assert.True(TeamList(9).HumanOwned)
        Assert.Equal("pw9", CoachList(cid).GetCoachPassword)
        ' Removing the human coach drops him from the office's list and clears team 9's human
        ' ownership.
        o = Run("call loadRemoveHuman " & j & "}")
        Assert.DoesNotContain(">Di Moss<", o)
        Assert.False(TeamList(9).HumanOwned)
    End Sub

    <Fact>
    Public Sub M6_SwapConferencesOnDayOneAndMPExtras()
        Commish()
        ' The two conference IDs are captured before the swap, so each team can be checked for the
        ' other's ID after reloading.
        Dim c5 = TeamList(5).ConferenceID, c100 = TeamList(100).ConferenceID
        ' The first two swaps are refused: the same team twice, then no first team (-1). Only the
        ' swap of teams 5 and 100 succeeds. The assertions show loadMPExtras leaving team 5 at
        ' facilities 90 and team 100 at 20.
        Dim o = Run("call loadSwapTeams {""i1"":5,""i2"":5}", "call loadSwapTeams {""i1"":-1,""i2"":100}", "call loadSwapTeams {""i1"":5,""i2"":100}",
                    "call loadMPExtras {""i1"":90,""i2"":20,""i3"":0}")
        Assert.Contains("You cannot select the same team to swap", o)
        Assert.Contains("You did not select two teams to swap", o)
        Assert.Contains("""ok"":true,""msg"":""Swap successful""", o)
        SaveAndReload()
        Assert.Equal(c100, TeamList(5).ConferenceID)
        Assert.Equal(c5, TeamList(100).ConferenceID)
        ' The conference's own team list must now include team 5, not just the team's
        ' ConferenceID.
        Assert.Contains(5, Enumerable.Range(1, ConferenceList(c100).NumTeams).Select(Function(i) ConferenceList(c100).GetTeams(i)))
        Assert.Equal(90, TeamList(5).Facilities)
        Assert.Equal(20, TeamList(100).Facilities)
        ' Past day 1 the office offers no swap.
        League.GameDate = 2
        Try
            o = Run("call loadPageItems")
        Finally
            League.GameDate = 1
        End Try
        Assert.Contains("""canswap"":false", o)
        Assert.DoesNotContain("#ddswapteam1select", o)
    End Sub

    <Fact>
    Public Sub M7_EditPlayerRatingsAndBio()
        Commish()
        ' The player edited is team 5's first current player.
        Dim pid = TeamList(5).GetCurrentPlayers(1)
        ' The keys run from i8 to i44, and each value is the key number plus 20. So i18 is 38 and
        ' i44 is 64, which the reload checks as GetScoring(1) and GetAthletic(2).
        Dim ratings = String.Join(",", Enumerable.Range(8, 37).Select(Function(i) """i" & i & """:" & (i + 20)))
        ' The save sends country 2, 6 feet 9 inches (6 × 12 + 9 = 81, the Height checked after
        ' reload) and every rating.
        Dim o = Run("call loadEditPlayer", "call editplayer.loadEditPlayers {""iTeam"":5}", "call loadEditPlayer {""i1"":" & pid & "}",
                    "call loadSavePlayer {""i1"":2,""m1"":0,""s1"":""Ed"",""s2"":""Poe"",""i2"":21,""i3"":7,""i4"":4,""s3"":""Ashby"",""s4"":""Ashby High"",""i5"":6,""i6"":9,""i7"":222," & ratings & ",""bInjured"":false}")
        Assert.Contains("page: editplayer", o)
        Assert.Contains("html #ddselectpyr: ", o)
        Assert.Contains("""pid"":" & pid, o)
        ' Bio only: the page gets zero ratings and the ratings are kept on save.
        o = Run("call loadBioOnly {""b1"":true}", "call loadEditPlayer {""i1"":" & pid & "}",
                "call loadSavePlayer {""i1"":2,""m1"":0,""s1"":""Ed"",""s2"":""Poe"",""i2"":21,""i3"":7,""i4"":4,""s3"":""Ashby"",""s4"":""Ashby High"",""i5"":6,""i6"":9,""i7"":222,""i18"":1,""bInjured"":false}")
        Assert.Contains("""first"":""Ed"",""last"":""Poe"",""age"":21,""pos"":4,""jersey"":7,""feet"":6,""inch"":9,""wt"":222", o)
        Assert.Contains("""scr"":0,", o)
        ' The reload proves the name, height, country and both ratings came back from the save
        ' file.
        SaveAndReload()
        With PlayerList(pid)
            Assert.Equal("Poe", .GetLastName)
            Assert.Equal(81, .Height)
            Assert.Equal(38, .GetScoring(1))
            Assert.Equal(64, .GetAthletic(2))
            Assert.Equal(2, .Country)
        End With
    End Sub

    <Fact>
    Public Sub M8_EditCoach()
        ' Coach 2 is loaded, clothing 3 is picked, and the save sends age 44 and fields i3 to i25,
        ' each of which the editor echoes back after reloading.
        Dim o = Commish("call loadEditCoach", "call editcoach.loadEditCoach {""i1"":2}", "call loadClothes {""i1"":3}",
                        "call loadSaveCoach {""i1"":3,""s1"":""Al"",""s2"":""Ray"",""i2"":44,""i3"":1,""i4"":2,""i5"":3,""i6"":4,""i7"":5,""i8"":6,""i9"":7,""i10"":8,""i11"":9,""i12"":2,""i13"":3,""i14"":4,""i15"":5,""i16"":71,""i17"":72,""i18"":73,""i19"":74,""i20"":75,""i21"":81,""i22"":82,""i23"":83,""i24"":84,""i25"":85}")
        Assert.Contains("page: editcoach", o)
        Assert.Contains("html #imgeditclothes: <img src='disk://graphics/coaches/clothes/3.png'", o)
        Assert.Contains("{""cid"":2}", o)
        SaveAndReload()
        o = Run("call loadEditCoach", "call editcoach.loadEditCoach {""i1"":2}")
        ' After the round trip, i3 to i15 appear as ambition through phil8, and i16 as offskill.
        Assert.Contains("""first"":""Al"",""last"":""Ray"",""age"":44,""ambition"":1,""academics"":2,""discipline"":3,""integrity"":4,""temper"":5,""phil1"":6,""phil2"":7,""phil3"":8,""phil4"":9,""phil5"":2,""phil6"":3,""phil7"":4,""phil8"":5,""offskill"":71", o)
        Assert.Contains("""devplayersp"":85", o)
    End Sub

    <Fact>
    Public Sub M8_NewCoachAfterAnEditKeepsHisOwnPhoto()
        ' A photo in the coaches' folder, picked for coach 2 but not saved.
        Dim pic = Path.Combine(Bin, "app/disk/graphics/coaches/fac/i18coach.png")
        Directory.CreateDirectory(Path.GetDirectoryName(pic))
        File.WriteAllText(pic, "")
        Try
            Dim o = ""
            ' Answering the dialog with the path makes the picker choose it for coach 2, which is
            ' shown on the page but never saved.
            Dialogs.Answer(pic, Sub() o = Commish("call loadEditCoach", "call editcoach.loadEditCoach {""i1"":2}", "call loadChangePhoto"))
            Assert.Contains("html #imgeditpic: <img src='disk://graphics/coaches/fac/i18coach.png'", o)
            Run("call editcoach.loadNewCoach")
            ' The new coach's photo is read at creation. Saving only his name and age must keep
            ' it, not give him coach 2's unsaved pick.
            Dim photo = CoachList(CoachList.Count).GetCoachPhoto
            Run("call loadSaveCoach {""s1"":""Bo"",""s2"":""Nye"",""i2"":50}")
            Assert.Equal(photo, CoachList(CoachList.Count).GetCoachPhoto)
        Finally
            File.Delete(pic)
        End Try
    End Sub

    <Fact>
    Public Sub M9_ExportEditImport()
        Commish()
        Dim db = Path.Combine(Bin, "app/disk/saves/I10A/DB/I10Aedit.db")
        ' Any earlier export is deleted, so the first import finds no file and answers ok false.
        If File.Exists(db) Then File.Delete(db)
        Assert.Contains("""ok"":false", Run("call loadImportDB"))
        Dim o = Run("call loadExportDB")
        Assert.Contains("Your export is complete", o)
        Dim pid = TeamList(6).GetCurrentPlayers(2)
        ' The exported database must hold one row for each player, coach and team in memory.
        Using con As New SQLiteConnection("Data Source=" & db)
            con.Open()
            Using cmd As New SQLiteCommand("SELECT (SELECT COUNT(*) FROM Players), (SELECT COUNT(*) FROM Coaches), (SELECT COUNT(*) FROM Teams)", con)
                Using r = cmd.ExecuteReader()
                    r.Read()
                    Assert.Equal({PlayerList.Count, CoachList.Count, TeamList.Count}, {CInt(r(0)), CInt(r(1)), CInt(r(2))})
                End Using
            End Using
            ' The player is changed through a parameter, and team 6 and coach 3 by their IDs, all
            ' in one command, before the file is imported.
            Using cmd As New SQLiteCommand("UPDATE Players SET FGJ = 91, LastName = 'Quill' WHERE PlayerID = @p; UPDATE Teams SET SchoolName = 'Isle Tech' WHERE TeamID = 6; UPDATE Coaches SET Recruiting = 97 WHERE CoachID = 3", con)
                cmd.Parameters.AddWithValue("@p", pid)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' The import and a round trip through the save file must carry all four changes into the
        ' game.
        Assert.Contains("""msg"":""Your league data has been imported!"",""ok"":true", Run("call loadImportDB"))
        SaveAndReload()
        Assert.Equal(91, PlayerList(pid).GetFGJ(1))
        Assert.Equal("Quill", PlayerList(pid).GetLastName)
        Assert.Equal("Isle Tech", TeamList(6).GetSchoolName)
        Assert.Equal(97, CoachList(3).GetRecruiting(1))
    End Sub

    <Fact>
    Public Sub M10_HtmlWebsite()
        Commish()
        Dim site = Path.Combine(Bin, "app/disk/saves/I10A/Website")
        ' The old website is removed, so the file checks below only pass for what this run writes.
        If Directory.Exists(site) Then Directory.Delete(site, True)
        ' One played game and one stat line of our own, so the schedule and stats writers have rows.
        Dim pid = TeamList(5).GetCurrentPlayers(1), vid = TeamList(6).GetCurrentPlayers(1)
        ' A game is added: team 5 beats team 6 71-60 with game number 99001. This gives the
        ' schedule writer a result and a link to Game99001.html.
        ScheduleList(1).Add(New EVVITO.clsSchedule With {.GameDate = 1, .GameNo = 99001, .Home = 5, .Visitor = 6, .HomeScore = 71, .VisitorScore = 60,
            .HomeHighPointsPlayer = pid, .HomeHighPoints = 22, .HomeHighAssistsPlayer = pid, .HomeHighAssists = 6, .HomeHighReboundsPlayer = pid, .HomeHighRebounds = 9,
            .VisitorHighPointsPlayer = vid, .VisitorHighPoints = 15, .VisitorHighAssistsPlayer = vid, .VisitorHighAssists = 4, .VisitorHighReboundsPlayer = vid, .VisitorHighRebounds = 7})
        With CurrentStatsList(pid)
            ' One game at 30 minutes, 8 of 15 shots and 22 points gives per-game values of 30.0,
            ' 8.0 and 15.0, as the stats page is checked for.
            .G = 1 : .GS = 1 : .Minutes = 30 : .MPG = 30 : .Points = 22 : .PPG = 22 : .FGA = 15 : .FGM = 8 : .Assists = 6
        End With
        Try
            ' Of the five switches, only b4 is set, and that run must write the website files
            ' checked below.
            Dim o = Run("call loadHTML {""b1"":false,""b2"":false,""b3"":false,""b4"":true,""b5"":false}")
            Assert.False(o.Contains("error"), o)
            ' A Website folder that is there but empty (left by an earlier run) is written into.
            Directory.Delete(site, True)
            Directory.CreateDirectory(site)
            o = Run("call loadHTML {""b1"":false,""b2"":false,""b3"":false,""b4"":true,""b5"":false}")
            Assert.False(o.Contains("error"), o)
        Finally
            ScheduleList(1).Delete("99001")
            CurrentStatsList(pid).G = 0
        End Try
        Dim abbr = TeamList(5).GetTeamAbbrev
        For Each f In {"_Roster", "_Ratings", "_Depth", "_Stats", "_Info", "_Schedule"}
            Assert.True(File.Exists(Path.Combine(site, abbr & f & ".html")), abbr & f)
        Next
        Assert.True(File.Exists(Path.Combine(site, "Polls.html")))
        Assert.True(File.Exists(Path.Combine(site, "Headlines.html")))
        ' Spaces in the conference abbreviation become underscores in the file name, so "A B"
        ' gives A_B_Standings.html.
        Assert.True(File.Exists(Path.Combine(site, ConferenceList(TeamList(5).ConferenceID).GetConfAbbrev.Replace(" ", "_") & "_Standings.html")))
        Dim sched = File.ReadAllText(Path.Combine(site, abbr & "_Schedule.html"))
        ' The added win shows as a green W 71-60 link, and the record reads 1-0.
        Assert.Contains("<a href=Game99001.html><div class='ui small label' style='color: white; background-color: #24B456'>W 71-60</div></a></td><td>1-0</td>", sched)
        Assert.Contains(PlayerList(pid).GetLastName & "</a> 22</td>", sched)
        Dim stats = File.ReadAllText(Path.Combine(site, abbr & "_Stats.html"))
        Assert.Contains(PlayerList(pid).UniquePID & ".html>", stats)
        Assert.True(File.Exists(Path.Combine(site, PlayerList(pid).UniquePID & ".html")))
        Assert.Contains("<td>1</td><td>1</td><td>30.0</td><td>8.0</td><td>15.0</td>", stats)
        ' Writing the site records the current day as the last HTML export.
        Assert.Equal(League.GameDate, League.LastHTML)
    End Sub

    <Fact>
    Public Sub M11_EditDefaultDatabase()
        Assert.Contains("page: dashboard", Built.Value)
        Dim dbPath = Path.Combine(Bin, "app/data/default.db")
        Dim keep = dbPath & ".i10"
        ' default.db is copied aside, and Finally puts it back even on failure, so its edits don't
        ' outlast the test.
        File.Copy(dbPath, keep, True)
        Try
            ' The main menu's Edit Database button, on an instance behind the licence check.
            Dim o = Run(Sub() Call New EVVITO.mainmenu().loadEditDB(g_webUI, Nothing))
            ' The colour picker is answered with Nothing, so the prime colour keeps its stored
            ' value. The city's apostrophe comes back escaped as &#39; in the input's value.
            Dialogs.Answer(Nothing, Sub() o &= Run("call loadSetupPage", "call loadEditTeam {""iTeam"":5}", "call loadEditPrimeColor",
                        "call loadSaveTeamEdit {""iTeam"":5,""sCity"":""Elm's City"",""sTeam"":""Owls"",""sAbbrev"":""ELMC""}",
                        "call loadEditTeam {""iTeam"":5}", "call loadEditConf {""iConf"":1}", "call loadSaveConfEdit {""iConf"":1,""sConf"":""Crest League"",""sConfAbbrev"":""Crest""}"))
            Assert.Contains("page: editdatabase", o)
            Assert.Contains("Elm's City Owls </div>", o)
            Assert.Contains("value='Elm&#39;s City'", o)
            Assert.Contains("Crest League </div>", o)
            ' The file itself is read to check what the editor wrote, column by column, against
            ' the expected names, image names, colour and conference name.
            Using con As New SQLiteConnection("Data Source=" & dbPath)
                con.Open()
                Using cmd As New SQLiteCommand("SELECT SchoolName, MascotName, Abbrev, LogoPath, CourtPath, HomeJersey, AwayJersey, AltJersey, PrimeColor, (SELECT ConfName FROM Conferences WHERE ConfID = 1) FROM Teams WHERE TeamID = 5", con)
                    Using r = cmd.ExecuteReader()
                        r.Read()
                        ' No image files here: the stored names are written back, never NULL.
                        Assert.Equal({"Elm's City", "Owls", "ELMC", "elcr.png", "elcr.jpg", "elcr_home.png", "elcr_away.png", "elcr_alt.png", "10155091", "Crest League"},
                                     Enumerable.Range(0, 10).Select(Function(i) CStr(r(i))).ToArray())
                    End Using
                End Using
            End Using
        Finally
            ' Pooled SQLite connections can keep the database file open, so they are released
            ' before the saved copy is written back over it.
            SQLiteConnection.ClearAllPools()
            File.Copy(keep, dbPath, True)
            File.Delete(keep)
        End Try
    End Sub
End Class
