' Runs the second step of new-league setup. It lets the user pick an optional custom roster
' database and a league logo. On continue it loads teams, conferences, injuries and, for a custom
' file, coaches from SQLite into global lists, then fills a new global League from the form values
' and moves to create3. Two values carry state between calls: sLogo holds the chosen logo, and
' CV_RosterSource holds the picked database path. loadCustomFile must run before continuing
' without the default database. InitializeAssn runs before League is built, so team and coach
' counts come from the lists it just loaded.
Imports ElectricUI
Imports System.Data.SqlTypes
Imports System.IO

''' <summary>
''' Implementing ICustomPageBackground is what obliges the class to supply GetBackgroundURL, which
''' gives this page its own background image.
''' </summary>
Public Class create2
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Logo file name only, with no directory. OnLoadEnd sets the default, loadChangeLogo replaces
    ''' it, and loadContinue hands it to League.SetLeagueLogoPath.
    ''' </summary>
    Private sLogo As String

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        'this is one of those pages that allows you to fill in a center window using dynamic html if you choose.
        'if you declare a center window region (i.e. in your html a div with an id = "centerwindowregion" then you can
        'use the convenience method webui.setCenterWindowRegion(String html) to set the inner html of that div.

        'alternatively, you can put this hook in any page you wish  to load background images and other custom background stuff.

        sLogo = "DDSCB.png"

        ' A single space replaces whatever inner html the center window region had, leaving it
        ' visually empty.
        webui.setCenterWindowRegion(" ")
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub

    ''' <summary>
    ''' The ByRef cancel flag is left untouched, so whether the page unloads depends only on the
    ''' value the caller passed in.
    ''' </summary>
    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)


    End Sub

    Public Overrides Function GetBackgroundURL() As String
        Return "app://backgrounds/createbg.png"

    End Function

    ''' <summary>
    ''' Lets the user choose a custom roster database (.db), starting in app\disk\imports. The path
    ''' is stored in the global CV_RosterSource and also returned to the JavaScript caller.
    ''' </summary>
    Function loadCustomFile(webui As WebUI, jsonObj As Object)
        Dim sFolder As String
        Dim sSaveName As String
        Dim sCurLogo As String

        sFolder = webui.OS.promptForFile("Select A Custom File", "DDS:CB 2024 Custom Files", "*.db", My.Application.Info.DirectoryPath & "\app\disk\imports\")

        ' InitializeAssn and InitializeCoaches both open this path when the default database is
        ' not chosen, so a later continue depends on this assignment.
        CV_RosterSource = sFolder

        Return CV_RosterSource

    End Function

    ''' <summary>
    ''' Shows a file dialog for a logo image and, on acceptance, records the choice and updates the
    ''' on-page preview. The function itself returns nothing, because the work happens inside the
    ''' UI-thread callback.
    ''' </summary>
    Function loadChangeLogo(webui As WebUI, jsonObj As Object)
        Dim sFolder As String
        Dim sLogoFile As String = ""

        ' The Windows Forms dialog is created and shown inside runOnUIThread, so it runs on the UI
        ' thread. sLogoFile and sLogo are set from within that closure.
        webui.runOnUIThread( _
                Sub()
                    'dialog code here
                    Dim dialog As New OpenFileDialog
                    dialog.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\logos\assn\"
                    dialog.Title = "Available Logos"
                    dialog.Filter = "DDS:CB 2024 Logo Files|*.png; *.jpg; *.gif"
                    ' Any result other than Cancel counts as a selection, so both the stored logo
                    ' and the preview change only when the user confirms.
                    If dialog.ShowDialog <> DialogResult.Cancel Then
                        ' SafeFileName gives just the file name and extension. For example,
                        ' picking C:\x\logos\assn\eagle.png stores "eagle.png".
                        sLogoFile = dialog.SafeFileName
                        sLogo = sLogoFile
                        ' Replaces the contents of the #leaguelogo element with a fixed 150x150
                        ' image of the chosen file, so the user sees the new logo before
                        ' continuing.
                        webui.html("#leaguelogo", "<img class='ui image' style='width:150px;height:150px' src=disk://graphics/logos/assn/" & sLogoFile & ">", False)

                    End If
                End Sub)

    End Function

    ''' <summary>
    ''' Validates the save abbreviation, loads the association data, builds the League settings from
    ''' the form's keyed values, and then navigates to create3.
    ''' </summary>
    Function loadContinue(webui As WebUI, jsonObj As Object)
        Dim sSave As String

        ' st1 is the save abbreviation. It names the .cbb file checked here and is later passed to
        ' SetSaveName.
        sSave = HelperLib.getValueFromJSDataObject(jsonObj, "st1", Nothing)

        ' This check runs before InitializeAssn, so choosing an abbreviation that is already taken
        ' stops the flow before any global list is rebuilt.
        If fileExists(My.Application.Info.DirectoryPath + "/app/disk/saves/" + sSave + ".cbb") Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You already have a saved game with that abbreviation. Choose another abbreviation or remove the folder and the .cbb file with the corresponding abbreviation in your DDSCB24/app/disk/saves directory')")
            ' Returning Nothing leaves the user on this page to pick another abbreviation.
            Return Nothing
        End If

        ' b0 selects the default database (True) or the custom file in CV_RosterSource (False). b1
        ' selects relegation conferences. Both must be evaluated before League is created, because
        ' NumTeams and TotalCIDs below read the lists this call fills.
        InitializeAssn(HelperLib.getValueFromJSDataObject(jsonObj, "b0", Nothing), HelperLib.getValueFromJSDataObject(jsonObj, "b1", Nothing))

        League = New clsLeague

        With League
            ' A relegation league always allows conference moves. Otherwise the b4 checkbox
            ' decides. For example, b1 False and b4 True gives IsRelegationLeague False and
            ' AllowConfMove True.
            If HelperLib.getValueFromJSDataObject(jsonObj, "b1", Nothing) = True Then
                .IsRelegationLeague = True
                .AllowConfMove = True
            Else
                .IsRelegationLeague = False
                If HelperLib.getValueFromJSDataObject(jsonObj, "b4", Nothing) = True Then
                    .AllowConfMove = True
                Else
                    .AllowConfMove = False
                End If
            End If

            .AllowIllegalRec = False


            .MaxReqYears = HelperLib.getValueFromJSDataObject(jsonObj, "i5", Nothing)

            .LeaveEarlyLevel = HelperLib.getValueFromJSDataObject(jsonObj, "i6", Nothing)

            .AutoDepth = False
            .AutoManage = False

            .AutoOffseason = False

            If HelperLib.getValueFromJSDataObject(jsonObj, "b2", Nothing) = True Then
                .AutoSave = True
            Else
                .AutoSave = False
            End If

            .AutoSim = False

            .GameDate = 1

            .RecruitingDifficulty = HelperLib.getValueFromJSDataObject(jsonObj, "i4", Nothing)

            ' Three-way choice: b3 checked gives mode 0. Otherwise b3b checked gives 1. With
            ' neither checked the mode is 2, and b3 wins if both are checked.
            If HelperLib.getValueFromJSDataObject(jsonObj, "b3", Nothing) = True Then
                .DisplayMode = 0
            Else
                If HelperLib.getValueFromJSDataObject(jsonObj, "b3b", Nothing) = True Then
                    .DisplayMode = 1
                Else
                    .DisplayMode = 2
                End If
            End If

            ' i1 also feeds SeasonID below, so the first year and the starting season ID always
            ' match.
            .FirstYear = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
            .MakeGameLogs = False
            .InjuryFactor = HelperLib.getValueFromJSDataObject(jsonObj, "i2", Nothing)
            .JobPressure = HelperLib.getValueFromJSDataObject(jsonObj, "i3", Nothing)

            .ShowPriorSimDay = True

            If HelperLib.getValueFromJSDataObject(jsonObj, "b7", Nothing) = False Then
                .IsLinkedLeague = False
            Else
                .IsLinkedLeague = True
            End If

            ' CV_Mode 2 or 3 is copied straight into GameType and marks a multiplayer league. Mode
            ' 0 is a regular game that can fire coaches. Any other value is treated as the network
            ' type 1. Every mode except 0 sets NoFire.
            If CV_Mode = 2 Or CV_Mode = 3 Then
                .GameType = CV_Mode
                .IsMPLeague = True
                .NoFire = True
            Else
                .IsMPLeague = False

                If CV_Mode = 0 Then
                    'regular game
                    .GameType = 0
                    .NoFire = False
                Else
                    'network game - play-by-email or play-by-ftp
                    .GameType = 1
                    .NoFire = True
                End If
            End If

            .NoRatings = False

            ' TeamList has just been rebuilt by InitializeAssn, so this is the number of rows in
            ' the chosen database's Teams table.
            .NumTeams = TeamList.Count()

            .LastHTML = 0

            .SeasonID = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)

            .SetCoachPhotoPath(My.Application.Info.DirectoryPath + "/graphics/coaches/")

            .SetCourtPath(My.Application.Info.DirectoryPath + "/graphics/courts/")

            .SetJerseyPath(My.Application.Info.DirectoryPath + "/graphics/jerseys/")

            ' Passes only the file name held in sLogo, not a full path, unlike the directory paths
            ' set around it.
            .SetLeagueLogoPath(sLogo)

            .SetLeagueName(HelperLib.getValueFromJSDataObject(jsonObj, "st2", Nothing))

            .SetLogoPath(My.Application.Info.DirectoryPath + "/graphics/logos/")
            .SetMainTourn(HelperLib.getValueFromJSDataObject(jsonObj, "st3", Nothing))

            .SetPhotoPath(My.Application.Info.DirectoryPath + "/graphics/players/")
            .SetSaveName(HelperLib.getValueFromJSDataObject(jsonObj, "st1", Nothing))
            ' The second-tournament name must be set here, before tournament 2 is named below,
            ' because that name is built from GetSecondTourn.
            .SetSecondTourn(HelperLib.getValueFromJSDataObject(jsonObj, "st4", Nothing))
            .SetThirdTourn(HelperLib.getValueFromJSDataObject(jsonObj, "st5", Nothing))

            .SetFourthTourn(HelperLib.getValueFromJSDataObject(jsonObj, "st6", Nothing))

            .SetMainTourn16(HelperLib.getValueFromJSDataObject(jsonObj, "st7", Nothing))
            .SetMainTourn8(HelperLib.getValueFromJSDataObject(jsonObj, "st8", Nothing))
            .SetMainTourn4(HelperLib.getValueFromJSDataObject(jsonObj, "st9", Nothing))
            .OutputPBP = False

            .StopOnEmail = True
            .StopOnInjury = True

            .TeamLoaded = 0

            ' Counts whatever CoachList holds after InitializeAssn, which loads coaches from the
            ' database only when a custom file was used.
            .TotalCIDs = CoachList.Count()
            ' No players are loaded at this step, so the player ID count starts at zero.
            .TotalPIDs = 0

            .UseQuickRecruiting = True
            .UseSound = True
            .SimStyle = 1

            If HelperLib.getValueFromJSDataObject(jsonObj, "b8", Nothing) = False Then
                .UseTransferPortal = False
            Else
                .UseTransferPortal = True
            End If

            .TickerDisplay = 1

            .SetFTPPassword("none")
            .SetFTPSite("none")
            .SetFTPPath("LeagueFiles")

            .SetFTPUser("none")

            ' Clears both polls for 25 ranks, with two values per rank (j = 1 to 2).
            For i = 1 To 25
                For j = 1 To 2
                    .SetAPPoll(0, i, j)
                    .SetWSPoll(0, i, j)
                Next
            Next

            ' Tournaments are configured by slot number 1 to 19. Slots 8 and 10 start locked, and
            ' every other slot starts unlocked.
            .SetTournLocked(False, 1)
            .SetTournLogo("coachesclassic.png", 1)
            .SetTournName("Coaches Classic", 1)

            .SetTournLocked(False, 2)
            .SetTournLogo("preseason.png", 2)
            ' Reads back the st4 value stored by SetSecondTourn. For example, st4 "Invitational"
            ' gives "Preseason Invitational Tournament".
            .SetTournName("Preseason " & .GetSecondTourn() & " Tournament", 2)

            .SetTournLocked(False, 3)
            .SetTournLogo("hawaiianshootout.png", 3)
            .SetTournName("Hawaiian Shootout", 3)

            .SetTournLocked(False, 4)
            .SetTournLogo("poseidonschallenge.png", 4)
            .SetTournName("Poseidon's Challenge", 4)

            .SetTournLocked(False, 5)
            .SetTournLogo("alaskanclassic.png", 5)
            .SetTournName("Alaskan Classic", 5)

            .SetTournLocked(False, 6)
            .SetTournLogo("sunshineshootout.png", 6)
            .SetTournName("Sunshine Shootout", 6)

            .SetTournLocked(False, 7)
            .SetTournLogo("lasvegaswinterjam.png", 7)
            .SetTournName("Las Vegas Winter Jam", 7)

            .SetTournLocked(True, 8)
            .SetTournLogo("jagholidayinvitational.png", 8)
            .SetTournName("JAG Holiday Invitational", 8)

            .SetTournLocked(False, 9)
            .SetTournLogo("paradiseinvitational.png", 9)
            .SetTournName("Paradise Invitational", 9)

            .SetTournLocked(True, 10)
            .SetTournLogo("wssnclassic.png", 10)
            .SetTournName("WSSN Classic", 10)

            .SetTournLocked(False, 11)
            .SetTournLogo("palmettoshootout.png", 11)
            .SetTournName("Palmetto Shootout", 11)

            .SetTournLocked(False, 12)
            .SetTournLogo("goldenstateclassic.png", 12)
            .SetTournName("Golden State Classic", 12)

            .SetTournLocked(False, 13)
            .SetTournLogo("caribbeanchallenge.png", 13)
            .SetTournName("Caribbean Challenge", 13)

            .SetTournLocked(False, 14)
            .SetTournLogo("militarymemorial.png", 14)
            .SetTournName("Military Memorial", 14)

            .SetTournLocked(False, 15)
            .SetTournLogo("cabochallenge.png", 15)
            .SetTournName("Cabo Challenge", 15)

            .SetTournLocked(False, 16)
            .SetTournLogo("swishinvitational.png", 16)
            .SetTournName("Swish Invitational", 16)

            .SetTournLocked(False, 17)
            .SetTournLogo("bermudabracket.png", 17)
            .SetTournName("Bermuda Bracket", 17)

            .SetTournLocked(False, 18)
            .SetTournLogo("bahamaclassic.png", 18)
            .SetTournName("Bahama Classic", 18)

            .SetTournLocked(False, 19)
            .SetTournLogo("southbeachshowcase.png", 19)
            .SetTournName("South Beach Showcase", 19)

            .SelectReport = 0
            .SelectList = 1
            .SelectAvail = 1
            .SelectJuco = 1

            .SelectPosition = 8
            .SelectStar = 9
            .LastColSort = 0
        End With

        ' Navigation happens only after League is fully populated, so create3 sees a complete
        ' settings object.
        webui.GoToPage("html/create3.html", True)

    End Function

    Function loadCancel(webui As WebUI, jsonObj As Object)
        webui.GoToPage("html/mainmenu.html", True)
        Return Nothing
    End Function


    ''' <summary>
    ''' Rebuilds the global team, conference and injury lists and the coach list. Teams and
    ''' conferences come from the default database or from CV_RosterSource. Injuries always come
    ''' from the default database. Coaches are loaded only for a custom file. Goals are set last.
    ''' </summary>
    Private Sub InitializeAssn(bDefault As Boolean, bReleg As Boolean)
        'new sqlMethod
        Dim sPath As String
        Dim sSQL As String
        Dim c As Integer

        ' CV_CustomFile records which source was used for other code to read. When bDefault is
        ' False, CV_RosterSource must already hold the path chosen in loadCustomFile.
        If bDefault = True Then
            sPath = My.Application.Info.DirectoryPath + "/app/data/default.db"
            CV_CustomFile = False
        Else
                sPath = CV_RosterSource
                CV_CustomFile = True
        End If

        Dim sql As New Electricui.Au.DataAccess.SQLite(sPath, True, False)

        Dim res As New List(Of Dictionary(Of String, Object))
        Dim T As New clsTeam
        Dim Conf As clsConference

        ' Replacing the list rather than adding to it means a second continue does not duplicate
        ' teams.
        TeamList = Nothing
        TeamList = New clsTeamList
        ' ORDER BY TeamID fixes list positions. SetupInitialConf and the conference fill loops
        ' walk TeamList by position, and SetupInitialConf also indexes it by TeamID.
        res = sql.loadDataListSQL("SELECT * FROM Teams ORDER BY TeamID")

        For Each teamRow In res
            T = New clsTeam
            With T
                .Academics = teamRow("Academics")
                .AwayLosses = 0
                .AwayWins = 0
                .BracketBuster = 0

                ' A new team starts with every recruiting, scouting, visit and camp slot zeroed.
                ' Only identity, colors, arena, prestige, coaches and history come from the row.
                For i = 1 To 50
                    .SetCallList(0, i)
                    .SetWatchList(0, i)
                    .SetCoachCalled(0, i)
                Next

                For i = 1 To 10
                    .SetGameTapes(0, i)
                Next

                For i = 1 To 3
                    .SetScoutLive(0, i)
                Next

                For i = 1 To 4
                    .SetVisiting(0, i)
                    .SetVisitPitch(0, i)
                Next

                For i = 1 To 2
                    .SetHosting(0, i)
                Next

                For i = 1 To 9
                    .SetCampVisit(False, i)
                Next

                .Capacity = teamRow("Capacity")
                .ConferenceID = teamRow("ConfID")
                ' ConfID_Orig keeps the database conference. In a relegation league,
                ' SetupInitialConf later overwrites ConferenceID, and this copy is then the only
                ' record of the original.
                .ConfID_Orig = teamRow("ConfID")
                .ConfLosses = 0

                .ConfWins = 0

                .CurrentBudget = 0

                .CurrentPrestige = teamRow("CurrentPrestige")

                .DivisionID = teamRow("DivID")

                .Facilities = teamRow("Facilities")

                .FacAmenityRank = 0
                .FacAmenitySpend = 0
                .FacTrainRank = 0
                .FacTrainSpend = 0
                .FacWellnessRank = 0
                .FacWellnessSpend = 0

                .HistoricalPrestige = teamRow("HistoricalPrestige")


                .HomeLosses = 0
                .HomeWins = 0

                .HumanOwned = False

                .Losses = 0
                .NCRival = teamRow("NonConfRival")
                .NormalOff = 0
                .NoScholYearsLeft = 0
                .NoTournYearsLeft = 0
                .NumberColorAlternate = teamRow("NumColorAlt")
                .NumberColorAway = teamRow("NumColorAway")
                .NumberColorHome = teamRow("NumColorHome")

                .NumPlayers = 0
                .NumRedshirt = 0

                .OrigBudget = 0
                .OutlineColorAlternate = teamRow("OutlineColorAlt")
                .OutlineColorAway = teamRow("OutlineColorAway")
                .OutlineColorHome = teamRow("OutlineColorHome")

                .PressOpt = 0

                .PrimeColor = teamRow("PrimeColor")

                .Rank = 0

                For i = 1 To 14
                    .SetRecReport(False, i)
                Next

                .RPI = 0

                .SecondColor = teamRow("SecondColor")

                .SetAlternateJerseyPath(teamRow("AltJersey"))

                ' Assigned-coach slots are cleared, while the four coach IDs below are taken from
                ' the row, with head coach (CoachH) in slot 1 and Coach1 to Coach3 in slots 2 to
                ' 4.
                For i = 1 To 3
                    .SetAssignedCoach(0, i)
                Next

                .SetArena(teamRow("Arena"))
                .SetAwayJerseyPath(teamRow("AwayJersey"))
                .SetCityName(teamRow("City"))
                .SetCoachID(teamRow("CoachH"), 1)
                .SetCoachID(teamRow("Coach1"), 2)
                .SetCoachID(teamRow("Coach2"), 3)
                .SetCoachID(teamRow("Coach3"), 4)

                For i = 1 To 4

                    .SetCoachOffering(0, i)
                    .SetCoachOfferSalary(0, i)
                    .SetCoachOfferYears(0, i)
                Next

                .SetCourtPath(teamRow("CourtPath"))

                For i = 1 To 13
                    .SetCurrentPlayers(0, i)
                    .SetDepthChart(0, i)
                Next

                For i = 1 To 10
                    .SetDefenseSets(0, i)
                    .SetOffenseSets(0, i)
                Next

                .SetHomeJerseyPath(teamRow("HomeJersey"))

                For i = 1 To 20
                    .SetPracticeSet(0, i)
                Next

                .SetLogoPath(teamRow("LogoPath"))
                .SetMascotName(teamRow("MascotName"))

                .SetSchoolName(teamRow("SchoolName"))
                .SetState(teamRow("State"))

                For i = 1 To 5
                    For j = 1 To 22
                        .SetSubMatrix(0, i, j)
                        .SetLockedMatrix(0, i, j)
                    Next
                Next


                .SetTeamAbbrev(teamRow("Abbrev"))

                ' Win and loss slots against each opponent run 1 to 363, the same upper bound as
                ' the arrays in SetupInitialConf.
                For i = 1 To 363
                    .SetvsTeamL(0, i)
                    .SetvsTeamW(0, i)
                Next

                .ScheduleLevel = 3
                .ScholarshipsAvail = 0
                .TeamChampionships = teamRow("TeamChampionships")
                .TeamConfChamp = teamRow("TeamConfChamps")
                .TeamFinal4s = teamRow("TeamFinalFours")
                .TeamID = teamRow("TeamID")
                .TeamLosses = teamRow("TeamLosses")

                .TeamMainTournAppear = teamRow("TeamMainTournAppear")
                .TeamSecondTournAppear = teamRow("TeamSecondTournAppear")
                .TeamSecondTournChamps = teamRow("TeamSecondTournChamps")
                .TeamThirdTournAppear = teamRow("TeamThirdTournAppear")
                .TeamThirdTournChamps = teamRow("TeamThirdTournChamps")

                .TeamFourthTournAppear = teamRow("TeamFourthTournAppear")
                .TeamFourthTournChamps = teamRow("TeamFourthTournChamps")

                .TeamSweet16s = teamRow("TeamSweetSixteens")
                .TeamWins = teamRow("TeamWins")


                For i = 1 To 40
                    .SetTransferContact(0, i)
                Next

                .TransOff = 0
                .WinPct = 0
                .Wins = 0
            End With
            TeamList.Add(T)
        Next

        ConferenceList = Nothing
        ConferenceList = New clsConferenceList
        ' Each row below builds its own clsConference. This first instance is only an initial
        ' value that is replaced.
        Conf = New clsConference
        ' Relegation leagues read ConferencesRel and leave team slots empty for SetupInitialConf
        ' to fill by prestige. Other leagues read Conferences and fill slots from each team's
        ' stored ConfID.
        If bReleg = True Then
            res = sql.loadDataListSQL("SELECT * FROM ConferencesRel ORDER BY ConfID")
            For Each confrow In res
                Conf = New clsConference
                With Conf
                    .ConferenceID = confrow("ConfID")
                    .ConfTourn = confrow("ConfTourney")
                    .NumDiv = confrow("NumDivisions")
                    .NumInTourn = confrow("NumInTourney")
                    .NumTeams = confrow("NumTeams")
                    .Prestige = 0

                    .SetConfAbbrev(confrow("ConfAbbrev"))
                    .SetConfName(confrow("ConfName"))
                    .SetConfType(confrow("ConfType"))
                    .SetDivName(confrow("DivName1"), 1)
                    .SetDivName(confrow("DivName2"), 2)
                    .SetLogoPath(confrow("LogoPath"))

                    For i = 1 To 16
                        .SetTeams(0, i)
                    Next

                    .SetTournType(confrow("TourneyType"))
                End With
                ConferenceList.Add(Conf)

            Next

            ' Called only after every conference row is added, because it writes into conferences
            ' 1 to 23 by position.
            SetupInitialConf()
        Else
            res = sql.loadDataListSQL("SELECT * FROM Conferences ORDER BY ConfID")
            For Each confrow In res
                Conf = New clsConference
                With Conf
                    .ConferenceID = confrow("ConfID")
                    .ConfTourn = confrow("ConfTourney")
                    .NumDiv = confrow("NumDivisions")
                    .NumInTourn = confrow("NumInTourney")
                    .NumTeams = confrow("NumTeams")
                    .Prestige = 0

                    .SetConfAbbrev(confrow("ConfAbbrev"))
                    .SetConfName(confrow("ConfName"))
                    .SetConfType(confrow("ConfType"))
                    .SetDivName(confrow("DivName1"), 1)
                    .SetDivName(confrow("DivName2"), 2)
                    .SetLogoPath(confrow("LogoPath"))

                    ' Zeroing all 16 slots first means any slot not filled below stays 0. For
                    ' example, a 12-team conference has 0 in slots 13 to 16.
                    For i = 1 To 16
                        .SetTeams(0, i)
                    Next

                    Dim q, t1, Counter As Integer

                    ' A single-division conference takes its teams in TeamList order. Otherwise
                    ' division 1 teams are placed first, then division 2.
                    If .NumDiv = 1 Then
                        Counter = 0
                        t1 = TeamList.Count()

                        For q = 1 To t1

                            If TeamList.Item(q).ConferenceID = .ConferenceID Then
                                Counter = Counter + 1
                                .SetTeams(TeamList.Item(q).TeamID, Counter)
                            End If
                        Next
                    Else
                        Counter = 0
                        t1 = TeamList.Count()

                        For q = 1 To t1

                            If TeamList.Item(q).ConferenceID = .ConferenceID And TeamList.Item(q).DivisionID = 1 Then
                                Counter = Counter + 1
                                .SetTeams(TeamList.Item(q).TeamID, Counter)
                            End If
                        Next

                        Dim t2 As Integer = TeamList.Count()
                        For q = 1 To t2
                            If TeamList.Item(q).ConferenceID = .ConferenceID And TeamList.Item(q).DivisionID = 2 Then
                                ' Counter is not reset between the two division passes, so
                                ' division 2 follows on. For example, seven teams in each division
                                ' fill slots 1 to 7 and then 8 to 14.
                                Counter = Counter + 1
                                .SetTeams(TeamList.Item(q).TeamID, Counter)
                            End If
                        Next
                    End If


                    .SetTournType(confrow("TourneyType"))
                End With
                ConferenceList.Add(Conf)

            Next
        End If

        ' The roster connection is dropped before reopening on the default database, because
        ' injuries are read from there even when teams came from a custom file.
        sql = Nothing

        sPath = My.Application.Info.DirectoryPath + "/app/data/default.db"
        sql = New Electricui.Au.DataAccess.SQLite(sPath, True, False)

        Dim r3 As New List(Of Dictionary(Of String, Object))
        InjuryList = Nothing
        InjuryList = New clsinjuryList
        Dim M As New clsInjury
        r3 = sql.loadDataListSQL("SELECT * FROM Injuries ORDER BY InjuryID")
        For Each zRow In r3
            M = New clsInjury
            M.InjuryID = zRow("InjuryID")
            M.SetInjuryName(zRow("InjuryName"))
            M.InjuryCode = CInt(zRow("InjuryCode"))
            M.MaxTime = CInt(zRow("MaxTime"))
            M.EffBlocking = CInt(zRow("EffBlocking"))
            M.EffDefense = CInt(zRow("EffDefense"))
            M.EffEndurance = CInt(zRow("EffEndurance"))
            M.EffHandling = CInt(zRow("EffHandling"))
            M.EffPassing = CInt(zRow("EffPassing"))
            M.EffRebounding = CInt(zRow("EffRebounding"))
            M.EffScoring = CInt(zRow("EffScoring"))
            M.EffShooting = CInt(zRow("EffShooting"))
            M.EffStealing = CInt(zRow("EffStealing"))
            InjuryList.Add(M)
        Next


        ' The list is always replaced. For the default database it stays empty here, since
        ' InitializeCoaches runs only for a custom file.
        CoachList = New clsCoachList
        If bDefault = False Then
            InitializeCoaches()
        End If


        ' Called after teams, conferences, injuries and coaches are in place, as the last step of
        ' building the association.
        SetGoals()
    End Sub

    ''' <summary>
    ''' Builds CoachList from the Coaches table of CV_RosterSource, in CoachID order. Each row
    ''' becomes a clsCoach, and a few random values are drawn for fields the row leaves open.
    ''' </summary>
    Private Sub InitializeCoaches()

        Dim fName, lName As String
        Dim cID, ctr, a As Integer
        Dim sPath As String = CV_RosterSource
        Dim sql As New Electricui.Au.DataAccess.SQLite(sPath, True, False)

        Dim res As New List(Of Dictionary(Of String, Object))
        Dim Coach As New clsCoach

        res = sql.loadDataListSQL("SELECT * FROM Coaches ORDER BY CoachID")
        ctr = 0
        For Each rec In res
            Coach = New clsCoach

            With Coach
                ' ctr counts rows in load order and becomes UniqueCID, so unique IDs run 1..n
                ' regardless of gaps in CoachID.
                ctr = ctr + 1

                .Academics = rec("Academics")
                .AllAmericanPlayers = rec("AllAmericanPlayers")
                .AllConfPlayers = rec("AllConfPlayers")
                .Ambition = rec("Ambition")
                .CareerEarnings = 0
                .Championships = rec("MainTourneyChamps")
                .CoachAge = rec("Age")
                .CoachExperience = rec("Experience")
                .CoachID = rec("CoachID")
                .CoachLosses = rec("Losses")
                .CoachWins = rec("Wins")
                .ConfChamps = rec("ConfTourneyChamp")
                .ConfCOY = rec("ConfCOY")
                .ContractPerYear = rec("ContractPer")
                .ContractYears = rec("ContractYears")
                .CrashDefReb = rec("DefCrash")
                .CrashOffReb = rec("OffCrash")
                .CurrentRep = rec("CurrentRep")
                .DefIntensity = rec("DefIntensity")
                ' Int(Rnd()*200)+1 spans 1 to 200. For example, Rnd() = 0.4567 gives Int(91.34) +
                ' 1 = 92.
                .Destiny = (Int(Rnd() * 200) + 1)
                .DevPoints = 0
                .Discipline = rec("Discipline")
                .DraftedPlayers = rec("ProPlayers")
                .Final4s = rec("Final4s")
                .FireRating = rec("Goodwill")
                .FullCtD = rec("FullCourtD")
                .HistoricalRep = rec("HistoricalRep")

                .Integrity = rec("Integrity")
                .IsHuman = False
                .IsProtege = False

                .Level = rec("Level")
                .MainDef = rec("MainDef")
                .MainPress = rec("MainPress")
                .MainTournAppear = rec("MainTourneyAppear")
                .Mentor = rec("Mentor")
                .NationalCOY = rec("NationalCOY")
                .NationalPOYs = rec("NationalPOYs")

                .TransOff = rec("OffFreedom")
                ' Normal offense is the complement of offensive freedom on a 100 scale. For
                ' example, OffFreedom 35 gives NormalOff 65.
                .NormalOff = 100 - cInt(.TransOff)

                .OffFocus = rec("OffFocus")
                .OffPace = rec("OffPace")
                .PlayerPref = rec("PlayerPref")
                .Rotation = rec("Rotation")
                .RecPoints = 0

                .ScoutPoints = 0
                .SecondTournAppear = rec("SecondTourneyAppear")
                .SecondTournChamps = rec("SecondTourneyChamps")
                .ThirdTournAppear = rec("ThirdTourneyAppear")
                .ThirdTournChamps = rec("ThirdTourneyChamps")

                .FourthTournAppear = rec("FourthTourneyAppear")
                .FourthTournChamps = rec("FourthTourneyChamps")

                .SetFirstName(rec("FirstName"))
                .SetLastName(rec("LastName"))
                .SetCoachPassword("password")
                ' A random face number from 1 to CoachEnd is drawn for every row, but it is used
                ' only when the row's FaceID is 0.
                cID = (Int(Rnd() * CoachEnd) + 1)
                If rec("FaceID") = 0 Then
                    .SetCoachPhoto(cID & ".png")
                Else
                    .SetCoachPhoto(rec("FaceID") & ".png")
                End If
                ' ClothingID 0 means no stored style, so one is drawn from 1 to ClothesEnd. Any
                ' other value is kept as stored.
                If rec("ClothingID") = 0 Then
                    .CoachStyle = (Int(Rnd() * ClothesEnd) + 1)
                Else
                    .CoachStyle = rec("ClothingID")
                End If

                ' Skill index 1 takes the current rating column, and index 2 (below) takes the
                ' matching _POT column.
                .SetDefSkill(rec("Defense"), 1)
                .SetDevPlayer(rec("DevPlayers"), 1)
                .SetOffSkill(rec("Offense"), 1)
                .SetRecruiting(rec("Recruiting"), 1)
                .SetScouting(rec("Scouting"), 1)

                .SetDefSkill(rec("Defense_POT"), 2)
                .SetDevPlayer(rec("DevPlayers_POT"), 2)
                .SetOffSkill(rec("Offense_POT"), 2)
                .SetRecruiting(rec("Recruiting_POT"), 2)
                .SetScouting(rec("Scouting_POT"), 2)

                For a = 1 To 50
                    .SetPipeline(0, a)
                Next

                .Sweet16s = rec("Sweet16s")
                .TeamID = rec("TeamID")
                .Temper = rec("Temper")
                .TwentyWinSeasons = rec("TwentyWins")
                .UniqueCID = ctr

                .ZoneD = rec("ZoneD")
            End With
            CoachList.Add(Coach)
        Next
    End Sub


    ''' <summary>
    ''' Relegation setup: ranks all teams by CurrentPrestige plus HistoricalPrestige. The top 352 go
    ''' into conferences 1 to 22, sixteen each, and the rest go into conference 23. Each team's
    ''' ConferenceID is updated to match.
    ''' </summary>
    Private Sub SetupInitialConf()
        ' Arrays are used from index 1, so at most 363 teams fit. TempSort holds prestige sums
        ' kept in step with the TeamIDs in TempArray.
        Dim TempArray(363) As Integer
        Dim TempSort(363) As Integer
        Dim TempVal, t1, x, t2, Offset As Integer

        Dim c As Integer
        Dim m As Integer
        Dim d As Integer

        For t1 = 1 To CInt(TeamList.Count)
            TempArray(t1) = TeamList.Item(t1).TeamID
            TempSort(t1) = TeamList.Item(t1).CurrentPrestige + TeamList.Item(t1).HistoricalPrestige
        Next

        ' Bubble sort, descending: Count passes of adjacent swaps. Strict < leaves ties in TeamID
        ' order. For example, sums 100, 150, 120 end as 150, 120, 100, with their IDs moved
        ' alongside.
        For t1 = 1 To CInt(TeamList.Count)
            For t2 = 1 To CInt(TeamList.Count - 1)
                If TempSort(t2) < TempSort(t2 + 1) Then
                    TempVal = TempSort(t2)
                    TempSort(t2) = TempSort(t2 + 1)
                    TempSort(t2 + 1) = TempVal
                    x = TempArray(t2)
                    TempArray(t2) = TempArray(t2 + 1)
                    TempArray(t2 + 1) = x
                End If
            Next
        Next
        x = 0
        ' Conference 1 gets the sixteen highest-ranked teams, conference 2 the next sixteen, and
        ' so on. This needs at least 352 teams and 22 loaded conferences.
        For c = 1 To 22
            For m = 1 To 16
                x = x + 1
                ConferenceList.Item(c).SetTeams(TempArray(x), m)
                ' TeamList is indexed by TeamID here, so this relies on team IDs matching list
                ' positions 1..N, as the ORDER BY TeamID load gives when IDs are contiguous.
                TeamList.Item(TempArray(x)).ConferenceID = c
            Next
        Next

        ' After the loops x is 352, so the remaining teams start at rank 353.
        x = x + 1 'this is the resting place
        Offset = 0

        ' For example, with 363 teams, ranks 353 to 363 fill slots 1 to 11 of conference 23. With
        ' 352 teams or fewer, the loop does not run.
        For t1 = x To CInt(TeamList.Count)
            Offset = Offset + 1
            ConferenceList.Item(23).SetTeams(TempArray(t1), Offset)
            TeamList.Item(TempArray(t1)).ConferenceID = 23
        Next
        ' Conference 23's team count is set from how many teams were placed, so it can hold a
        ' different number of teams from the fixed sixteen in the others.
        ConferenceList.Item(23).NumTeams = Offset
    End Sub
End Class
