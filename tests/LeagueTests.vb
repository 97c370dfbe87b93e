Imports System.IO
Imports System.Windows.Forms
Imports System.Data.SQLite
Imports ElectricUI
Imports EVVITO
Imports EVVITO.ModGlobals
Imports Xunit

''' <summary>
''' League creation, saves, loading and login, through the pages on the
''' host. One quick-start league (I4A) is built for the class and reused; the menu page itself is never
''' opened (its load runs the licence check): its functions are called on an instance, and calls that go
''' back to it use a host without page classes.
''' </summary>
Public Class LeagueTests
    ''' <summary>
    ''' Every path in the class is under the folder of the program assembly, so saves and settings
    ''' belong to the build under test.
    ''' </summary>
    Shared ReadOnly Bin As String = Path.GetDirectoryName(GetType(modfrmMain).Assembly.Location)
    Shared ReadOnly Saves As String = Path.Combine(Bin, "app", "disk", "saves")
    ''' <summary>
    ''' The Lazy value is the page output of building league I4A; it is created on first use and
    ''' then cached for the whole class.
    ''' </summary>
    Shared ReadOnly Built As New Lazy(Of String)(Function() Leagues.NewLeague("I4A"))

    ''' <summary>League I4A loaded and coach 1 logged in on the dashboard.</summary>
    Shared Sub InLeague()
        ' Forces the build if no test has yet caused it; the text is not needed here.
        Dim unused = Built.Value
        ' Other tests clear League or rename the save, so the league is reloaded only when it is
        ' missing or different.
        If League Is Nothing OrElse League.GetSaveName() <> "I4A" Then
            CleanStructure()
            LoadGameBinary(Path.Combine(Saves, "I4A.cbb"))
            ' Loads through the login page as user 1, the way the program does after opening a
            ' save.
            Run("go loadleague.html", "call loadPageItems", "call loadPassword {""user"":1}", "call loadContinue")
        End If
        ' Every test that calls this starts from the dashboard.
        Run("go dashboard.html")
    End Sub

    ''' <summary>Runs a (with its output captured) while answering the file dialog it opens with path.</summary>
    Shared Function WithDialog(path As String, a As Action) As String
        ' Dialogs.Answer gives path to the dialog that a opens, and Run collects what is printed
        ' meanwhile.
        Return Run(Sub() Dialogs.Answer(path, a))
    End Function

    Shared Function Scalar(db As String, sql As String) As Object
        ' Each call opens its own connection and disposes it, so nothing stays open on the file
        ' between calls.
        Using con As New SQLiteConnection("Data Source=" & db)
            con.Open()
            Using cmd As New SQLiteCommand(sql, con)
                ' ExecuteScalar gives the first column of the first row; SQLite integers come back
                ' as Long, hence the 1L and 3L in the assertions.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
    Shared Function LastSave() As String
        Return CStr(Scalar(Path.Combine(Bin, "app", "data", "gamesettings.db"), "SELECT LastSave FROM Settings"))
    End Function
    ''' <summary>Sets the main menu's last save in the settings of a program folder (this one's by default).</summary>
    Shared Sub SetLastSave(v As String, Optional folder As String = Nothing)
        ' With no folder given, If falls back to this build's folder.
        Using con As New SQLiteConnection("Data Source=" & Path.Combine(If(folder, Bin), "app", "data", "gamesettings.db"))
            con.Open()
            Using cmd As New SQLiteCommand("UPDATE Settings SET LastSave = @s", con)
                cmd.Parameters.AddWithValue("@s", v)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
    Shared Sub DropSave(name As String)
        ' Both the league folder and its backups are deleted if present, so a test starts without
        ' leftovers.
        For Each d In {Path.Combine(Saves, name), Path.Combine(Saves, "backups", name)}
            If Directory.Exists(d) Then Directory.Delete(d, True)
        Next
        ' File.Delete does not throw when the file is missing.
        File.Delete(Path.Combine(Saves, name & ".cbb"))
    End Sub

    <Fact>
    Public Sub B2_B4_B5_C5_QuickStartBuildsLeagueFilesAndLogsCoachIn()
        Dim t = Built.Value
        Assert.Contains("page: create3", t)
        Assert.Contains(" - Head Coach</td>", t)
        Assert.Contains("js: updateProgress(100, 'Done')", t)
        ' A solo league: no multiplayer, no denial, and user 1 logged in.
        Assert.Contains("return: {""MP"":false,""Deny"":false,""user"":1}", t)
        Assert.Contains("goto: html/dashboard.html", t)
        Assert.DoesNotContain("error", t)
        Assert.True(File.Exists(Path.Combine(Saves, "I4A.cbb")))
        Assert.True(File.Exists(Path.Combine(Saves, "I4A", "career.cbb")))
        Assert.True(File.Exists(Path.Combine(Saves, "I4A", "commish.coa")))
        ' The new coach's file holds exactly the three start-up mails.
        Assert.Equal(3L, Scalar(Path.Combine(Saves, "I4A", "Ann Lee.coa"), "SELECT COUNT(*) FROM Emails WHERE Type IN ('welcome','budget','schedule reminder')"))
        ' The career file has prestige rows for the first season.
        Assert.True(CLng(Scalar(Path.Combine(Saves, "I4A", "career.cbb"), "SELECT COUNT(*) FROM TeamPrestige WHERE Season = 2023")) > 0)
    End Sub

    <Fact>
    Public Sub B4_ChosenPhotoIsTheNewCoachsPhoto()
        Dim photo = Path.Combine(Bin, "app", "disk", "graphics", "coaches", "fac", "face17.jpg")
        ' An empty file is enough, since only its path is picked and stored.
        Directory.CreateDirectory(Path.GetDirectoryName(photo))
        File.WriteAllText(photo, "")
        ' A different abbreviation, so the coach is made without touching I4A.
        PageHost.Open("create.html", "call loadQuickStart {""s1"":""I4P""}", "call loadPageItems")
        Dim t = WithDialog(photo, Sub() g_webUI.Execute("call loadChangePhoto"))
        Run("call loadUpdateCoachItems {""iTotal"":300,""iAcad"":50}", "call loadShowJobs {""hconly"":true}", "call loadSavePlayer " & Leagues.CoachJson)
        Assert.Contains("html #imguser: <img src=disk://graphics/coaches/fac/face17.jpg>", t)
        ' The stored photo is relative to the coaches folder and belongs to the last coach added.
        Assert.Equal("fac/face17.jpg", CoachList.Item(CoachList.Count).GetCoachPhoto())
        File.Delete(photo)
    End Sub

    <Fact>
    Public Sub B2_B3_ExistingSaveNameIsRefused()
        Dim unused = Built.Value
        ' The taken abbreviation is entered twice: on quick start and again on the settings page.
        Dim t = PageHost.Open("create.html", "call loadQuickStart {""s1"":""I4A""}", "go create2.html", "call loadContinue {""st1"":""I4A""}")
        ' Split gives one more piece than there are matches: two refusals give three pieces.
        Assert.Equal(2, t.Split({"You already have a saved game with that abbreviation"}, StringSplitOptions.None).Length - 1)
        Assert.DoesNotContain("goto: create3.html", t)
        Assert.DoesNotContain("goto: html/create3.html", t)
    End Sub

    <Fact>
    Public Sub B1_ModesOpenLeagueSettingsAndCancelGoesToMenu()
        ' A host without page classes, so going to the main menu does not load it.
        Dim ui As New WebUI()   ' no page classes: the main menu is not loaded
        Dim c As New create
        Dim t = Run(Sub()
                        ' Each mode sets CV_Mode before going to the settings page.
                        c.loadSandbox(ui, Nothing) : Assert.Equal(1, CV_Mode)
                        c.loadUniverse(ui, Nothing) : Assert.Equal(3, CV_Mode)
                        c.loadChallenge(ui, Nothing) : Assert.Equal(0, CV_Mode)
                        Call New create2().loadCancel(ui, Nothing)
                    End Sub)
        ' One goto per mode, three in all.
        Assert.Equal(3, t.Split({"goto: create2.html"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("goto: html/mainmenu.html", t)
    End Sub

    <Fact>
    Public Sub B1_B3_B5_C5_MultiplayerCustomLeagueKeepsCommissionerPassword()
        DropSave("I4M")
        ' st1 is the save's abbreviation, i1 the first season and st2 the league name, all checked
        ' below.
        Dim settings = "{""st1"":""I4M"",""b0"":true,""b1"":false,""b2"":false,""b4"":false,""b7"":false,""b8"":true,""i1"":2030,""i2"":100,""i3"":1,""i4"":1,""i5"":1,""i6"":2," &
            """st2"":""Test League"",""st3"":""CBA"",""st4"":""AIT"",""st5"":""CHI"",""st6"":""WOL"",""st7"":""R16"",""st8"":""R8"",""st9"":""R4""}"
        ' The commissioner logs in first with a wrong password and then with the one set by
        ' loadMP.
        Dim t = PageHost.Open("create.html", "call loadMP {""s1"":""pw9""}", "call create2.loadContinue " & settings, "call loadPageItems",
            "call loadUpdateCoachItems {""iTotal"":300,""iAcad"":50}", "call loadShowJobs {""hconly"":true}", "call loadSavePlayer " & Leagues.CoachJson,
            "call loadBuildLeague", "call loadLeague", "call loadPageItems", "call loadPassword {""user"":0}", "call loadContinue {""password"":""pw""}", "call loadContinue {""password"":""pw9""}")
        Assert.Contains("page: create2", t)
        Assert.Contains("return: {""MP"":true}", t)
        Assert.Contains("Commissioner's Office", t)
        ' The password stays out of the page, and a wrong one is refused.
        Assert.Contains("html #userPW: <input type='hidden' name='userPassword' value =''>", t)
        Assert.Contains("That password is not correct!", t)
        ' Two pieces mean exactly one goto, given only for the right password.
        Assert.Equal(2, t.Split({"goto: html/commishoffice.html"}, StringSplitOptions.None).Length)
        ' The password is stored in the commissioner's file.
        Assert.Equal("pw9", Scalar(Path.Combine(Saves, "I4M", "commish.coa"), "SELECT Password FROM Commish"))
        Assert.Equal(2030, League.SeasonID)
        Assert.Equal("Test League", League.GetLeagueName())
        ' Removes the save so the next run can make it again.
        DropSave("I4M")
    End Sub

    <Fact>
    Public Sub C5_CommissionerLoginInSoloLeagueNeedsNoPassword()
        InLeague()
        Dim t = Run("go loadleague.html", "call loadPageItems", "call loadPassword {""user"":0}", "call loadContinue")
        Assert.Contains("html #userPW: <input type='hidden' name='userPassword' value =''>", t)
        Assert.Contains("goto: html/commishoffice.html", t)
        ' Logging in as commissioner loads no team.
        Assert.Equal(0, League.TeamLoaded)
        ' Logs coach 1 back in so later tests find the usual state.
        Run("go loadleague.html", "call loadPageItems", "call loadPassword {""user"":1}", "call loadContinue")
    End Sub

    <Fact>
    Public Sub C6_SaveBacksUpThenWritesLeague()
        InLeague()
        Dim bk = Path.Combine(Saves, "backups", "I4A")
        ' Deleting old backups first means the files found were made by this save.
        If Directory.Exists(bk) Then Directory.Delete(bk, True)
        Dim t = Run("call hamburger_helper.loadSaveGame")
        ' The returned path lies inside this build's folder.
        Assert.Contains("return: """ & Bin, t)
        For Each f In {"I4A.cbb", "career.cbb", "Ann Lee.coa", "commish.coa"}
            Assert.True(File.Exists(Path.Combine(bk, f)), f)
        Next
        Assert.True(IsSaved)
    End Sub

    <Fact>
    Public Sub C7_SaveAsCopiesLeagueUnderNewNameAndChecksTheName()
        InLeague()
        DropSave("I4B")
        ' Checks an empty name, a name with a slash and a free name, then saves under the free
        ' name.
        Dim t = Run("call inc_saveas.validate [""""]", "call inc_saveas.validate [""a/b""]", "call inc_saveas.validate [""I4B""]", "call inc_saveas.doSave [""I4B""]")
        Assert.Contains("""msg"":""Please enter a file name.""", t)
        Assert.Contains("""msg"":""Please enter a valid file name.""", t)
        Assert.Contains("return: {""ok"":true,""retry"":false,""msg"":""""}", t)
        ' The copy brings the league file, the league folder and a first backup.
        For Each f In {"I4B.cbb", "I4B/career.cbb", "I4B/Ann Lee.coa", "backups/I4B/I4B.cbb"}
            Assert.True(File.Exists(Path.Combine(Saves, f)), f)
        Next
        Assert.Equal("I4B", League.GetSaveName())
        ' The main menu's continue target now points at the copy.
        Assert.EndsWith("I4B.cbb", LastSave())
        ' An existing name asks before overwriting; closing the question means "no".
        t = WithDialog("", Sub() g_webUI.Execute("call inc_saveas.validate [""I4B""]"))
        Assert.Contains("""retry"":true,""msg"":""Please try another name.""", t)
        ' Points league and settings back at I4A so InLeague and the continue tests find it again.
        DropSave("I4B")
        League.SetSaveName("I4A")
        SetLastSave(Path.Combine(Saves, "I4A.cbb"))
    End Sub

    <Fact>
    Public Sub C1_LoadPicksASaveAndOpensLogin()
        InLeague()
        SetLastSave("")
        ' With no last save and no league, the only way in is through the dialog.
        League = Nothing
        Dim t = WithDialog(Path.Combine(Saves, "I4A.cbb"), Sub() Call New EVVITO.mainmenu().loadLoadGame(g_webUI, Nothing))
        Assert.Contains("goto: html/loadleague.html", t)
        Assert.Equal("I4A", League.GetSaveName())
        Assert.EndsWith("I4A.cbb", LastSave())
        ' Completes the login the load leads to.
        t = Run("call loadPageItems", "call loadPassword {""user"":1}", "call loadContinue")
        Assert.Contains("goto: html/dashboard.html", t)
    End Sub

    <Fact>
    Public Sub C1_AFileThatIsNoSaveDoesNotStopTheNextLoad()
        InLeague()
        SetLastSave("")
        League = Nothing
        ' A career file is not a league save, so the load reports an error.
        Dim t = WithDialog(Path.Combine(Saves, "I4A", "career.cbb"), Sub() Call New EVVITO.mainmenu().loadLoadGame(g_webUI, Nothing))
        Assert.Contains("error", t)
        ' The failed load leaves nothing behind that stops a proper load straight afterwards.
        t = WithDialog(Path.Combine(Saves, "I4A.cbb"), Sub() Call New EVVITO.mainmenu().loadLoadGame(g_webUI, Nothing))
        Assert.DoesNotContain("error", t)
        Assert.Contains("goto: html/loadleague.html", t)
        Assert.Equal("I4A", League.GetSaveName())
        Run("call loadPageItems", "call loadPassword {""user"":1}", "call loadContinue")
    End Sub

    <Fact>
    Public Sub C2_ContinueLoadsLastSaveOrStaysOnMenu()
        InLeague()
        SetLastSave(Path.Combine(Saves, "I4A.cbb"))
        League = Nothing
        ' Continue uses the last save from the settings, here I4A.
        Dim t = Run(Sub() Call New EVVITO.mainmenu().loadContinueGame(g_webUI, Nothing))
        Assert.Contains("goto: html/loadleague.html", t)
        Assert.Equal("I4A", League.GetSaveName())
        Run("call loadPageItems", "call loadPassword {""user"":1}", "call loadContinue")
        ' A missing file keeps the player on the main menu.
        SetLastSave(Path.Combine(Saves, "gone.cbb"))
        ' A plain host, so going to the menu does not load its page class.
        t = Run(Sub() Call New EVVITO.mainmenu().loadContinueGame(New WebUI(), Nothing))
        Assert.Contains("goto: html/mainmenu.html", t)
        SetLastSave(Path.Combine(Saves, "I4A.cbb"))
    End Sub

    <Fact>
    Public Sub C4_RestoreCopiesTheBackupBack()
        InLeague()
        ' Notes written after a save reach the files with the next save, which backs up the one before.
        Run("call sidemenu.loadSaveNotes {""s1"":""after the backup""}", "call hamburger_helper.loadSaveGame")
        Dim coa = Path.Combine(Saves, "I4A", "Ann Lee.coa")
        Dim notes = "SELECT COUNT(*) FROM CoachNotes WHERE Notes = 'after the backup'"
        Assert.Equal(1L, Scalar(coa, notes))
        Dim career = Path.Combine(Saves, "I4A", "career.cbb")
        Using con As New SQLiteConnection("Data Source=" & career)
            con.Open()
            ' Emptying TeamPrestige in the live file damages it on purpose; only the restore can
            ' bring the rows back.
            Call New SQLiteCommand("DELETE FROM TeamPrestige", con).ExecuteNonQuery()
        End Using
        Dim bk = Path.Combine(Saves, "backups", "I4A")
        ' Picking the career file is refused with a message.
        Dim t = WithDialog(Path.Combine(bk, "career.cbb"), Sub() Call New EVVITO.mainmenu().loadRestore(g_webUI, Nothing))
        Assert.Contains("Do not select the career.cbb file", t)
        t = WithDialog(Path.Combine(bk, "I4A.cbb"), Sub() Call New EVVITO.mainmenu().loadRestore(g_webUI, Nothing))
        Assert.Contains("js: _e.include.msgbox2Toast('Backup Restored')", t)
        ' Prestige rows are back and the notes are gone, since the backup comes from before they
        ' were saved.
        Assert.True(CLng(Scalar(career, "SELECT COUNT(*) FROM TeamPrestige")) > 0)
        Assert.Equal(0L, Scalar(coa, notes))
    End Sub

    ''' <summary>Writes a one-team 2023 league save (coach Bo Cole heads team 1) from the 2023 records, in the order
    ''' the 2023 reader takes them, with its league folder (career.cbb and the coach's .coa).</summary>
    Shared Function Write2023Save(dir As String) As String
        Dim file = Path.Combine(dir, "I4OLD.cbb")
        Directory.CreateDirectory(Path.Combine(dir, "I4OLD"))
        ' The program's own template databases become the league's career file and the coach's
        ' file, named after the coach.
        IO.File.Copy(Path.Combine(Bin, "app", "data", "career.db"), Path.Combine(dir, "I4OLD", "career.cbb"), True)
        IO.File.Copy(Path.Combine(Bin, "app", "data", "user.db"), Path.Combine(dir, "I4OLD", "Bo Cole.coa"), True)
        ' One coach, one team and one conference, matching the single record of each written
        ' below.
        Dim cfg As New modUserTypes23.Config23_Input With {.iCoaches = 1, .iTeams = 1, .iConferences = 1}
        Dim co As New modUserTypes23.Coach23_Input
        ' Each record's Initialize is called before any field is set.
        co.Initialize()
        co.CoachID = 1 : co.UniqueCID = 1 : co.TeamID = 1 : co.Level = 1 : co.IsHuman = True : co.FirstName = "Bo" : co.LastName = "Cole"
        co.CoachPassword = "" : co.CoachPhoto = "default.png" : co.CoachStyle = 1 : co.CoachAge = 45
        Dim tm As New modUserTypes23.Team23_Input
        tm.Initialize()
        ' CoachID(1) = 1 ties the team's first coach slot to coach 1.
        tm.TeamID = 1 : tm.SchoolName = "Oldtown" : tm.MascotName = "Owls" : tm.TeamAbbrev = "OLD" : tm.HumanOwned = True : tm.CoachID(1) = 1 : tm.RPI = 0.0
        Dim cf As New modUserTypes23.Conference23_Input
        cf.Initialize()
        cf.ConferenceID = 1 : cf.NumTeams = 1 : cf.NumDiv = 1 : cf.ConfName = "Old Conference" : cf.ConfAbbrev = "OC" : cf.Teams(1) = 1
        Dim ts As New modUserTypes23.TeamStat23_Input
        ts.Initialize()
        ts.TeamID = 1
        Dim lg As New modUserTypes23.League23_Input
        lg.Initialize()
        lg.LeagueName = "Old League" : lg.SaveName = "I4OLD" : lg.SeasonID = 2023 : lg.GameDate = 1 : lg.NumTeams = 1 : lg.TotalCIDs = 1
        Dim rec As New modUserTypes23.TeamRecord23_Input
        rec.Initialize()
        ' Records go out one after another in write order, so that order must match the reader's.
        FileOpen(1, file, OpenMode.Binary, OpenAccess.Write)
        FilePut(1, cfg) : FilePut(1, co) : FilePut(1, tm) : FilePut(1, cf) : FilePut(1, ts)
        ' Writes 142 Integer zeros, four bytes each, between the team stats and the league record.
        For i = 1 To 142
            FilePut(1, 0)
        Next
        FilePut(1, lg)
        ' The same empty record is written 270 times, filling all three groups.
        For i = 1 To 270   ' team, conference and league records: 3 x 90
            FilePut(1, rec)
        Next
        ' Closing the file completes it before the import reads it.
        FileClose(1)
        Return file
    End Function

    <Fact>
    Public Sub C3_ImportOf2023SaveMakesNewLeagueAndLogsIn()
        DropSave("I4OLD")
        ' A fresh temp folder per run keeps runs apart.
        Dim dir = Path.Combine(Path.GetTempPath(), "i4old-" & Guid.NewGuid().ToString("N"))
        Dim old = Write2023Save(dir)
        ' The import starts from the create page.
        PageHost.Open("create.html")
        Dim t = WithDialog(old, Sub() Call New EVVITO.mainmenu().loadImport(g_webUI, Nothing))
        Assert.Contains("goto: loadleague.html", t)
        ' Stays set until the first login after the import.
        Assert.True(JustImported)
        For Each f In {"I4OLD.cbb", "I4OLD/career.cbb", "I4OLD/Bo Cole.coa"}
            Assert.True(File.Exists(Path.Combine(Saves, f)), f)
        Next
        t = Run("call loadPageItems", "call loadPassword {""user"":1}", "call loadContinue")
        ' The imported coach appears as user 1 in the login list.
        Assert.Contains("html #ddselectuser: <div Class='item' data-value= 1>Bo Cole</div>", t)
        Assert.Contains("goto: html/dashboard.html", t)
        Assert.False(JustImported)
        Assert.Equal("Old League", League.GetLeagueName())
        Directory.Delete(dir, True)
        DropSave("I4OLD")
    End Sub

    <Fact>
    Public Sub C8_LeaveLeagueFreesItAndGoesToMenu()
        InLeague()
        ' A plain host, so leaving the league does not load the main menu.
        Dim t = Run(Sub() Call New hamburger_helper().loadExitLeague(New WebUI(), Nothing))
        Assert.Contains("goto: html/mainmenu.html", t)
        Assert.Null(League)
        Assert.Null(g_gameDB)
        ' Leaving clears the league, its database and the loaded user.
        Assert.Equal(0, UserLoaded)
    End Sub

    <Fact>
    Public Sub A4_ExitGameCancelKeepsLeagueConfirmEndsProgram()
        InLeague()
        ' Cancelling the exit keeps the league loaded.
        Run("call inc_common.loadNoExitGame")
        Assert.NotNull(League)
        ' Typed into the host's loop as the start reads them: the confirmed exit ends it (Application.Exit).
        Dim t = Run(Sub() g_webUI.Run(New StringReader("call inc_common.loadExitGame" & vbLf & "go office.html")))
        Assert.Contains("exit: Application.Exit", t)
        ' The host never reaches the second line, since the confirmed exit ends its loop first.
        Assert.DoesNotContain("> go office.html", t)
        Assert.Null(League)
    End Sub

    <Fact>
    Public Sub A5_SoundSwitchIsStoredInSettings()
        InLeague()
        Dim gs = Path.Combine(Bin, "app", "data", "gamesettings.db")
        Run("call hamburger_helper.loadSoundOff")
        ' The switch is written to the settings file and to g_iSound together.
        Assert.False(CBool(Scalar(gs, "SELECT AppSounds FROM Settings")))
        Assert.Equal(0, g_iSound)
        Run("call hamburger_helper.loadSoundOn")
        Assert.True(CBool(Scalar(gs, "SELECT AppSounds FROM Settings")))
        Assert.Equal(1, g_iSound)
    End Sub

    <Fact>
    Public Sub A6_HelpAndCreditsPagesOpen()
        InLeague()
        Dim t = Run("go help.html", "call loadHelp {""i"":0}", "go credits.html")
        Assert.Contains("center: Draft Day Sports: College Basketball 2024", t)
        Assert.Contains("background: app://backgrounds/credits.png", t)
        Assert.DoesNotContain("error", t)
    End Sub

    <Fact>
    Public Sub A2_LicenceKeyManagementStartsTheWizard()
        ' A plain host, so only the wizard's missing file is reported.
        Dim t = Run(Sub() Call New EVVITO.mainmenu().loadLicense(New WebUI(), Nothing))
        Assert.Contains("QlmLicenseWizard.exe is not on this machine", t)
    End Sub
End Class
