' Handles the game-creation screen, where each mode entry point records the chosen mode in CV_Mode
' and moves to the next page. Quick start is the one path that does more: it first rejects an
' abbreviation that already has a save file. If the abbreviation is free, it builds a complete
' default league in memory from the bundled default.db and then opens create3.html. SetupQSLeague
' loads teams, then conferences, then injuries, and then configures League with fixed settings.
' Conferences must load after teams because their member slots are filled by scanning the
' already-built TeamList, and sNameCheck carries the abbreviation from loadQuickStart into the
' league's save name.
Imports ElectricUI
Imports ElectricUI.Au.DataAccess
Public Class create
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Holds the "s1" value read in loadQuickStart; SetupQSLeague uses it as the league's save
    ''' name, so it must be set before that method runs.
    ''' </summary>
    Public sNameCheck As String

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        'Don't reset header image, should be carried through
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
        'DEVNOTE: Called once per page load, immediately after JavaScript context
        '         created but before OnLoadEnd() (if page loaded successfully)
    End Sub


    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        'Set the inner window region html
        webui.setCenterWindowRegion(" ")
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)
        'DEVNOTE : Standard close down in case you need it
    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
        'Intercepts close IF you want to stop it [setting cancel to true]
    End Sub

    ''' <summary>
    ''' Each page supplies its own background through this override; this page always returns the
    ''' same fixed image.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        'DEVNOTE: Here is where you choose which page gets which background
        Return "app://backgrounds/createbg.png"
    End Function

    ''' <summary>
    ''' Challenge and quick start both set mode 0, but challenge goes straight to create2.html
    ''' without building a league; create2.html is shared by modes 0 to 3, so CV_Mode is what tells
    ''' those flows apart.
    ''' </summary>
    Function loadChallenge(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        CV_Mode = 0
        webui.GoToPage("create2.html", True)
        Return Nothing
    End Function
    Function loadQuickStart(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        ' If the page sends no "s1", the default Nothing is used, and VB string concatenation
        ' treats it as empty, so the check below tests a file named just ".cbb".
        sNameCheck = HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing)
        CV_Mode = 0
        ' For an abbreviation "ABC" this tests DirectoryPath & "/app/disk/saves/ABC.cbb"; if it
        ' exists, a toast is shown and the user stays on this page with no league built.
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & sNameCheck & ".cbb") = True Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You already have a saved game with that abbreviation. Choose another abbreviation or remove the folder and the .cbb file with the corresponding abbreviation in your DDSCB24/app/disk/saves directory')")
            Return Nothing
        Else
            ' The league is built before navigation, so its data already exists when create3.html
            ' loads.
            SetupQSLeague()
            webui.GoToPage("create3.html", True)
            Return Nothing
        End If

    End Function
    Function loadSandbox(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        ' Sandbox uses mode 1 and otherwise follows the same path as challenge.
        CV_Mode = 1
        webui.GoToPage("create2.html", True)
        Return Nothing
    End Function
    Function loadMP(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        CV_Mode = 2
        ' Multiplayer mode additionally stores the page's "s1" value in CV_CommPW before going to
        ' create2.html.
        CV_CommPW = HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing)
        webui.GoToPage("create2.html", True)
        Return Nothing
    End Function
    Function loadUniverse(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        ' Universe uses mode 3 with no extra data.
        CV_Mode = 3
        webui.GoToPage("create2.html", True)
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a fresh quick-start league in memory: three tables are read in a fixed order, the
    ''' league-wide lists are replaced, and League is populated with constant settings plus the save
    ''' name from sNameCheck.
    ''' </summary>
    Private Sub SetupQSLeague()

        Dim dbPath As String
        Dim dt As List(Of Dictionary(Of String, Object))
        Dim i, x As Integer

        ' The default database sits under the application's own directory, not under the saves
        ' folder.
        dbPath = My.Application.Info.DirectoryPath & "/app/data/default.db"

        ' Marks the league being built as not coming from a custom file.
        CV_CustomFile = False

        Dim db As New SQLite(dbPath, True, False)

        dt = New List(Of Dictionary(Of String, Object))

        'Teams
        TeamList = Nothing
        ' The team list is rebuilt from scratch, so calling this again discards any previously
        ' loaded teams.
        TeamList = New clsTeamList

        Dim newTeam As New clsTeam

        ' Sorting by TeamID fixes TeamList order; the conference scan below walks TeamList in this
        ' order, so conference member slots also come out in TeamID order.
        dt = db.loadDataListSQL("SELECT * FROM Teams ORDER BY TeamID")

        For Each dr As Dictionary(Of String, Object) In dt
            newTeam = New clsTeam

            ' Identity, colours, arena, media paths and historical totals come from the row, while
            ' every season counter and per-slot array is reset to zero or False.
            With newTeam
                .Academics = dr("Academics")
                .AwayLosses = 0
                .AwayWins = 0
                .BracketBuster = 0
                ' The setters used here take the value first and a 1-based slot index second.
                For i = 1 To 50
                    .SetCallList(0, i)
                    .SetWatchList(0, i)
                    .SetCoachCalled(0, i)
                Next i
                For i = 1 To 10
                    .SetGameTapes(0, i)
                Next i
                For i = 1 To 3
                    .SetScoutLive(0, i)
                Next i
                For i = 1 To 4
                    .SetVisiting(0, i)
                    .SetVisitPitch(0, i)
                Next i
                For i = 1 To 2
                    .SetHosting(0, i)
                Next i
                For i = 1 To 9
                    .SetCampVisit(False, i)
                Next i
                .Capacity = dr("Capacity")
                .ConferenceID = dr("ConfID")
                ' The starting conference is stored twice, once as the current ConferenceID and
                ' once as ConfID_Orig.
                .ConfID_Orig = dr("ConfID")
                .ConfLosses = 0
                .ConfWins = 0
                .CurrentBudget = 0
                .CurrentPrestige = dr("CurrentPrestige")
                .DivisionID = dr("DivID")
                .Facilities = dr("Facilities")
                .HistoricalPrestige = dr("HistoricalPrestige")
                .HomeLosses = 0
                .HomeWins = 0
                .HumanOwned = False
                .Losses = 0
                .NCRival = dr("NonConfRival")
                .NormalOff = 0
                .NoScholYearsLeft = 0
                .NoTournYearsLeft = 0
                .NumberColorAlternate = dr("NumColorAlt")
                .NumberColorAway = dr("NumColorAway")
                .NumberColorHome = dr("NumColorHome")
                .NumPlayers = 0
                .NumRedshirt = 0
                .OrigBudget = 0
                .OutlineColorAlternate = dr("OutlineColorAlt")
                .OutlineColorAway = dr("OutlineColorAway")
                .OutlineColorHome = dr("OutlineColorHome")
                .PressOpt = 0
                .PrimeColor = dr("PrimeColor")
                .Rank = 0
                For x = 1 To 14
                    .SetRecReport(False, x)
                Next x
                .RPI = 0
                .SecondColor = dr("SecondColor")
                .SetAlternateJerseyPath(dr("AltJersey"))
                For i = 1 To 3
                    .SetAssignedCoach(0, i)
                Next i
                .SetArena(dr("Arena"))
                .SetAwayJerseyPath(dr("AwayJersey"))
                .SetCityName(dr("City"))
                ' The head coach goes in slot 1 and the three assistants in slots 2 to 4.
                .SetCoachID(dr("CoachH"), 1)
                .SetCoachID(dr("Coach1"), 2)
                .SetCoachID(dr("Coach2"), 3)
                .SetCoachID(dr("Coach3"), 4)
                For i = 1 To 4
                    .SetCoachOffering(0, i)
                    .SetCoachOfferSalary(0, i)
                    .SetCoachOfferYears(0, i)
                Next i
                .SetCourtPath(dr("CourtPath"))
                For i = 1 To 13
                    .SetCurrentPlayers(0, i)
                    .SetDepthChart(0, i)
                Next i
                For i = 1 To 10
                    .SetDefenseSets(0, i)
                    .SetOffenseSets(0, i)
                Next i
                .SetHomeJerseyPath(dr("HomeJersey"))
                For i = 1 To 20
                    .SetPracticeSet(0, i)
                Next i
                .SetLogoPath(dr("LogoPath"))
                .SetMascotName(dr("MascotName"))
                .SetSchoolName(dr("SchoolName"))
                .SetState(dr("State"))
                For i = 1 To 5
                    ' Clears a 5 by 22 grid in both the sub matrix and the locked matrix.
                    For x = 1 To 22
                        .SetSubMatrix(0, i, x)
                        .SetLockedMatrix(0, i, x)
                    Next x
                Next i
                .SetTeamAbbrev(dr("Abbrev"))
                ' Per-opponent win and loss slots 1 to 363 are zeroed.
                For i = 1 To 363
                    .SetvsTeamL(0, i)
                    .SetvsTeamW(0, i)
                Next i
                ' Every quick-start team gets the same schedule level of 3, regardless of its
                ' database row.
                .ScheduleLevel = 3
                .ScholarshipsAvail = 0
                .TeamChampionships = dr("TeamChampionships")
                .TeamConfChamp = dr("TeamConfChamps")
                .TeamFinal4s = dr("TeamFinalFours")
                .TeamID = dr("TeamID")
                .TeamLosses = dr("TeamLosses")
                .TeamMainTournAppear = dr("TeamMainTournAppear")
                .TeamSecondTournAppear = dr("TeamSecondTournAppear")
                .TeamSecondTournChamps = dr("TeamSecondTournChamps")
                .TeamThirdTournAppear = dr("TeamThirdTournAppear")
                .TeamThirdTournChamps = dr("TeamThirdTournChamps")
                .TeamFourthTournAppear = dr("TeamFourthTournAppear")
                .TeamFourthTournChamps = dr("TeamFourthTournChamps")
                .TeamSweet16s = dr("TeamSweetSixteens")
                .TeamWins = dr("TeamWins")
                For i = 1 To 40
                    .SetTransferContact(0, i)
                Next i
                .TransOff = 0
                .WinPct = 0
                .Wins = 0

            End With

            ' A team is added only after all its fields have been set.
            TeamList.Add(newTeam)

        Next

        'Conferences
        ConferenceList = Nothing
        ConferenceList = New clsConferenceList

        Dim newConference As New clsConference

        ' Sorting by ConfID fixes the order of ConferenceList.
        dt = db.loadDataListSQL("SELECT * FROM Conferences ORDER BY ConfID")

        For Each dr As Dictionary(Of String, Object) In dt
            newConference = New clsConference

            With newConference
                .ConferenceID = dr("ConfID")
                .ConfTourn = dr("ConfTourney")
                .NumDiv = dr("NumDivisions")
                .NumInTourn = dr("NumInTourney")
                .NumTeams = dr("NumTeams")
                .Prestige = 0
                .SetConfAbbrev(dr("ConfAbbrev"))
                .SetConfName(dr("ConfName"))
                .SetConfType(dr("ConfType"))
                .SetDivName(dr("DivName1"), 1)
                .SetDivName(dr("DivName2"), 2)
                .SetLogoPath(dr("LogoPath"))
                ' All 16 member slots are cleared first, so a conference with fewer teams keeps 0
                ' in its unused slots.
                For i = 1 To 16
                    .SetTeams(0, i)
                Next
                ' A single-division conference takes every team with a matching ConferenceID, in
                ' TeamList order. Otherwise division 1 teams are placed first and division 2 teams
                ' after them, continuing the same counter x. For example, division 1 teams 3 and 7
                ' plus division 2 teams 5 and 9 fill slots 1 to 4 as 3, 7, 5, 9. In a
                ' multi-division conference, teams with any other DivisionID are not placed.
                If .NumDiv = 1 Then
                    x = 0
                    ' TeamList.Item is indexed from 1 to Count.
                    For i = 1 To TeamList.Count
                        If TeamList.Item(i).ConferenceID = .ConferenceID Then
                            x = x + 1
                            .SetTeams(TeamList.Item(i).TeamID, x)
                        End If
                    Next i
                Else
                    x = 0
                    For i = 1 To TeamList.Count
                        If TeamList.Item(i).ConferenceID = .ConferenceID And TeamList.Item(i).DivisionID = 1 Then
                            x = x + 1
                            .SetTeams(TeamList.Item(i).TeamID, x)
                        End If
                    Next i
                    ' x is not reset here, so division 2 teams follow directly after the last
                    ' division 1 slot.
                    For i = 1 To TeamList.Count
                        If TeamList.Item(i).ConferenceID = .ConferenceID And TeamList.Item(i).DivisionID = 2 Then
                            x = x + 1
                            .SetTeams(TeamList.Item(i).TeamID, x)
                        End If
                    Next i
                End If
                ' The tournament type is set after membership, but it does not depend on it.
                .SetTournType(dr("TourneyType"))

            End With

            ConferenceList.Add(newConference)
        Next


        'Injuries
        InjuryList = Nothing
        InjuryList = New clsinjuryList

        Dim newInjury As New clsInjury

        ' Injury definitions are copied unchanged from the database, in InjuryID order.
        dt = db.loadDataListSQL("SELECT * FROM Injuries ORDER BY InjuryID")

        For Each dr As Dictionary(Of String, Object) In dt
            newInjury = New clsInjury
            newInjury.InjuryID = dr("InjuryID")
            newInjury.SetInjuryName(dr("InjuryName"))
            newInjury.InjuryCode = dr("InjuryCode")
            newInjury.MaxTime = dr("MaxTime")
            newInjury.EffBlocking = dr("EffBlocking")
            newInjury.EffDefense = dr("EffDefense")
            newInjury.EffEndurance = dr("EffEndurance")
            newInjury.EffHandling = dr("EffHandling")
            newInjury.EffPassing = dr("EffPassing")
            newInjury.EffRebounding = dr("EffRebounding")
            newInjury.EffScoring = dr("EffScoring")
            newInjury.EffShooting = dr("EffShooting")
            newInjury.EffStealing = dr("EffStealing")

            ' Each injury object is created fresh per row before being added, so list entries are
            ' never shared.
            InjuryList.Add(newInjury)
        Next

        'Coach List - blank
        CoachList = New clsCoachList

        'Set goals
        SetGoals()

        'League
        League = New clsLeague

        ' Apart from the save name and the paths under the application directory, every league
        ' setting here is a constant.
        With League
            .IsRelegationLeague = False
            .AllowConfMove = False
            .AllowIllegalRec = False
            .MaxReqYears = 1
            .LeaveEarlyLevel = 2
            .AutoDepth = False
            .AutoManage = False
            .AutoOffseason = False
            .AutoSave = False
            .AutoSim = False
            ' The season begins at game date 1, with both FirstYear and SeasonID set to 2023.
            .GameDate = 1
            .RecruitingDifficulty = 1
            .DisplayMode = 2
            .FirstYear = 2023
            .MakeGameLogs = False
            .InjuryFactor = 100
            .JobPressure = 1
            .ShowPriorSimDay = True
            .IsLinkedLeague = False
            .IsMPLeague = False
            .GameType = 0
            .NoFire = False
            .NoRatings = False
            ' The team count follows the rows actually read from Teams rather than a constant.
            .NumTeams = TeamList.Count
            .LastHTML = 0
            .SeasonID = 2023
            .SetCoachPhotoPath(My.Application.Info.DirectoryPath & "/graphics/coaches/")
            .SetCourtPath(My.Application.Info.DirectoryPath & "/graphics/courts/")
            .SetJerseyPath(My.Application.Info.DirectoryPath & "/graphics/jerseys/")
            .SetLeagueLogoPath("DDSCB.png")
            .SetLeagueName("Collegiate Basketball Association")
            .SetLogoPath(My.Application.Info.DirectoryPath & "/graphics/logos/")
            .SetMainTourn("CBA")
            .SetMainTourn16("Round of 16")
            .SetMainTourn8("Round of 8")
            .SetMainTourn4("Semifinals")
            .SetPhotoPath(My.Application.Info.DirectoryPath & "/graphics/players/")
            ' Ties the league to the abbreviation that loadQuickStart has just confirmed has no
            ' existing .cbb file.
            .SetSaveName(sNameCheck)
            .SetSecondTourn("AIT")
            .SetThirdTourn("CHI")
            .SetFourthTourn("WOL")
            .OutputPBP = False
            .StopOnEmail = True
            .StopOnInjury = True
            .TeamLoaded = 0
            ' The count comes from the CoachList created earlier in this method.
            .TotalCIDs = CoachList.Count
            .TotalPIDs = 0
            .UseQuickRecruiting = True
            .UseSound = True
            .SimStyle = 1
            .UseTransferPortal = True
            .TickerDisplay = 1
            ' The FTP fields get placeholder text rather than being left empty.
            .SetFTPPassword("none")
            .SetFTPSite("none")
            .SetFTPPath("LeagueFiles")
            .SetFTPUser("none")
            ' Clears 25 ranks by 2 values for both polls.
            For i = 1 To 25
                For x = 1 To 2
                    .SetAPPoll(0, i, x)
                    .SetWSPoll(0, i, x)
                Next x
            Next
            ' Nineteen early-season tournaments are defined by slot, each with a locked flag, logo
            ' file and name; only slots 8 and 10 start locked.
            .SetTournLocked(False, 1)
            .SetTournLogo("coachesclassic.png", 1)
            .SetTournName("Coaches Classic", 1)
            .SetTournLocked(False, 2)
            .SetTournLogo("preseason.png", 2)
            ' This name reads the second-tournament abbreviation set earlier in this block, giving
            ' "Preseason AIT Tournament", so it must stay after SetSecondTourn.
            .SetTournName("Preseason " & .GetSecondTourn & " Tournament", 2)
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
            ' These fields hold the starting selections and sort column, all set to fixed values.
            .SelectReport = 0
            .SelectList = 1
            .SelectAvail = 1
            .SelectJuco = 1
            .SelectPosition = 8
            .SelectStar = 9
            .LastColSort = 0
        End With

    End Sub
End Class
