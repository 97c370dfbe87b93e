Imports EVVITO.modUserTypes23

''' <summary>
''' Restores a saved game from a flat binary file into the program's global lists and objects.
''' LoadGameBinary23 checks that the save folder and file exist, calls GetBinary23, and then points
''' the league's graphics folders at the install directory. GetBinary23 opens the file under number
''' 1 and reads a header of counts through GetConfig23. It then calls each Get reader in a fixed
''' sequence, and each reader pulls its records from that shared file number with FileGet and
''' appends the converted objects to a global collection or fills a global object. CleanStructure23
''' supplies the empty collections these readers append to, and the team and conference record
''' blocks take their sizes from those list counts.
''' </summary>
Module modBinary23

    ''' <summary>
    ''' Each module-level collection, plus the league, config and league record objects, gets a
    ''' fresh instance. Any reference held elsewhere to an old list keeps the old data and does not
    ''' see what a later load reads.
    ''' </summary>
    Public Sub CleanStructure23()
        
        ' Every global collection is replaced with a new empty one. The count-driven loops in
        ' GetBinary23 and the record block counts depend on starting from empty lists.
        Config = New clsConfig
        AwardList = New clsAwardList
        CoachList = New clsCoachList
        ConferenceList = New clsConferenceList
        InjuryList = New clsinjuryList
        League = New clsLeague
        PlayerList = New clsPlayerList
        CurrentStatsList = New clsStatsList
        TourneyStatsList = New clsStatsList
        TeamList = New clsTeamList
        TeamStatsList = New clsTeamStatsList
        ' Game, season and career records each get their own list. GetTeamRecord23 adds one entry
        ' to each per team, so after a load the three lists have the same length.
        TeamGameRecordList = New clsTeamRecordList
        TeamSeasonRecordList = New clsTeamRecordList
        TeamCareerRecordList = New clsTeamRecordList
        ConfGameRecordList = New clsTeamRecordList
        ConfSeasonRecordList = New clsTeamRecordList
        ConfCareerRecordList = New clsTeamRecordList
        ' The league has one record object per block rather than a list. GetLeagueRecord23 fills
        ' these same instances slot by slot, so the objects created here are the ones that end up
        ' holding the loaded values.
        LeagueGameRecord = New clsTeamRecord
        LeagueSeasonRecord = New clsTeamRecord
        LeagueCareerRecord = New clsTeamRecord
        RecruitReportList = New clsRecruitReportList
        TransferList = New clsTransferList
        RecruitList = New clsRecruitList
        PlayList = New clsPlayList
        SuggestionList = New clsSuggestionList
        ' Schedule slots are indexed 1 to 142 here and in GetBinary23, so ScheduleList must allow
        ' index 142.
        For i = 1 To 142
            ScheduleList(i) = New clsScheduleList
        Next
        
    End Sub

    ''' <summary>
    ''' sFile is passed straight to Dir here and to FileOpen in GetBinary23, so it may be a full
    ''' path or one relative to the current directory. Nothing requires it to lie inside the saves
    ''' folder created below.
    ''' </summary>
    Public Sub LoadGameBinary23(ByVal sFile As String)

        ' Dir with vbDirectory returns an empty string when the folder is absent. MkDir creates
        ' only the last folder level, so app/disk must already exist.
        If Dir(My.Application.Info.DirectoryPath & "/app/disk/saves", vbDirectory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "/app/disk/saves/")
        End If

        ' If the file is missing, a toast is shown and the sub returns before anything is opened
        ' or reset. The data already in memory stays as it was.
        If Dir(sFile) = "" Then
            ' The toast text is embedded in a JavaScript call as a single-quoted literal, so a
            ' quote added to the message would break the script passed to the web view.
            g_webUI.executeJavaScript("_e.include.msgboxToast('There is no save game to load!')")
            Exit Sub
        End If

        ' The readers append to the global lists instead of replacing them. Emptying the lists is
        ' done only by CleanStructure23.
        GetBinary23(sFile)


        ' GetBinary23 catches nothing, so an exception from it leaves this sub before this block
        ' runs. After a failed load, the league keeps whatever paths GetLeague23 managed to set,
        ' or its old ones if that reader was never reached.
        With League
            ' These five folders replace the ones just read from the save in GetLeague23. Whatever
            ' court, logo, player photo, jersey and coach photo folders the save held are dropped
            ' in favour of the install directory. The league logo path keeps its saved value.
            .SetCourtPath(My.Application.Info.DirectoryPath & "/app/disk/graphics/courts/")
            .SetLogoPath(My.Application.Info.DirectoryPath & "/app/disk/graphics/logos/")
            .SetPhotoPath(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/")
            .SetJerseyPath(My.Application.Info.DirectoryPath & "/app/disk/graphics/jerseys/")
            .SetCoachPhotoPath(My.Application.Info.DirectoryPath & "/app/disk/graphics/coaches/")
        End With
    End Sub

    ''' <summary>
    ''' Drives the whole read: it opens the file, lets each reader consume its share of bytes in
    ''' sequence, and closes the file. Nothing checks that the last read ends at the end of the
    ''' file, so counts that are too small leave trailing bytes unread without any error.
    ''' </summary>
    Public Sub GetBinary23(ByVal sFile As String)
        
        ' File number 1 is fixed here, and every Get reader in this module reads from it. They
        ' only work between this FileOpen and the FileClose below. FileOpen raises an error if
        ' number 1 is already open.
        FileOpen(1, sFile, OpenMode.Binary, OpenAccess.Read)
        ' Finally closes file 1 even when a read throws part way through. The exception still
        ' reaches the caller, and any records appended before the failure stay in the global
        ' lists.
        Try
        
        ' The header has to be read first because it supplies every count used below. The
        ' exceptions are the 142 schedule slots and the record blocks, whose sizes are fixed or
        ' come from list counts.
        GetConfig23()

        Dim i As Integer
        ' j receives each schedule slot's game count straight from the file through FileGet.
        ' Because it is an Integer, each count consumes 4 bytes.
        Dim j As Integer
        Dim c As Integer

        ' Blocks are read in exactly the order they were written, with no tags or lengths between
        ' them. Reordering, adding or dropping any loop here shifts every read after it. A count
        ' of zero or less reads nothing for that block.
        For c = 1 To Config.iCoaches
            GetCoach23()
        Next

        ' The size of the player block is not just Config.iPlayers records, because each player
        ' can pull its stored game stat records right after its own record.
        For i = 1 To Config.iPlayers
            GetPlayer23()
        Next

        ' Coaches are already loaded when teams are read, but players and coaches are not linked
        ' to teams at this stage. Each reader only copies IDs as stored.
        For c = 1 To Config.iTeams
            GetTeam23()
        Next

        For c = 1 To Config.iConferences
            GetConference23()
        Next

        ' Current and tournament stats share the Stat23_Input layout. Only the order of the two
        ' loops tells the file's blocks apart.
        For c = 1 To Config.iCurrentStats
            GetCurrentStats23()
        Next

        For c = 1 To Config.iTourneyStats
            GetTourneyStats23()
        Next

        ' Team stats have no count of their own. One record is read per team, using Config.iTeams.
        For c = 1 To Config.iTeams
            GetTeamStats23()
        Next

        For c = 1 To Config.iInjuries
            GetInjuryList23()
        Next

        ' The schedule block has no count in the header. There are always 142 slots, and each slot
        ' starts with an Integer game count read into j. For example, counts 3, 0, 5 read three
        ' games into slot 1, none into slot 2 and five into slot 3.
        For c = 1 To 142
            ' A slot whose count is zero or negative runs the inner loop no times, so it costs
            ' only its 4-byte count.
            FileGet(1, j)
            For i = 1 To j
                ' The outer counter c is passed as the slot number, so every game read in this
                ' pass lands in ScheduleList(c).
                GetSchedule23(c)
            Next i
        Next

        For c = 1 To Config.iAwards
            GetAward23()
        Next

        For c = 1 To Config.iRecruitReports
            GetRecruitReports23()
        Next

        ' League settings sit between the recruit reports and the team records in the file. Moving
        ' this call shifts both neighbours.
        GetLeague23()

        ' This takes the list's count, not Config.iTeams, so it matches the number of team record
        ' sets in the file only if TeamList held no teams before this load. Any extra team makes
        ' this read 90 more records and shifts every later read.
        Dim tCount As Integer = TeamList.Count
        For c = 1 To tCount
            GetTeamRecord23()
        Next

        ' This relies on ConferenceList having started empty, in the same way as the team count
        ' above. Each conference consumes 90 records, so one extra conference shifts all later
        ' reads by 90 records.
        Dim confCount As Integer = ConferenceList.Count
        For c = 1 To confCount
            GetConferenceRecord23()
        Next

        ' The league record follows the conference records and always takes 90 reads. For example,
        ' 20 teams and 4 conferences give 1,800 and 360 reads above, and with the league's 90 that
        ' makes 2,250 record reads in all.
        GetLeagueRecord23()

        ' The last four blocks are transfers, suggestions, plays and the recruit pool. Each is
        ' sized by its own header count, and they are read in that order.
        For c = 1 To Config.iTransfers
            GetTransfer23()
        Next

        For c = 1 To Config.iSuggestions
            GetSuggestions23()
        Next

        For c = 1 To Config.iPlays
            GetPlay23()
        Next

        For c = 1 To Config.iRecruitPool
            GetRecruit23()
        Next

        AddNewTeams()

        Finally
        FileClose(1)
        End Try


    End Sub

    ''' <summary>
    ''' Only one FileGet happens here, so the order of the assignments below does not matter. The
    ''' counts it sets must be in place before GetBinary23 starts its loops.
    ''' </summary>
    Public Sub GetConfig23()

        Dim Input As Config23_Input = Nothing

        ' FileGet consumes as many bytes as the layout of Config23_Input defines. The same holds
        ' for every input type read in this module, so changing a field in any of those types
        ' changes the file format.
        FileGet(1, Input)

        ' Config.iTeams sizes two blocks in GetBinary23, the teams and the team stats. Every other
        ' count sizes exactly one block.
        Config.iAwards = Input.iAwards
        Config.iCoaches = Input.iCoaches
        Config.iConferences = Input.iConferences
        Config.iCurrentStats = Input.iCurrentStats
        Config.iInjuries = Input.iInjuries
        Config.iPlayers = Input.iPlayers
        Config.iPlays = Input.iPlays
        Config.iRecruitPool = Input.iRecruitPool
        Config.iSuggestions = Input.iSuggestions
        Config.iTeams = Input.iTeams
        Config.iTransfers = Input.iTransfers
        Config.iTourneyStats = Input.iTourneyStats
        Config.iRecruitReports = Input.iRecruitReports

    End Sub

    ''' <summary>
    ''' Reads one coach record and appends a new clsCoach to CoachList, so a coach's position in the
    ''' list follows its order in the file. CoachID is copied as stored, and nothing here checks it
    ''' against the list position or for duplicates.
    ''' </summary>
    Public Sub GetCoach23()

        Dim Input As New Coach23_Input
        Dim c As Integer

        Dim lCoach As New clsCoach

        ' A single FileGet fills every field of Input, including the fixed arrays used below. The
        ' rest of the sub only copies values from Input into lCoach.
        FileGet(1, Input)

        With lCoach
            .Academics = Input.Academics
            .AllAmericanPlayers = Input.AllAmericanPlayers
            .AllConfPlayers = Input.AllConfPlayers
            .AlmaMater = Input.AlmaMater
            .Ambition = Input.Ambition
            .CareerEarnings = Input.CareerEarnings
            .Championships = Input.Championships
            .CoachAge = Input.CoachAge
            .CoachExperience = Input.CoachExperience
            .CoachID = Input.CoachID
            .CoachLosses = Input.CoachLosses
            .SetCoachPassword(Input.CoachPassword)
            .SetCoachPhoto(Input.CoachPhoto)
            .CoachWins = Input.CoachWins
            .ConfChamps = Input.ConfChamps
            .ConfCOY = Input.ConfCOY
            .ContractPerYear = Input.ContractPerYear
            .ContractYears = Input.ContractYears
            .CrashDefReb = Input.CrashDefReb
            .CrashOffReb = Input.CrashOffReb
            .CurrentRep = Input.CurrentRep
            .DefIntensity = Input.DefIntensity
            ' These two-slot coach arrays are indexed 1 and 2.
            .SetDefSkill(Input.DefSkill(1), 1)
            .SetDefSkill(Input.DefSkill(2), 2)
            .Destiny = Input.Destiny
            .SetDevPlayer(Input.DevPlayer(1), 1)
            .SetDevPlayer(Input.DevPlayer(2), 2)
            .DevPoints = Input.DevPoints
            .Discipline = Input.Discipline
            .DraftedPlayers = Input.DraftedPlayers
            .Final4s = Input.Final4s
            .FireRating = Input.FireRating
            .SetFirstName(Input.FirstName)
            .FullCtD = Input.FullCtD
            .HistoricalRep = Input.HistoricalRep
            .Integrity = Input.Integrity
            ' IsHuman is copied from the file like any other field, so which coaches count as
            ' human is decided entirely by the save.
            .IsHuman = Input.IsHuman
            .SetLastName(Input.LastName)
            .Level = Input.Level
            .MainDef = Input.MainDef
            .MainPress = Input.MainPress
            .MainTournAppear = Input.MainTournAppear
            .Mentor = Input.Mentor
            .NationalCOY = Input.NationalCOY
            .NationalPOYs = Input.NationalPOYs
            .NormalOff = Input.NormalOff
            .OffFocus = Input.OffFocus
            .OffPace = Input.OffPace
            .SetOffSkill(Input.OffSkill(1), 1)
            .SetOffSkill(Input.OffSkill(2), 2)
            ' There are 50 pipeline slots and 100 protégé slots, both indexed from 1.
            For c = 1 To 50
                .SetPipeline(Input.Pipeline(c), c)
            Next
            .PlayerPref = Input.PlayerPref
            For c = 1 To 100
                .SetProteges(Input.Proteges(c), c)
            Next c
            .IsProtege = Input.IsProtege
            .RecPoints = Input.RecPoints
            .Rotation = Input.Rotation
            .SetRecruiting(Input.Recruiting(1), 1)
            .SetRecruiting(Input.Recruiting(2), 2)
            .SetScouting(Input.Scouting(1), 1)
            .SetScouting(Input.Scouting(2), 2)
            .ScoutPoints = Input.ScoutPoints
            .SecondTournAppear = Input.SecondTournAppear
            .SecondTournChamps = Input.SecondTournChamps
            .ThirdTournAppear = Input.ThirdTournAppear
            .ThirdTournChamps = Input.ThirdTournChamps
            .FourthTournAppear = Input.FourthTournAppear
            .FourthTournChamps = Input.FourthTournChamps
            .Sweet16s = Input.Sweet16s
            ' TeamID is stored as read. Teams are read later in GetBinary23, so the ID cannot be
            ' checked against TeamList while coaches load.
            .TeamID = Input.TeamID
            .Temper = Input.Temper
            .TransOff = Input.TransOff
            .TwentyWinSeasons = Input.TwentyWinSeasons
            .UniqueCID = Input.UniqueCID
            .ZoneD = Input.ZoneD
            .CoachStyle = Input.CoachStyle
            ' VactionMode is not read from the save. Every loaded coach starts with it off.
            .VactionMode = False


        End With

        CoachList.Add(lCoach)

    End Sub

    ''' <summary>
    ''' Reads one conference and appends it to ConferenceList. The final size of that list later
    ''' decides how many conference record blocks GetBinary23 reads.
    ''' </summary>
    Public Sub GetConference23()

        Dim Input As New Conference23_Input

        Dim lConf As New clsConference
        Dim c As Integer

        FileGet(1, Input)

        With lConf
            .SetConfAbbrev(Input.ConfAbbrev)
            .ConferenceID = Input.ConferenceID
            .SetConfName(Input.ConfName)
            .ConfTourn = Input.ConfTourn
            .SetConfType(Input.ConfType)
            ' Conferences store two division names and up to 16 team slots.
            For c = 1 To 2
                .SetDivName(Input.DivName(c), c)
            Next
            ' The conference's own logo path keeps its saved value. LoadGameBinary23 resets only
            ' the league-level folders.
            .SetLogoPath(Input.LogoPath)
            .NumDiv = Input.NumDiv
            .NumInTourn = Input.NumInTourn
            ' NumTeams is copied on its own, and all 16 team slots below are loaded whatever
            ' NumTeams holds, so unused slots keep whatever the file stored.
            .NumTeams = Input.NumTeams
            .Prestige = Input.Prestige
            For c = 1 To 16
                .SetTeams(Input.Teams(c), c)
            Next
            .SetTournType(Input.TournType)
        End With

        ConferenceList.Add(lConf)

    End Sub

    ''' <summary>
    ''' Reads one player plus that player's stored game stat records. The player is appended to
    ''' PlayerList only after those records have been consumed.
    ''' </summary>
    Public Sub GetPlayer23()


        Dim Input As New Player23_Input
        Dim lPlayer As New clsPlayer
        Dim i As Integer
        Dim g As Integer

        FileGet(1, Input)

        With lPlayer
            .Age = Input.Age
            .AttitudeC = Input.AttitudeC
            .AttitudeT = Input.AttitudeT
            .Consistency = Input.Consistency
            .Country = Input.Country
            .Credits = Input.Credits
            .CreditsPot = Input.CreditsPot
            .DayInjured = Input.DayInjured
            .Declaring = Input.Declaring
            .DepthC = Input.DepthC
            .DepthPF = Input.DepthPF
            .DepthPG = Input.DepthPG
            .DepthSF = Input.DepthSF
            .DepthSG = Input.DepthSG
            .Destiny = Input.Destiny
            .SetDisplayHeight(Input.DisplayHeight)
            .DoubleDoubles = Input.DoubleDoubles
            .Durability = Input.Durability
            .Endurance = Input.Endurance
            .Experience = Input.Experience
            .SetFirstName(Input.FirstName)
            .GPA = Input.GPA
            .HasTransferred = Input.HasTransferred
            .Height = Input.Height
            .HighAssists = Input.HighAssists
            .HighBlocks = Input.HighBlocks
            .HighPoints = Input.HighPoints
            .HighRebounds = Input.HighRebounds
            .SetHighSchool(Input.HighSchool)
            .HighSteals = Input.HighSteals
            .SetHomeState(Input.HomeState)
            .SetHomeTown(Input.HomeTown)
            ' InjuryID is copied as a raw value. InjuryList is filled later in GetBinary23, so no
            ' lookup against it is possible here.
            .InjuryID = Input.InjuryID
            .InjuryLength = Input.InjuryLength
            .JerseyNum = Input.JerseyNum
            .SetLastName(Input.LastName)
            .ModelNumber = Input.ModelNumber
            .MonthG = Input.MonthG
            .MonthScore = Input.MonthScore
            .Personality = Input.Personality
            .SetPhoto(Input.Photo)
            ' PlayerID and UniquePID are both copied as read. Neither is checked against the
            ' players already loaded for duplicates.
            .PlayerID = Input.PlayerID
            .PlayerOfGame = Input.PlayerOfGame
            .PlayerOfMonth = Input.PlayerOfMonth
            .PlayerOfWeek = Input.PlayerOfWeek
            .PlayingTime = Input.PlayingTime
            .Popularity = Input.Popularity
            .Position = Input.Position
            .PrefDrive = Input.PrefDrive
            .PrefDunk = Input.PrefDunk
            .PrefJumper = Input.PrefJumper
            .PrefPerim = Input.PrefPerim
            .PrefPost = Input.PrefPost
            .Redshirt = Input.Redshirt
            .RedshirtMed = Input.RedshirtMed
            .RedshirtUsed = Input.RedshirtUsed
            .Rhythm = Input.Rhythm
            .RookieOfMonth = Input.RookieOfMonth
            .SAT = Input.SAT
            .Scholarship = Input.Scholarship
            ' Player rating arrays have four slots each, indexed from 1. The awareness arrays
            ' below have ten.
            For i = 1 To 4
                .SetScoutedCredits(Input.ScoutedCredits(i), i)
                .SetScoutedPotential(Input.ScoutedPotential(i), i)
                .SetAthletic(Input.Athletic(i), i)
                .SetBballIQ(Input.BballIQ(i), i)
                .SetBlock(Input.Block(i), i)
                .SetDefender(Input.Defender(i), i)
                .SetDiscipline(Input.Discipline(i), i)
                .SetDReb(Input.DReb(i), i)
                .SetDrawFoul(Input.DrawFoul(i), i)
                .SetFGD(Input.FGD(i), i)
                .SetFGI(Input.FGI(i), i)
                .SetFGJ(Input.FGJ(i), i)
                .SetFG3(Input.FG3(i), i)
                .SetFT(Input.FT(i), i)
                .SetHandling(Input.Handling(i), i)
                .SetOReb(Input.OReb(i), i)
                .SetPassing(Input.Passing(i), i)
                .SetScoring(Input.Scoring(i), i)
                .SetSteal(Input.Steal(i), i)

            Next
            For i = 1 To 10
                .SetDefenseAware(Input.DefenseAware(i), i)
                .SetOffenseAware(Input.OffenseAware(i), i)
            Next
            .SubOut = Input.SubOut
            ' TeamID is copied before any team exists in TeamList, because players come before
            ' teams in the file.
            .TeamID = Input.TeamID
            .TimeInjured = Input.TimeInjured
            .TripleDoubles = Input.TripleDoubles
            .UniquePID = Input.UniquePID
            .WeekG = Input.WeekG
            .WeekScore = Input.WeekScore
            .Weight = Input.Weight
            .WorkEthic = Input.WorkEthic

            ' A player's game stat records sit right after that player's own record in the file.
            ' GamesStored from that record says how many follow. A player with zero stored games
            ' consumes only its own record.
            For g = 1 To Input.GamesStored
                ' GamesStored is read once from Input, so the loop count is fixed before the first
                ' call. Each pass hands the same lPlayer to modBinary.GetPlayerGameStats.
                modBinary.GetPlayerGameStats(lPlayer)
            Next
        End With

        PlayerList.Add(lPlayer)

    End Sub

    ''' <summary>
    ''' Reads one game stat record and appends it to the given player's clsGameStatsList. FileGet
    ''' runs before oPlayer is touched, so passing Nothing still consumes a record and then fails
    ''' with a NullReferenceException at the Add.
    ''' </summary>
    Public Sub GetPlayerGameStats23(ByVal oPlayer As clsPlayer)

        Dim Input As New GameStat23_Input
        Dim lStat As New clsGameStat

        FileGet(1, Input)
        With lStat
            .Assists = Input.Assists
            .Blocks = Input.Blocks
            .GameDate = Input.GameDate
            .DRebs = Input.DRebs
            .FG3PA = Input.FG3PA
            .FG3PM = Input.FG3PM
            .FGA = Input.FGA
            .FGM = Input.FGM
            .Fouls = Input.Fouls
            .FTA = Input.FTA
            .FTM = Input.FTM
            .SetGameID(Input.GameID)
            .HomeID = Input.HomeID
            .Minutes = Input.Minutes
            .SetOpponent(Input.Opponent)
            .OpponentID = Input.OpponentID
            .ORebs = Input.ORebs
            .PlayerID = Input.PlayerID
            .PlusMinus = Input.PlusMinus
            .Points = Input.Points
            .Position = Input.Position
            .Rookie = Input.Rookie
            .Starter = Input.Starter
            .StartingPosition = Input.StartingPosition
            .Steals = Input.Steals
            .SetTeam(Input.Team)
            .TeamID = Input.TeamID
            .Turnovers = Input.Turnovers
            .VisitorID = Input.VisitorID
        End With

        oPlayer.clsGameStatsList.Add(lStat)

    End Sub

    ''' <summary>
    ''' Reads one team and appends it to TeamList. The size of that list afterwards is what
    ''' GetBinary23 uses as the number of team record blocks.
    ''' </summary>
    Public Sub GetTeam23()

        Dim Input As New Team23_Input
        Dim i As Integer
        Dim c As Integer
        Dim lTeam As New clsTeam

        FileGet(1, Input)

        With lTeam
            .Academics = Input.Academics
            .SetAlternateJerseyPath(Input.AlternateJerseyPath)
            ' AssignedCoach values are copied as read. Coaches are already loaded at this point,
            ' but no link to CoachList is made here.
            For i = 1 To 3
                .SetAssignedCoach(Input.AssignedCoach(i), i)
            Next
            .SetArena(Input.Arena)
            .SetAwayJerseyPath(Input.AwayJerseyPath)
            .AwayLosses = Input.AwayLosses
            .AwayWins = Input.AwayWins
            .BracketBuster = Input.BracketBuster
            ' The call list, watch list and coach-called arrays share one 50-slot index, so entry
            ' i in each refers to the same position.
            For i = 1 To 50
                .SetCallList(Input.CallList(i), i)
                .SetWatchList(Input.WatchList(i), i)
                .SetCoachCalled(Input.CoachCalled(i), i)
            Next
            ' The scouting arrays differ in size: 10 game tape slots, 3 live scouting slots, 4
            ' visit and pitch slots, 3 hosting slots and 8 stored camp visit slots, all indexed
            ' from 1.
            For i = 1 To 10
                .SetGameTapes(Input.GameTapes(i), i)
            Next
            For i = 1 To 3
                .SetScoutLive(Input.ScoutLive(i), i)
            Next
            For i = 1 To 4
                .SetVisiting(Input.Visiting(i), i)
                .SetVisitPitch(Input.VisitPitch(i), i)
            Next
            For i = 1 To 3
                .SetHosting(Input.Hosting(i), i)
            Next
            For i = 1 To 8
                .SetCampVisit(Input.CampVisit(i), i)
            Next
            ' Only eight camp visit slots are stored. The ninth is always cleared on load.
            .SetCampVisit(False, 9)
            .Capacity = Input.Capacity
            .SetCityName(Input.CityName)
            ' The four coach IDs line up by index with the four offering, salary and years slots.
            For i = 1 To 4
                .SetCoachID(Input.CoachID(i), i)
                .SetCoachOffering(Input.CoachOffering(i), i)
                .SetCoachOfferSalary(Input.CoachOfferSalary(i), i)
                .SetCoachOfferYears(Input.CoachOfferYears(i), i)
            Next
            .ConferenceID = Input.ConferenceID
            .ConfID_Orig = Input.ConfID_Orig
            .ConfLosses = Input.ConfLosses
            .ConfWins = Input.ConfWins
            ' The court, logo and jersey paths stored on each team keep their saved values.
            ' LoadGameBinary23 replaces only the league-level folders.
            .SetCourtPath(Input.CourtPath)
            .CurrentBudget = Input.CurrentBudget
            .CurrentPrestige = Input.CurrentPrestige
            .DivisionID = Input.DivisionID
            .Facilities = Input.Facilities
            .FacAmenityRank = Input.FacAmenityRank
            .FacAmenitySpend = Input.FacAmenitySpend
            .FacTrainRank = Input.FacTrainRank
            .FacTrainSpend = Input.FacTrainSpend
            .FacWellnessRank = Input.FacWellnessRank
            .FacWellnessSpend = Input.FacWellnessSpend
            .HistoricalPrestige = Input.HistoricalPrestige
            .SetHomeJerseyPath(Input.HomeJerseyPath)
            .HomeLosses = Input.HomeLosses
            .HomeWins = Input.HomeWins
            ' HumanOwned is copied as stored, separately from the IsHuman flag on coaches, and the
            ' two are not checked against each other.
            .HumanOwned = Input.HumanOwned
            .SetLogoPath(Input.LogoPath)
            .Losses = Input.Losses
            .SetMascotName(Input.MascotName)
            .NCRival = Input.NCRival
            .NormalOff = Input.NormalOff
            .NoScholYearsLeft = Input.NoScholYearsLeft
            .NoTournYearsLeft = Input.NoTournYearsLeft
            .NumberColorAlternate = Input.NumberColorAlternate
            .NumberColorAway = Input.NumberColorAway
            .NumberColorHome = Input.NumberColorHome
            ' NumPlayers is copied on its own, and all 15 roster slots below are loaded whatever
            ' it holds.
            .NumPlayers = Input.NumPlayers
            .NumRedshirt = Input.NumRedshirt
            .OffFocus = Input.OffFocus
            .OffPace = Input.OffPace
            .OrigBudget = Input.OrigBudget
            .OutlineColorAlternate = Input.OutlineColorAlternate
            .OutlineColorAway = Input.OutlineColorAway
            .OutlineColorHome = Input.OutlineColorHome
            ' PracticeSet has 20 slots, RecReport 14, TeamGoals 5 and TransferContact 40, each
            ' indexed from 1.
            For c = 1 To 20
                .SetPracticeSet(Input.PracticeSet(c), c)
            Next
            .PressOpt = Input.PressOpt
            .PrimeColor = Input.PrimeColor
            .QuestionsLeft = Input.QuestionsLeft
            .Rank = Input.Rank
            For c = 1 To 14
                .SetRecReport(Input.RecReport(c), c)
            Next
            .RPI = Input.RPI
            .RPIRank = Input.RPIRank
            .ScheduleLevel = Input.ScheduleLevel
            .ScholarshipsAvail = Input.ScholarshipsAvail
            .SetSchoolName(Input.SchoolName)
            .SecondColor = Input.SecondColor
            .SetState(Input.State)
            .SetTeamAbbrev(Input.TeamAbbrev)
            .TeamChampionships = Input.TeamChampionships
            .TeamConfChamp = Input.TeamConfChamp
            .TeamFinal4s = Input.TeamFinal4s
            For c = 1 To 5
                .SetTeamGoals(Input.TeamGoals(c), c)
            Next
            .TeamID = Input.TeamID
            .TeamLosses = Input.TeamLosses
            .TeamMainTournAppear = Input.TeamMainTournAppear
            .SetTeamPassword(Input.TeamPassword)
            .TeamSecondTournAppear = Input.TeamSecondTournAppear
            .TeamSecondTournChamps = Input.TeamSecondTournChamps
            .TeamThirdTournAppear = Input.TeamThirdTournAppear
            .TeamThirdTournChamps = Input.TeamThirdTournChamps
            .TeamFourthTournAppear = Input.TeamFourthTournAppear
            .TeamFourthTournChamps = Input.TeamFourthTournChamps
            .TeamSweet16s = Input.TeamSweet16s
            .TeamWins = Input.TeamWins
            For c = 1 To 40
                .SetTransferContact(Input.TransferContact(c), c)
            Next
            .TransOff = Input.TransOff
            ' WinPct is copied as stored, not worked out from Wins and Losses, so it matches them
            ' only if the file did.
            .WinPct = Input.WinPct
            .Wins = Input.Wins
            ' There is one win slot and one loss slot per opponent position, 1 to 363, which makes
            ' 726 values per team.
            For c = 1 To 363
                .SetvsTeamW(Input.vsTeamW(c), c)
                .SetvsTeamL(Input.vsTeamL(c), c)
            Next
            ' There are 15 roster slots, each with a matching depth chart slot.
            For i = 1 To 15
                .SetCurrentPlayers(Input.CurrentPlayers(i), i)
                .SetDepthChart(Input.DepthChart(i), i)
            Next
            ' SubMatrix is 5 rows by 22 columns, read row by row.
            For i = 1 To 5
                For c = 1 To 22
                    .SetSubMatrix(Input.SubMatrix(i, c), i, c)
                    .SetLockedMatrix(Input.SubMatrix(i, c), i, c)
                Next
            Next
            ' Defense sets, offense sets and playbook share one 10-slot index, so entry i in each
            ' is loaded in the same pass.
            For i = 1 To 10
                .SetDefenseSets(Input.DefenseSets(i), i)
                .SetOffenseSets(Input.OffenseSets(i), i)
                .SetPlaybook(Input.Playbook(i), i)
            Next
        End With

        TeamList.Add(lTeam)

    End Sub

    ''' <summary>
    ''' Each team stores three blocks in a fixed order: game, season, career. Each block is 30 reads
    ''' of TeamRecord23_Input with 17 slots per read, so one team costs 90 reads. Twelve teams cost
    ''' 1,080.
    ''' </summary>
    Public Sub GetTeamRecord23()

        ' One Input buffer serves all 90 reads. Each FileGet overwrites it, so every value is
        ' copied out before the next read.
        Dim Input As New TeamRecord23_Input
        Dim lRecord As New clsTeamRecord
        Dim i As Integer
        Dim c As Integer

        For i = 1 To 30
            FileGet(1, Input)
            ' TeamID is reassigned on each of the 30 reads, so the ID kept is the one from the
            ' 30th entry.
            lRecord.TeamID = Input.ID
            ' lRecord(i) uses the record's default indexed member, so slot i of the block receives
            ' read i. The seven setters copy all 17 entries of each read, which is 119 calls per
            ' read.
            With lRecord(i)
                For c = 1 To 17
                    .BinarySetFName(c, Input.FirstName(c))
                    .BinarySetLName(c, Input.LastName(c))
                    .BinarySetValue(c, Input.dValue(c))
                    .BinarySetHome(c, Input.iHome(c))
                    .BinarySetOpp(c, Input.iOpp(c))
                    .BinarySetTeam(c, Input.iTeam(c))
                    .BinarySetYear(c, Input.iYear(c))
                Next
            End With
        Next
        ' A fresh object is created after each Add so the next block does not write into the
        ' record just stored.
        TeamGameRecordList.Add(lRecord)
        lRecord = Nothing
        lRecord = New clsTeamRecord


        For i = 1 To 30
            FileGet(1, Input)
            lRecord.TeamID = Input.ID
            With lRecord(i)
                For c = 1 To 17
                    .BinarySetFName(c, Input.FirstName(c))
                    .BinarySetLName(c, Input.LastName(c))
                    .BinarySetValue(c, Input.dValue(c))
                    .BinarySetHome(c, Input.iHome(c))
                    .BinarySetOpp(c, Input.iOpp(c))
                    .BinarySetTeam(c, Input.iTeam(c))
                    .BinarySetYear(c, Input.iYear(c))
                Next
            End With
        Next
        ' The season block starts where the game block's 30 reads ended, and the career block
        ' starts where this one ends.
        TeamSeasonRecordList.Add(lRecord)
        lRecord = Nothing
        lRecord = New clsTeamRecord

        For i = 1 To 30
            FileGet(1, Input)
            lRecord.TeamID = Input.ID
            With lRecord(i)
                For c = 1 To 17
                    .BinarySetFName(c, Input.FirstName(c))
                    .BinarySetLName(c, Input.LastName(c))
                    .BinarySetValue(c, Input.dValue(c))
                    .BinarySetHome(c, Input.iHome(c))
                    .BinarySetOpp(c, Input.iOpp(c))
                    .BinarySetTeam(c, Input.iTeam(c))
                    .BinarySetYear(c, Input.iYear(c))
                Next
            End With

        Next
        ' Each call adds exactly one entry to the game, season and career lists, so entry k in all
        ' three lists comes from the k-th team record set in the file.
        TeamCareerRecordList.Add(lRecord)

    End Sub

    ''' <summary>
    ''' This uses the same three-block, 90-read layout as a team, stored into the conference record
    ''' lists.
    ''' </summary>
    Public Sub GetConferenceRecord23()

        Dim Input As New TeamRecord23_Input
        Dim lRecord As New clsTeamRecord
        Dim i As Integer
        Dim c As Integer

        For i = 1 To 30
            FileGet(1, Input)
            lRecord.TeamID = Input.ID
            With lRecord(i)
                For c = 1 To 17
                    .BinarySetFName(c, Input.FirstName(c))
                    .BinarySetLName(c, Input.LastName(c))
                    .BinarySetValue(c, Input.dValue(c))
                    .BinarySetHome(c, Input.iHome(c))
                    .BinarySetOpp(c, Input.iOpp(c))
                    .BinarySetTeam(c, Input.iTeam(c))
                    .BinarySetYear(c, Input.iYear(c))
                Next
            End With
        Next
        ' Each call adds one entry to each of the three conference lists, so entry k in all three
        ' comes from the k-th conference record set.
        ConfGameRecordList.Add(lRecord)
        lRecord = Nothing
        lRecord = New clsTeamRecord


        For i = 1 To 30
            FileGet(1, Input)
            lRecord.TeamID = Input.ID
            With lRecord(i)
                For c = 1 To 17
                    .BinarySetFName(c, Input.FirstName(c))
                    .BinarySetLName(c, Input.LastName(c))
                    .BinarySetValue(c, Input.dValue(c))
                    .BinarySetHome(c, Input.iHome(c))
                    .BinarySetOpp(c, Input.iOpp(c))
                    .BinarySetTeam(c, Input.iTeam(c))
                    .BinarySetYear(c, Input.iYear(c))
                Next
            End With
        Next
        ConfSeasonRecordList.Add(lRecord)
        lRecord = Nothing
        lRecord = New clsTeamRecord

        For i = 1 To 30
            FileGet(1, Input)
            lRecord.TeamID = Input.ID
            With lRecord(i)
                For c = 1 To 17
                    .BinarySetFName(c, Input.FirstName(c))
                    .BinarySetLName(c, Input.LastName(c))
                    .BinarySetValue(c, Input.dValue(c))
                    .BinarySetHome(c, Input.iHome(c))
                    .BinarySetOpp(c, Input.iOpp(c))
                    .BinarySetTeam(c, Input.iTeam(c))
                    .BinarySetYear(c, Input.iYear(c))
                Next
            End With

        Next
        ConfCareerRecordList.Add(lRecord)

    End Sub

    ''' <summary>
    ''' The league stores one more set of the same three blocks, 90 reads in all. It writes into the
    ''' existing LeagueGameRecord, LeagueSeasonRecord and LeagueCareerRecord objects instead of new
    ''' ones, so those must already exist.
    ''' </summary>
    Public Sub GetLeagueRecord23()

        Dim Input As New TeamRecord23_Input
        Dim lRecord As New clsTeamRecord
        Dim i As Integer
        Dim c As Integer


        ' Each of the 30 slots is overwritten in place through .Item(i), so earlier values in
        ' these objects are replaced rather than appended to. TeamID ends with the value from the
        ' 30th read.
        With LeagueGameRecord
            For i = 1 To 30
                FileGet(1, Input)
                .TeamID = Input.ID
                With .Item(i)
                    For c = 1 To 17
                        .BinarySetFName(c, Input.FirstName(c))
                        .BinarySetLName(c, Input.LastName(c))
                        .BinarySetValue(c, Input.dValue(c))
                        .BinarySetHome(c, Input.iHome(c))
                        .BinarySetOpp(c, Input.iOpp(c))
                        .BinarySetTeam(c, Input.iTeam(c))
                        .BinarySetYear(c, Input.iYear(c))
                    Next
                End With
            Next
        End With

        ' Game, season and career blocks share one layout, so swapping any two of these With
        ' blocks would load data into the wrong object without any error.
        With LeagueSeasonRecord
            For i = 1 To 30
                FileGet(1, Input)
                .TeamID = Input.ID
                With .Item(i)
                    For c = 1 To 17
                        .BinarySetFName(c, Input.FirstName(c))
                        .BinarySetLName(c, Input.LastName(c))
                        .BinarySetValue(c, Input.dValue(c))
                        .BinarySetHome(c, Input.iHome(c))
                        .BinarySetOpp(c, Input.iOpp(c))
                        .BinarySetTeam(c, Input.iTeam(c))
                        .BinarySetYear(c, Input.iYear(c))
                    Next
                End With

            Next
        End With

        With LeagueCareerRecord
            For i = 1 To 30
                FileGet(1, Input)
                .TeamID = Input.ID
                With .Item(i)
                    For c = 1 To 17
                        .BinarySetFName(c, Input.FirstName(c))
                        .BinarySetLName(c, Input.LastName(c))
                        .BinarySetValue(c, Input.dValue(c))
                        .BinarySetHome(c, Input.iHome(c))
                        .BinarySetOpp(c, Input.iOpp(c))
                        .BinarySetTeam(c, Input.iTeam(c))
                        .BinarySetYear(c, Input.iYear(c))
                    Next
                End With

            Next
        End With


    End Sub

    ''' <summary>
    ''' Reads one season stat line and appends it to CurrentStatsList. Per-game values such as APG,
    ''' PPG and MPG are copied as stored, not recomputed from the totals, so they agree with the
    ''' totals only if the file did.
    ''' </summary>
    Public Sub GetCurrentStats23()
        Dim Input As New Stat23_Input
        Dim lStat As New clsStat
        Dim i As Integer

        FileGet(1, Input)

        With lStat
            .APG = Input.APG
            .Assists = Input.Assists
            .Blocks = Input.Blocks
            .BPG = Input.BPG
            .DoubleDoubles = Input.DoubleDoubles
            .DQ = Input.DQ
            .DRebs = Input.DRebs
            .dRPG = Input.dRPG
            .FG3PA = Input.FG3PA
            .FG3PM = Input.FG3PM
            .FG3PPct = Input.FG3PPct
            .FGA = Input.FGA
            .FGM = Input.FGM
            .FGPct = Input.FGPct
            .FTA = Input.FTA
            .FTM = Input.FTM
            .FTPct = Input.FTPct
            .G = Input.G
            .GS = Input.GS
            .Minutes = Input.Minutes
            .MPG = Input.MPG
            .ORebs = Input.ORebs
            .ORPG = Input.ORPG
            .PlayerID = Input.PlayerID
            .Points = Input.Points
            .PPG = Input.PPG
            .RPG = Input.RPG
            .SeasonID = Input.SeasonID
            .SPG = Input.SPG
            .Steals = Input.Steals
            .SetTeam(Input.Team)
            .TOPG = Input.TOPG
            .TripleDoubles = Input.TripleDoubles
            .Turnovers = Input.Turnovers
            .Ejections = Input.Ejections
            .Fouls = Input.Fouls
            .Touches = Input.Touches
            .OnFloor = Input.OnFloor
            .OffFloor = Input.OffFloor
            .DrivesFaced = Input.DrivesFaced
            .DrivesStopped = Input.DrivesStopped
            .ShotsFaced = Input.ShotsFaced
            .PointsAllowed = Input.PointsAllowed
            .TOForced = Input.TOForced
            .Charges = Input.Charges
            .Techs = Input.Techs
            ' FGLocA and FGLocM are filled pairwise over the same 16 slots, so entry i in each
            ' refers to the same slot.
            For i = 1 To 16
                .SetFGLocA(Input.FGLocA(i), i)
                .SetFGLocM(Input.FGLocM(i), i)
            Next
            .TournamentID = Input.TournamentID

        End With

        CurrentStatsList.Add(lStat)

    End Sub

    ''' <summary>
    ''' The field copying here is identical to GetCurrentStats23, and only the target list differs.
    ''' A change to the field list of either reader has to be made in the other as well.
    ''' </summary>
    Public Sub GetTourneyStats23()

        Dim Input As New Stat23_Input
        Dim lStat As New clsStat
        Dim i As Integer

        FileGet(1, Input)

        With lStat
            .APG = Input.APG
            .Assists = Input.Assists
            .Blocks = Input.Blocks
            .BPG = Input.BPG
            .DoubleDoubles = Input.DoubleDoubles
            .DQ = Input.DQ
            .DRebs = Input.DRebs
            .dRPG = Input.dRPG
            .FG3PA = Input.FG3PA
            .FG3PM = Input.FG3PM
            .FG3PPct = Input.FG3PPct
            .FGA = Input.FGA
            .FGM = Input.FGM
            .FGPct = Input.FGPct
            .FTA = Input.FTA
            .FTM = Input.FTM
            .FTPct = Input.FTPct
            .G = Input.G
            .GS = Input.GS
            .Minutes = Input.Minutes
            .MPG = Input.MPG
            .ORebs = Input.ORebs
            .ORPG = Input.ORPG
            .PlayerID = Input.PlayerID
            .Points = Input.Points
            .PPG = Input.PPG
            .RPG = Input.RPG
            .SeasonID = Input.SeasonID
            .SPG = Input.SPG
            .Steals = Input.Steals
            .SetTeam(Input.Team)
            .TOPG = Input.TOPG
            .TripleDoubles = Input.TripleDoubles
            .Turnovers = Input.Turnovers
            .Ejections = Input.Ejections
            .Fouls = Input.Fouls
            .Touches = Input.Touches
            .OnFloor = Input.OnFloor
            .OffFloor = Input.OffFloor
            .DrivesFaced = Input.DrivesFaced
            .DrivesStopped = Input.DrivesStopped
            .ShotsFaced = Input.ShotsFaced
            .PointsAllowed = Input.PointsAllowed
            .TOForced = Input.TOForced
            .Charges = Input.Charges
            .Techs = Input.Techs
            For i = 1 To 16
                .SetFGLocA(Input.FGLocA(i), i)
                .SetFGLocM(Input.FGLocM(i), i)
            Next
            .TournamentID = Input.TournamentID

        End With

        TourneyStatsList.Add(lStat)

    End Sub

    ''' <summary>
    ''' Reads one team stat record and appends it to TeamStatsList. TeamID and TeamName are copied
    ''' as stored, and nothing ties either to TeamList here.
    ''' </summary>
    Public Sub GetTeamStats23()

        Dim Input As New TeamStat23_Input
        Dim lStat As New clsTeamStat

        Dim i As Integer
        Dim c As Integer

        FileGet(1, Input)

        With lStat
            .OpponentAssists = Input.OpponentAssists
            .OpponentBlocks = Input.OpponentBlocks
            .OpponentFG3PA = Input.OpponentFG3PA
            .OpponentFG3PM = Input.OpponentFG3PM
            .OpponentFGA = Input.OpponentFGA
            .OpponentFGM = Input.OpponentFGM
            .OpponentFTA = Input.OpponentFTA
            .OpponentFTM = Input.OpponentFTM
            .OpponentPoints = Input.OpponentPoints
            .OpponentDefRebounds = Input.OpponentDefRebounds
            .OpponentOffRebounds = Input.OpponentOffRebounds
            .OpponentSteals = Input.OpponentSteals
            .OpponentTurnovers = Input.OpponentTurnovers
            .TeamAssists = Input.TeamAssists
            .TeamBlocks = Input.TeamBlocks
            .TeamFG3PA = Input.TeamFG3PA
            .TeamFG3PM = Input.TeamFG3PM
            .TeamFGA = Input.TeamFGA
            .TeamFGM = Input.TeamFGM
            .TeamFTA = Input.TeamFTA
            .TeamFTM = Input.TeamFTM
            .TeamG = Input.TeamG
            .TeamID = Input.TeamID
            .SetTeamName(Input.TeamName)
            .TeamPoints = Input.TeamPoints
            .TeamDefRebounds = Input.TeamDefRebounds
            .TeamOffRebounds = Input.TeamOffRebounds
            .TeamSteals = Input.TeamSteals
            .TeamTurnovers = Input.TeamTurnovers
            ' Each team stat record carries 5 by 500 lineup combos plus 22 by 500 lineup stats.
            ' That is 2,500 + 11,000 = 13,500 cells per team.
            For i = 1 To 5
                ' The first index of LineupCombo runs 1 to 5 and the second 1 to 500. The setter
                ' receives them in that same order.
                For c = 1 To 500
                    .SetLineupCombo(Input.LineupCombo(i, c), i, c)
                Next
            Next
            For i = 1 To 22
                For c = 1 To 500
                    .SetLineupStat(Input.LineupStat(i, c), i, c)
                Next
            Next
        End With

        TeamStatsList.Add(lStat)
    End Sub

    ''' <summary>
    ''' Reads one injury definition and appends it to InjuryList. The Eff fields are copied as read,
    ''' with no range check.
    ''' </summary>
    Public Sub GetInjuryList23()

        Dim Input As New Injury23_Input
        Dim lInjury As New clsInjury

        FileGet(1, Input)

        With lInjury
            .InjuryID = Input.InjuryID
            .SetInjuryName(Input.InjuryName)
            .InjuryCode = Input.InjuryCode
            .MaxTime = Input.MaxTime
            .EffBlocking = Input.EffBlocking
            .EffDefense = Input.EffDefense
            .EffEndurance = Input.EffEndurance
            .EffHandling = Input.EffHandling
            .EffPassing = Input.EffPassing
            .EffRebounding = Input.EffRebounding
            .EffScoring = Input.EffScoring
            .EffShooting = Input.EffShooting
            .EffStealing = Input.EffStealing
        End With
        InjuryList.Add(lInjury)
        
    End Sub

    ''' <summary>
    ''' The parameter i only chooses which slot list receives the game. It is separate from GameNo,
    ''' which is copied from the record.
    ''' </summary>
    Public Sub GetSchedule23(ByVal i As Integer)
        Dim Input As New Schedule23_Input
        Dim lSchedule As New clsSchedule
        Dim c As Integer

        FileGet(1, Input)

        With lSchedule
            .Attendance = Input.Attendance
            .GameDate = Input.GameDate
            .GameNo = Input.GameNo
            .Home = Input.Home
            .HomeBiggestLead = Input.HomeBiggestLead
            .HomeFastBreakPoints = Input.HomeFastBreakPoints
            .HomeH1 = Input.HomeH1
            .HomeH2 = Input.HomeH2
            .HomeHighAssists = Input.HomeHighAssists
            .HomeHighAssistsPlayer = Input.HomeHighAssistsPlayer
            .HomeHighPoints = Input.HomeHighPoints
            .HomeHighPointsPlayer = Input.HomeHighPointsPlayer
            .HomeHighRebounds = Input.HomeHighRebounds
            .HomeHighReboundsPlayer = Input.HomeHighReboundsPlayer
            ' HomeInc and VisitorInc hold 10 slots each and are read in separate loops, one per
            ' side.
            For c = 1 To 10
                .SetHomeInc(Input.HomeInc(c), c)
            Next
            .HomeOT = Input.HomeOT
            .HomePointsInPaint = Input.HomePointsInPaint
            .HomeRank = Input.HomeRank
            .HomeScore = Input.HomeScore
            .HomeSecondChancePoints = Input.HomeSecondChancePoints
            .HomeSeed = Input.HomeSeed
            .LeadChanges = Input.LeadChanges
            .Locked = Input.Locked
            .PlayWatch = Input.PlayWatch
            .POTG = Input.POTG
            .Region = Input.Region
            .Ties = Input.Ties
            .Tournament = Input.Tournament
            .TournamentNumber = Input.TournamentNumber
            .Visitor = Input.Visitor
            .VisitorBiggestLead = Input.VisitorBiggestLead
            .VisitorFastBreakPoints = Input.VisitorFastBreakPoints
            .VisitorH1 = Input.VisitorH1
            .VisitorH2 = Input.VisitorH2
            .VisitorHighAssists = Input.VisitorHighAssists
            .VisitorHighAssistsPlayer = Input.VisitorHighAssistsPlayer
            .VisitorHighPoints = Input.VisitorHighPoints
            .VisitorHighPointsPlayer = Input.VisitorHighPointsPlayer
            .VisitorHighRebounds = Input.VisitorHighRebounds
            .VisitorHighReboundsPlayer = Input.VisitorHighReboundsPlayer
            For c = 1 To 10
                .SetVisitorInc(Input.VisitorInc(c), c)
            Next
            .VisitorOT = Input.VisitorOT
            .VisitorPointsInPaint = Input.VisitorPointsInPaint
            .VisitorRank = Input.VisitorRank
            .VisitorScore = Input.VisitorScore
            .VisitorSecondChancePoints = Input.VisitorSecondChancePoints
            .VisitorSeed = Input.VisitorSeed
        End With
        ' i is the schedule slot chosen by the outer loop in GetBinary23. The slot's list must
        ' already exist before games are added to it.
        ScheduleList(i).Add(lSchedule)

    End Sub

    ''' <summary>
    ''' Reads one award and appends it to AwardList. PlayerName and TeamName are stored beside the
    ''' IDs, so the names come from the save and not from the player or team records.
    ''' </summary>
    Public Sub GetAward23()

        Dim Input As New Award23_Input
        Dim lAward As New clsAward

        FileGet(1, Input)

        With lAward
            .SetAward(Input.Award)
            .GameMonth = Input.GameMonth
            .PlayerID = Input.PlayerID
            .SetPlayerName(Input.PlayerName)
            .ConfID = Input.ConfID
            .Season = Input.Season
            .SetTeamName(Input.TeamName)
            .Week = Input.Week
        End With
        AwardList.Add(lAward)


    End Sub

    ''' <summary>
    ''' Reads one recruiting report. ReportID is copied as stored, and reports are appended, so
    ''' their order in the list follows the file.
    ''' </summary>
    Public Sub GetRecruitReports23()

        Dim Input As New RecruitReport23_Input
        Dim lReport As New clsRecruitReport

        Dim i As Integer

        FileGet(1, Input)

        With lReport
            .ReportID = Input.ReportID
            ' Each report holds 200 ranked entries, each with credits, a player and a rank.
            For i = 1 To 200
                .SetCredits(Input.Credits(i), i)
                .SetPlayer(Input.Player(i), i)
                .SetRank(Input.Rank(i), i)
            Next

        End With

        RecruitReportList.Add(lReport)

    End Sub

    ''' <summary>
    ''' Reads one transfer entry and appends it to TransferList. TopTen has 10 slots, and the points
    ''' and scholarship arrays are filled pairwise by the same index.
    ''' </summary>
    Public Sub GetTransfer23()

        Dim Input As New Transfer23_Input
        Dim lTransfer As New clsTransfer
        Dim i As Integer


        FileGet(1, Input)
        With lTransfer
            .PlayerID = Input.PlayerID
            .TransferFrom = Input.TransferFrom
            For i = 1 To 10
                .SetTopTen(Input.TopTen(i), i)
            Next
            ' Points spent and scholarship offers are read for 358 entries each.
            For i = 1 To 358
                .SetPointsSpent(Input.PointsSpent(i), i)
                .SetScholarshipOffer(Input.ScholarshipOffer(i), i)
            Next
        End With

        TransferList.Add(lTransfer)

        
    End Sub

    ''' <summary>
    ''' Fills the existing global League object in place rather than creating a new one, so League
    ''' must not be Nothing. Any League field this reader does not set keeps its previous value.
    ''' </summary>
    Public Sub GetLeague23()

        Dim Input As New League23_Input


        Dim i As Integer
        Dim c As Integer

        FileGet(1, Input)

        With League
            .AllowConfMove = Input.AllowConfMove
            .AllowIllegalRec = Input.AllowIllegalRec
            .MaxReqYears = Input.MaxReqYears
            .LeaveEarlyLevel = Input.LeaveEarlyLevel
            .AutoDepth = Input.AutoDepth
            .AutoManage = Input.AutoManage
            .AutoOffseason = Input.AutoOffseason
            .SetCoachPhotoPath(Input.CoachPhotoPath)
            .SetCourtPath(Input.CourtPath)
            .GameDate = Input.GameDate
            .DisplayMode = Input.DisplayMode
            .FirstYear = Input.FirstYear
            .InjuryFactor = Input.InjuryFactor
            .IsMPLeague = Input.IsMPLeague
            .IsRelegationLeague = Input.IsRelegationLeague
            .JobPressure = Input.JobPressure
            .SetJerseyPath(Input.JerseyPath)
            .LastHTML = Input.LastHTML
            .SetLeagueLogoPath(Input.LeagueLogoPath)
            .SetLeagueName(Input.LeagueName)
            .SetLogoPath(Input.LogoPath)
            .SetMainTourn(Input.MainTourn)
            .SetMainTourn16(Input.MainTourn16)
            .SetMainTourn8(Input.MainTourn8)
            .SetMainTourn4(Input.MainTourn4)
            .NoFire = Input.NoFire
            .NoRatings = Input.NoRatings
            ' NumTeams here is a league setting copied from this block. It is separate from
            ' Config.iTeams, which sized the team loop earlier.
            .NumTeams = Input.NumTeams
            .SetPhotoPath(Input.PhotoPath)
            .SetSaveName(Input.SaveName)
            .SeasonID = Input.SeasonID
            .SetSecondTourn(Input.SecondTourn)
            .SetThirdTourn(Input.ThirdTourn)
            .SetFourthTourn(Input.FourthTourn)
            .OutputPBP = Input.OutputPBP
            .RecruitingDifficulty = Input.RecruitingDifficulty
            .AutoSave = Input.AutoSave
            .AutoSim = Input.AutoSim
            .StopOnEmail = Input.StopOnEmail
            .StopOnInjury = Input.StopOnInjury
            .TeamLoaded = Input.TeamLoaded
            ' TotalCIDs and TotalPIDs are copied as stored. Nothing here recounts them from
            ' CoachList or PlayerList.
            .TotalCIDs = Input.TotalCIDs
            .TotalPIDs = Input.TotalPIDs
            .UseQuickRecruiting = Input.UseQuickRecruiting
            .UseSound = Input.UseSound
            .SimStyle = Input.SimStyle
            .MakeGameLogs = Input.MakeGameLogs
            .ShowPriorSimDay = Input.ShowPriorSimDay
            .IsLinkedLeague = Input.IsLinkedLeague
            .UseTransferPortal = Input.UseTransferPortal
            ' TickerDisplay is not taken from the save. It is set to 1 on every load.
            .TickerDisplay = 1

            ' The FTP settings, including the password, are read as stored and passed to their
            ' setters unchanged.
            .SetFTPPassword(Input.FTPPassword)
            .SetFTPSite(Input.FTPSite)
            .SetFTPUser(Input.FTPUser)
            .SetFTPPath(Input.FTPPath)

            ' Each poll has 25 ranks by 2 columns, read for both polls in the same pass.
            For i = 1 To 25
                For c = 1 To 2
                    .SetAPPoll(Input.APPoll(i, c), i, c)
                    .SetWSPoll(Input.WSPoll(i, c), i, c)
                Next
            Next
            ' NortonList has 50 slots and Regions 4, each indexed from 1.
            For i = 1 To 50
                .SetNortonList(Input.NortonList(i), i)
            Next
            For i = 1 To 4
                .SetRegions(Input.Regions(i), i)
            Next
            ' There are 19 tournament slots, each with a lock flag, logo and name.
            For i = 1 To 19
                ' TournLocked is converted with CStr before it reaches the setter.
                .SetTournLocked(CStr(Input.TournLocked(i)), i)
                .SetTournLogo(Input.TournLogo(i), i)
                .SetTournName(Input.TournName(i), i)
            Next
            .GameType = Input.GameType
            .SelectReport = Input.SelectReport
            .SelectList = Input.SelectList
            .SelectAvail = Input.SelectAvail
            .SelectJuco = Input.SelectJuco
            .SelectPosition = Input.SelectPosition
            .SelectStar = Input.SelectStar
            .LastColSort = Input.LastColSort


        End With


    End Sub

    ''' <summary>
    ''' Reads one suggestion and appends it to SuggestionList. Length and TimeExpired are copied as
    ''' stored, with no adjustment for the time of loading.
    ''' </summary>
    Public Sub GetSuggestions23()
        Dim Input As New Suggestion23_Input
        Dim lSuggest As New clsSuggestion

        FileGet(1, Input)
        With lSuggest
            .Length = Input.Length
            .OldRating = Input.OldRating
            .OldRating2 = Input.OldRating2
            .Player = Input.Player
            .SuggestedBy = Input.SuggestedBy
            .SuggestedTo = Input.SuggestedTo
            .SuggestionID = Input.SuggestionID
            .TeamID = Input.TeamID
            .TimeExpired = Input.TimeExpired
        End With

        SuggestionList.Add(lSuggest)

    End Sub

    ''' <summary>
    ''' Reads one play and appends it to PlayList. Action and Target share the 10-slot stage index,
    ''' which is also the second index of Location.
    ''' </summary>
    Public Sub GetPlay23()

        Dim Input As New Play23_Input
        Dim lPlay As New clsPlay
        Dim i As Integer
        Dim c As Integer

        FileGet(1, Input)

        With lPlay
            .PlayID = Input.PlayID
            .SetPlayName(Input.PlayName)
            .TotalStages = Input.TotalStages
            For i = 1 To 10
                .SetAction(Input.Action(i), i)
                .SetTarget(Input.Target(i), i)
                ' Locations are indexed by a 1 to 5 position and then the 1 to 10 stage, which is
                ' 50 per play. All ten stages are loaded whatever TotalStages says.
                For c = 1 To 5
                    ' Location is indexed as (position, stage), the reverse of the loop nesting,
                    ' so the first dimension of the file array is the 5-slot one.
                    .SetLocation(Input.Location(c, i), c, i)
                Next
            Next
        End With

        PlayList.Add(lPlay)

    End Sub

    ''' <summary>
    ''' Reads one recruit from the pool and appends it to RecruitList. CommittedTeam, Signed and
    ''' Verbal are copied as stored, so commitment state is whatever the save held.
    ''' </summary>
    Public Sub GetRecruit23()
        Dim Input As New Recruit23_Input
        Dim lRecruit As New clsRecruit
        Dim i As Integer

        FileGet(1, Input)

        With lRecruit
            .Age = Input.Age
            .APG = Input.APG
            .BPG = Input.BPG
            .CampAttend = Input.CampAttend
            .CommittedTeam = Input.CommittedTeam
            .Consistency = Input.Consistency
            .Country = Input.Country
            .Credits = Input.Credits
            .CreditsPot = Input.CreditsPot
            .SetDisplayHeight(Input.DisplayHeight)
            .Durability = Input.Durability
            .Endurance = Input.Endurance
            .FG3APG = Input.FG3APG
            .FG3Percent = Input.FG3Percent
            .FGAPG = Input.FGAPG
            .FGPercent = Input.FGPercent
            .SetFirstName(Input.FirstName)
            .FPG = Input.FPG
            .FTPercent = Input.FTPercent
            .GPA = Input.GPA
            .Height = Input.Height
            .SetHighSchool(Input.HighSchool)
            .SetHomeState(Input.HomeState)
            .SetHomeTown(Input.HomeTown)
            .SetLastName(Input.LastName)
            .ModelNumber = Input.ModelNumber
            .MPG = Input.MPG
            .NumParents = Input.NumParents
            .ParentInfluence = Input.ParentInfluence
            .ParentsWealth = Input.ParentsWealth
            .Personality = Input.Personality
            .SetPhoto(Input.Photo)
            .Popularity = Input.Popularity
            .Position = Input.Position
            .PPG = Input.PPG
            .PrefDrive = Input.PrefDrive
            .PrefDunk = Input.PrefDunk
            .PrefJumper = Input.PrefJumper
            .PrefPerim = Input.PrefPerim
            .PrefPost = Input.PrefPost
            .Qualified = Input.Qualified
            .RecruitID = Input.RecruitID
            .RPG = Input.RPG
            .SAT = Input.SAT
            .Signed = Input.Signed
            .SPG = Input.SPG
            .TOPG = Input.TOPG
            .Verbal = Input.Verbal
            .Weight = Input.Weight
            .WillDeclare = Input.WillDeclare
            .WorkEthic = Input.WorkEthic
            .Year = Input.Year
            ' Recruit ratings have two slots each, half the four a player carries.
            For i = 1 To 2
                .SetAthletic(Input.Athletic(i), i)
                .SetBballIQ(Input.BballIQ(i), i)
                .SetBlock(Input.Block(i), i)
                .SetDefender(Input.Defender(i), i)
                .SetDiscipline(Input.Discipline(i), i)
                .SetDrawFoul(Input.DrawFoul(i), i)
                .SetDReb(Input.DReb(i), i)
                .SetFG3(Input.FG3(i), i)
                .SetFGD(Input.FGD(i), i)
                .SetFGI(Input.FGI(i), i)
                .SetFGJ(Input.FGJ(i), i)
                .SetFT(Input.FT(i), i)
                .SetHandling(Input.Handling(i), i)
                .SetOReb(Input.OReb(i), i)
                .SetPassing(Input.Passing(i), i)
                .SetScoring(Input.Scoring(i), i)
                .SetSteal(Input.Steal(i), i)
            Next
            For i = 1 To 10
                .SetDefenseAware(Input.DefenseAware(i), i)
                .SetOffenseAware(Input.OffenseAware(i), i)
            Next
            ' Six per-team arrays of 363 entries each are read for every recruit, which is 2,178
            ' values.
            For i = 1 To 363
                .SetBribes(Input.Bribes(i), i)
                .SetInterest(Input.Interest(i), i)
                .SetPointsSpent(Input.PointsSpent(i), i)
                .SetScholarshipOffer(Input.ScholarshipOffer(i), i)
                .SetScoutedCredits(Input.ScoutedCredits(i), i)
                .SetVisited(Input.Visited(i), i)
            Next
            ' National and regional ranks, their previous values and the parents' schools share
            ' one 2-slot index.
            For i = 1 To 2
                .SetNationalRank(Input.NationalRank(i), i)
                .SetNationalRankLast(Input.NationalRankLast(i), i)
                .SetParentsSchools(Input.ParentsSchools(i), i)
                .SetRegionRank(Input.RegionRank(i), i)
                .SetRegionRankLast(Input.RegionRankLast(i), i)
            Next
            ' ParentsTop has 5 slots, PlayerTop 10, the two wants arrays 7 each and the WSSN ranks
            ' 4 each, all indexed from 1.
            For i = 1 To 5
                .SetParentsTop(Input.ParentsTop(i), i)
            Next
            For i = 1 To 10
                .SetPlayerTop(Input.PlayerTop(i), i)
            Next
            For i = 1 To 7
                .SetParentWants(Input.ParentWants(i), i)
                .SetPlayerWants(Input.PlayerWants(i), i)
            Next
            For i = 1 To 4
                .SetWSSNRank(Input.WSSNRank(i), i)
                .SetWSSNRankLast(Input.WSSNRankLast(i), i)

            Next
        End With

        RecruitList.Add(lRecruit)

    End Sub

    Private Sub AddNewTeams()

    End Sub

End Module
