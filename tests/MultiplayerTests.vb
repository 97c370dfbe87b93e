Imports System.Diagnostics
Imports System.IO
Imports System.Net.Sockets
Imports EVVITO.ModGlobals
Imports Xunit

''' <summary>
''' A multiplayer league "I11A": the commissioner runs in this test's bin folder, the owner (coach 1, Ann Lee,
''' team 5) in a copy of it, whose EVVITO.exe is loaded beside this one, so its My.Application.Info.DirectoryPath is the copy.
''' Both talk to a real FTP server (Debian's pyftpdlib) on 127.0.0.1, started here and stopped at the end.
''' Each step runs once, when a test first needs it, in the order the league runs them.
''' </summary>
Public Class MpLeague
    Implements IDisposable
    Public Const User As String = "u11", Pass As String = "p11"
    ''' <summary>
    ''' Both are handed to pyftpdlib as its only account and reused by FtpDetails, so a command
    ''' built with Pass is accepted by the server and any other password is refused.
    ''' </summary>
    Public ReadOnly FtpRoot As String = Path.Combine(Path.GetTempPath(), "i11-ftp-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly OwnerDir As String = Path.Combine(Path.GetTempPath(), "i11-owner-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The folder of the EVVITO assembly loaded into the test process. The commissioner's saves and
    ''' Multiplayer folders sit under it, and CopyBin copies it to make the owner's folder.
    ''' </summary>
    Public ReadOnly Bin As String = Path.GetDirectoryName(GetType(EVVITO.modfrmMain).Assembly.Location)
    Public Port As Integer
    Private server As Process
    Public Owner As OwnerSide
    ''' <summary>N1 then N2: the commissioner sets the FTP details and password, saves, uploads the league.</summary>
    Public ReadOnly Uploaded As New Lazy(Of String)(AddressOf CommishUploads)
    ''' <summary>N5 in the owner's copy: fetch the latest league, then log in as coach 1.</summary>
    Public ReadOnly Fetched As New Lazy(Of String)(AddressOf OwnerFetches)
    ''' <summary>N7 then N6 in the owner's copy: submit the budget, upload roster and coach file.</summary>
    Public ReadOnly Submitted As New Lazy(Of String)(AddressOf OwnerSubmits)
    ''' <summary>N3 then N4 by the commissioner: download the owners' files and import them.</summary>
    Public ReadOnly Imported As New Lazy(Of String)(AddressOf CommishImports)

    Public Sub New()
        Dim l As New TcpListener(Net.IPAddress.Loopback, 0)
        ' Binding to port 0 makes the OS pick a free port. Stopping the listener releases that
        ' port so pyftpdlib can bind it next.
        l.Start() : Port = CType(l.LocalEndpoint, Net.IPEndPoint).Port : l.Stop()
        ' The league folder and its Owner subfolder exist on the server before either side
        ' connects.
        Directory.CreateDirectory(Path.Combine(FtpRoot, "LeagueFiles", "I11A", "Owner"))
        ' -w allows uploads, deletes and renames. -d serves FtpRoot, and -u/-P define the single
        ' login.
        server = Process.Start(New ProcessStartInfo("/usr/bin/python3",
            $"-m pyftpdlib -i 127.0.0.1 -p {Port} -w -d ""{FtpRoot}"" -u {User} -P {Pass}") With {.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
        ' Reading both redirected streams asynchronously keeps the pipes drained, so the server
        ' never blocks writing its log.
        server.BeginErrorReadLine() : server.BeginOutputReadLine()
        ' Polls up to 100 times, 100 ms apart (about 10 s), until a TCP connect succeeds. If the
        ' server never listens, the loop simply ends and later FTP steps fail instead.
        For i = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        ' The commissioner's league, made through the creation pages as a multiplayer league.
        Dim saves = Path.Combine(Bin, "app", "disk", "saves")
        ' Removes an I11A league left in the shared bin folder by an earlier run, so the creation
        ' pages build it fresh. File.Delete on a missing file does nothing.
        If Directory.Exists(Path.Combine(saves, "I11A")) Then Directory.Delete(Path.Combine(saves, "I11A"), True)
        File.Delete(Path.Combine(saves, "I11A.cbb"))
        If Directory.Exists(Path.Combine(Bin, "app", "disk", "Multiplayer", "I11A")) Then Directory.Delete(Path.Combine(Bin, "app", "disk", "Multiplayer", "I11A"), True)
        ' Open starts the host as the program does, then runs the creation commands. The last
        ' command logs in as user 0 with the password given to loadMP, which N1 then changes to
        ' newpw.
        PageHost.Open("create.html", "call loadMP {""s1"":""cpw""}",
            "call loadContinue {""st1"":""I11A"",""b0"":true,""b1"":false,""b2"":false,""b4"":false,""b7"":false,""b8"":true,""i1"":2023,""i2"":100,""i3"":1,""i4"":1,""i5"":4,""i6"":1,""st2"":""Lg"",""st3"":""CBA"",""st4"":""A"",""st5"":""B"",""st6"":""C"",""st7"":""16"",""st8"":""8"",""st9"":""4""}",
            "call loadPageItems", "call loadUpdateCoachItems {""iTotal"":300,""iAcad"":50}", "call loadShowJobs {""hconly"":true}",
            "call loadSavePlayer " & Leagues.CoachJson, "call loadBuildLeague", "call loadLeague",
            "call loadPageItems", "call loadPassword {""user"":0}", "call loadContinue {""password"":""cpw""}")
        ' The owner's copy of the program folder holds no league yet.
        CopyBin(Bin, OwnerDir)
        ' Built only after the copy exists, so the owner's EVVITO.exe and its databases come from
        ' the copy.
        Owner = New OwnerSide(OwnerDir)
    End Sub

    ''' <summary>Copies the program folder without its saved leagues.</summary>
    Private Sub CopyBin(from As String, target As String)
        Directory.CreateDirectory(target)
        For Each f In Directory.GetFiles(from)
            ' File.Copy does not overwrite, so the target must be new. OwnerDir is new because its
            ' name contains a GUID.
            File.Copy(f, Path.Combine(target, Path.GetFileName(f)))
        Next
        For Each d In Directory.GetDirectories(from)
            ' Only the bin's own app/disk/saves folder is compared, as a full path. That folder is
            ' replaced by an empty saves folder at the same place in the copy, so the owner starts
            ' without the commissioner's leagues.
            If d = Path.Combine(Bin, "app", "disk", "saves") Then Directory.CreateDirectory(Path.Combine(target, "saves")) Else CopyBin(d, Path.Combine(target, Path.GetFileName(d)))
        Next
    End Sub

    Public Function FtpDetails(commishPw As String, ftpPw As String) As String
        Return "call loadUpdateFTP {""s1"":""" & commishPw & """,""s2"":""127.0.0.1:" & Port & """,""s3"":""" & User & """,""s4"":""" & ftpPw & """,""s5"":""LeagueFiles""}"
    End Function

    Private Function CommishUploads() As String
        Dim out = PageHost.Run(FtpDetails("newpw", Pass))
        ' Saves the league after the new details and before the upload.
        autoSave()
        Return out & PageHost.Run("call loadUpload")
    End Function

    Private Function OwnerFetches() As String
        ' Forcing Uploaded guarantees the commissioner has uploaded first. Its value is not
        ' needed.
        Dim u = Uploaded.Value
        ' The owner's first copy of the league, as sent by the commissioner.
        File.Copy(Path.Combine(FtpRoot, "LeagueFiles", "I11A", "I11A.cbb"), Path.Combine(OwnerDir, "app", "disk", "saves", "I11A.cbb"))
        Return Owner.FetchLatest(Path.Combine(OwnerDir, "app", "disk", "saves", "I11A.cbb"))
    End Function

    Private Function OwnerSubmits() As String
        Dim f = Fetched.Value
        ' Top() is evaluated before Owner.Run starts and reads TeamList from the commissioner's
        ' globals. The owner logs in as coach 1, sets training to 12340, advances (which uploads
        ' the budget), uploads roster and coach files, then applies for a job. The FTP listing is
        ' appended after a marker so tests can search only that part.
        Return Owner.Run("call loadPageItems", "call loadPassword {""user"":1}", "call loadContinue",
                         "go budgeting.html", "call loadUpdateTrain {""i1"":12340}", "call loadAdvance",
                         "go office.html", "call loadUploadMP",
                         "go jobsearch.html", "call loadApply {""iTeamChosen"":" & Top() & ",""iLevelChosen"":1,""keepstrat"":false}") & "-- on ftp: " & Listing(Path.Combine(FtpRoot, "LeagueFiles", "I11A"))
    End Function

    ''' <summary>The team of highest prestige, whose job the owner applies for.</summary>
    Private Function Top() As Integer
        ' Starts at team 1 and replaces it only on a strictly larger sum, so ties keep the lowest
        ' index. For example, sums 10, 15, 15 give team 2.
        Dim t = 1
        For i = 1 To TeamList.Count
            If TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige > TeamList.Item(t).CurrentPrestige + TeamList.Item(t).HistoricalPrestige Then t = i
        Next
        Return t
    End Function

    Private Function CommishImports() As String
        ' Runs the owner's submission first, so there is something to download.
        Dim s = Submitted.Value
        Dim mp = Path.Combine(Bin, "app", "disk", "Multiplayer", "I11A")
        ' Lists the local folder after the download and the server folder as well. N3 expects
        ' Budget5.bdg copied here and removed from the server.
        Dim out = PageHost.Run("call loadDownload") & "-- downloaded: " & Listing(mp) & vbLf & "-- on ftp: " & Listing(Path.Combine(FtpRoot, "LeagueFiles", "I11A")) & vbLf
        ' Team 5 is the owner's team, so its FacTrainSpend shows whether the owner's 12340 reached
        ' the commissioner's globals.
        Return out & PageHost.Run("call loadImportFiles") & "-- train: " & TeamList.Item(5).FacTrainSpend & vbLf & "-- left: " & Listing(mp)
    End Function

    ''' <summary>The files in dir and its subfolders, relative, sorted, comma separated.</summary>
    Public Shared Function Listing(dir As String) As String
        ' Cutting dir.Length + 1 characters drops the folder and its separator, so subfolder files
        ' read like "Owner/<coach>.coa". Ordinal sorting keeps the order independent of culture,
        ' for example Budget5.bdg before HeadCoach1.hco. A missing dir makes GetFiles throw.
        Return String.Join(",", Directory.GetFiles(dir, "*", SearchOption.AllDirectories).Select(Function(p) p.Substring(dir.Length + 1)).OrderBy(Function(p) p, StringComparer.Ordinal))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Waiting for exit lets the server release its files before the folders are deleted.
        If Not server.HasExited Then server.Kill()
        server.WaitForExit()
        Directory.Delete(FtpRoot, True)
        Directory.Delete(OwnerDir, True)
    End Sub
End Class

''' <summary>The owner's run of the program: the EVVITO.exe of the owner's copy of the program folder, loaded
''' beside this one (its own globals, its own DirectoryPath) with its own host, driven in turn with the commissioner's.</summary>
Public Class OwnerSide
    Private ReadOnly asm As Reflection.Assembly
    Public ReadOnly Ui As ElectricUI.WebUI

    ''' <summary>Starts as PageHost does: limits, host, the two databases, the US names.</summary>
    Public Sub New(folder As String)
        asm = Reflection.Assembly.LoadFile(Path.Combine(folder, "EVVITO.exe"))
        ' The copy's types are distinct from the EVVITO types compiled into the tests, so its
        ' globals are reached only through reflection.
        Dim glob = asm.GetType("EVVITO.ModGlobals")
        Ui = New ElectricUI.WebUI(asm)
        ' Same steps in the same order as PageHost.Open, but against the copy's globals and with
        ' database paths built from its folder.
        glob.GetMethod("LoadLimits").Invoke(Nothing, Nothing)
        glob.GetProperty("g_webUI").SetValue(Nothing, Ui)
        glob.GetField("g_defaultDB").SetValue(Nothing, New ElectricUI.Au.DataAccess.SQLite(folder & "/app/data/default.db", True, False))
        glob.GetField("g_playercreationDB").SetValue(Nothing, New ElectricUI.Au.DataAccess.SQLite(folder & "/app/data/playercreation.db", True, False))
        glob.GetMethod("GetUSDatabaseInfo").Invoke(Nothing, Nothing)
    End Sub

    Public Function Run(ParamArray commands() As String) As String
        ' Wrapping the commands in one Action lets PageHost.Run capture the console output. Each
        ' command runs on the owner's Ui, whereas passing the strings directly would send them to
        ' the commissioner's g_webUI.
        Return PageHost.Run(Sub() Array.ForEach(commands, AddressOf Ui.Execute))
    End Function

    ''' <summary>The main menu's "update multiplayer league": its file dialog is answered with cbb.</summary>
    Public Function FetchLatest(cbb As String) As String
        Return PageHost.Run(Sub()
                                ' m is Object, so loadUpdateMP is bound late on the owner's
                                ' mainmenu type. Dialogs.Answer receives cbb together with the
                                ' call that opens the file dialog.
                                Dim m As Object = Activator.CreateInstance(asm.GetType("EVVITO.mainmenu"))
                                Dialogs.Answer(cbb, Sub() m.loadUpdateMP(Ui, Nothing))
                            End Sub)
    End Function

End Class

Public Class MultiplayerTests
    Implements IClassFixture(Of MpLeague)
    Private ReadOnly lg As MpLeague

    Public Sub New(f As MpLeague)
        lg = f
    End Sub

    Private Function Remote(ParamArray parts() As String) As String
        ' For example, Remote("Owner") gives FtpRoot/LeagueFiles/I11A/Owner.
        Return Path.Combine({lg.FtpRoot, "LeagueFiles", "I11A"}.Concat(parts).ToArray())
    End Function

    <Fact>
    Public Sub N1_CommissionerSetsFtpDetailsAndPassword()
        Assert.Contains("> call loadUpdateFTP", lg.Uploaded.Value)
        ' Reads the commissioner's database directly, to confirm the password entered through the
        ' page was stored.
        Assert.Equal("newpw", g_commishDB.loadDataListSQL("SELECT Password FROM Commish")(0)("Password"))
        Assert.Equal("127.0.0.1:" & lg.Port, League.GetFTPSite)
        Assert.Equal(MpLeague.User, League.GetFTPUser)
        Assert.Equal("LeagueFiles", League.GetFTPPath)
    End Sub

    <Fact>
    Public Sub N2_CommissionerUploadsLeagueCareerAndCoachFiles()
        Assert.DoesNotContain("error", lg.Uploaded.Value)
        Dim remote = Path.Combine(lg.FtpRoot, "LeagueFiles", "I11A")
        Assert.True(File.Exists(Path.Combine(remote, "I11A.cbb")))
        Assert.True(File.Exists(Path.Combine(remote, "career.cbb")))
        Assert.True(File.Exists(Path.Combine(remote, "Owner", "Ann Lee.coa")))
    End Sub

    <Fact>
    Public Sub N5_OwnerFetchesLatestLeagueAndLogsIn()
        Dim out = lg.Fetched.Value
        Assert.Contains("msgbox4Toast('Your files are downloading", out)
        Assert.Contains("page: loadleague", out)
        Dim saves = Path.Combine(lg.OwnerDir, "app", "disk", "saves", "I11A")
        Assert.True(File.Exists(Path.Combine(saves, "career.cbb")))
        Assert.True(File.Exists(Path.Combine(saves, "Ann Lee.coa")))
        ' Also forces the owner's submission, whose first login must land on the dashboard.
        Assert.Contains("page: dashboard", lg.Submitted.Value)
    End Sub

    <Fact>
    Public Sub N7_OwnerSubmitsBudgetToFtp()
        Dim out = lg.Submitted.Value
        ' Normalizing line endings lets the expected text match whatever newline the console
        ' writes. The upload toast must come directly after loadAdvance.
        Assert.Contains("> call loadAdvance" & vbLf & "js: _e.include.msgbox2Toast('Your file has successfully been uploaded!')", out.Replace(vbCrLf, vbLf))
        ' Searching only after the marker keeps page output from matching the listing check.
        Assert.Contains("Budget5.bdg", out.Substring(out.IndexOf("-- on ftp:")))
        ' After a successful upload, the budget file must not remain in the owner's local folder.
        Assert.False(File.Exists(Path.Combine(lg.OwnerDir, "app", "disk", "Multiplayer", "I11A", "Budget5.bdg")))
    End Sub

    <Fact>
    Public Sub N6_OwnerUploadsRosterAndCoachFile()
        Dim out = lg.Submitted.Value
        Assert.Contains("> call loadUploadMP" & vbLf & "js: _e.include.msgbox2Toast('Your file has successfully been uploaded!')", out.Replace(vbCrLf, vbLf))
        Dim listed = out.Substring(out.IndexOf("-- on ftp:"))
        Assert.Contains("Team5.tem", listed)
        Assert.Contains("Owner/Ann Lee.coa", listed)
        Assert.Contains("HeadCoach1.hco", listed)
    End Sub

    <Fact>
    Public Sub N3_CommissionerDownloadsOwnersFiles()
        Dim out = lg.Imported.Value
        Assert.Contains("return: {""ok"":true}", out)
        Assert.Contains("-- downloaded: Budget5.bdg,HeadCoach1.hco,Team5.tem" & vbLf, out)
        ' The download removes the budget from the server.
        Assert.DoesNotContain("Budget5.bdg", out.Substring(out.IndexOf("-- on ftp:")))
    End Sub

    <Fact>
    Public Sub N4_CommissionerImportsOwnersFiles()
        Dim out = lg.Imported.Value
        Assert.DoesNotContain("invalid", out)
        Assert.EndsWith("-- left: HeadCoach1.hco", out) ' read by the hiring run, not here
        ' Trailing vbLf stops a longer number such as 123400 from matching.
        Assert.Contains("-- train: 12340" & vbLf, out)
    End Sub

    <Fact>
    Public Sub WrongFtpPasswordUploadsNothing()
        ' Needs the league uploaded first. The last FtpDetails restores the right password, so
        ' later tests can still reach the server.
        Dim u = lg.Uploaded.Value
        Dim out = Run(lg.FtpDetails("newpw", "wrong"), "call loadUpload", lg.FtpDetails("newpw", MpLeague.Pass))
        Assert.Contains("error: System.Net.WebException", out)
    End Sub

    <Fact>
    Public Sub OfflineExchangeThroughMultiplayerFolder()
        Dim u = lg.Uploaded.Value
        ' With the site set to "none", files go through the local Multiplayer folder. The
        ' commissioner's host plays both sides: it logs in as coach 1 to submit, then as 0 to
        ' download (answering ok false) and import. The real FTP details are restored at the end.
        Dim out = Run(lg.FtpDetails("newpw", MpLeague.Pass).Replace("127.0.0.1:" & lg.Port, "none"),
                      "call sidemenu.loadLogin {""i1"":1}", "go budgeting.html", "call loadUpdateTrain {""i1"":777}", "call loadAdvance",
                      "go office.html", "call loadUploadMP", "call sidemenu.loadLogin {""i1"":0}", "call loadDownload", "call loadImportFiles",
                      lg.FtpDetails("newpw", MpLeague.Pass))
        Assert.Contains("Your team multiplayer file has been saved here: ", out)
        Assert.Contains("be sure to send the commissioner the .coa file", out)
        Assert.Contains("return: {""ok"":false}", out)
        ' The budget reached team 5 with no FTP involved.
        Assert.Equal(777, TeamList.Item(5).FacTrainSpend)
    End Sub

    <Fact>
    Public Sub YearEndTasksAndBoardRequestAreSettledByCommissioner()
        Dim u = lg.Uploaded.Value
        Dim mp = Path.Combine(lg.Bin, "app", "disk", "Multiplayer", "I11A")
        Dim out = Run(lg.FtpDetails("newpw", MpLeague.Pass).Replace("127.0.0.1:" & lg.Port, "none"),
                      "call sidemenu.loadLogin {""i1"":1}", "go yearendtasks.html", "call returnItems", "call loadUpdatePitch {""iSpot"":1,""iVal"":2}",
                      "call loadBoard1", "call loadAdvance", "call sidemenu.loadLogin {""i1"":0}")
        ' Taken before the commissioner's advance, so it records what the owner left.
        Dim sent = MpLeague.Listing(mp)
        Dim d = League.GameDate
        ' GameDate is set for this one advance and restored right after, so other tests see the
        ' original date.
        League.GameDate = 358
        out &= Run("call sidemenu.loadAdvance", lg.FtpDetails("newpw", MpLeague.Pass))
        League.GameDate = d
        Assert.DoesNotContain("error", out)
        Assert.Contains("Board5.brq", sent)
        Assert.Contains("Tasks5.tsk", sent)
        ' The advance must consume both files.
        Assert.False(File.Exists(Path.Combine(mp, "Tasks5.tsk")) Or File.Exists(Path.Combine(mp, "Board5.brq")))
        ' Coach 1's mailbox shows the pitch and board request were settled.
        Assert.NotEmpty(g_ownerDB(1).loadDataListSQL("SELECT Subject FROM Emails WHERE Type = 'endpitchresult'"))
        Assert.NotEmpty(g_ownerDB(1).loadDataListSQL("SELECT Subject FROM Emails WHERE Message LIKE '%request for facility upgrades%'"))
    End Sub

    <Fact>
    Public Sub N5_LeagueNotMultiplayerIsRefused()
        Dim s = lg.Submitted.Value
        ' The owner builds an ordinary quick-start league in its own copy.
        lg.Owner.Run("go create.html", "call loadQuickStart {""s1"":""I11B""}", "call loadPageItems", "call loadUpdateCoachItems {""iTotal"":300,""iAcad"":50}",
                     "call loadShowJobs {""hconly"":true}", "call loadSavePlayer " & Leagues.CoachJson, "call loadBuildLeague")
        Dim out = lg.Owner.FetchLatest(Path.Combine(lg.OwnerDir, "app", "disk", "saves", "I11B.cbb"))
        Assert.Contains("msgboxToast('This is not a multiplayer league')", out)
        Assert.DoesNotContain("loadleague", out)
    End Sub

    <Fact>
    Public Sub HeadCoachApplicationIsReadByCommissioner()
        Dim s = lg.Imported.Value
        ' Runs on the commissioner's host after the import. Opening the commissioner office reads
        ' HeadCoach1.hco and answers the application by email.
        Dim out = Run("go jobsearch.html", "call loadApply {""iTeamChosen"":0,""iLevelChosen"":0,""keepstrat"":false}", "go commishoffice.html")
        Assert.DoesNotContain("error", out)
        Assert.False(File.Exists(Path.Combine(lg.Bin, "app", "disk", "Multiplayer", "I11A", "HeadCoach1.hco")))
        Assert.NotEmpty(g_ownerDB(1).loadDataListSQL("SELECT Subject FROM Emails WHERE Type IN ('jobrejection', 'jobaccept')"))
    End Sub
End Class
