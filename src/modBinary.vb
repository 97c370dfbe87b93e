''' <summary>
''' Reads and writes the whole league as one sequential binary stream on file number 1. Records
''' carry no tags or offsets. Every Get routine must therefore read the same record types, in the
''' same order and the same number of times, as the matching Store routine wrote them. A change on
''' one side needs the same change on the other, or every later record is misread.
''' </summary>
Module modBinary

    ''' <summary>
    ''' Replaces every global list and record table with an empty instance. GetBinary only appends
    ''' with Add, and it fills LeagueGameRecord, LeagueSeasonRecord and LeagueCareerRecord in place.
    ''' This must run before a load, or loaded records pile on top of the old ones.
    ''' </summary>
    Public Sub CleanStructure()
        ' Config is recreated here, not cleared. GetConfig then copies every count from the file
        ' header into this same object, so Config has to exist before GetBinary starts reading.
        Config = New clsConfig
        ' AwardList starts empty so that GetAward, which only appends, leaves exactly
        ' Config.iAwards entries after a load.
        AwardList = New clsAwardList
        ' After a load, CoachList order is file order. Starting from an empty list keeps each
        ' coach at the position it had when the file was written.
        CoachList = New clsCoachList
        ConferenceList = New clsConferenceList
        InjuryList = New clsinjuryList
        ' GetLeague assigns into the existing League object field by field rather than creating
        ' one, so this fresh instance is what it fills. Any League property that GetLeague does
        ' not set keeps the value a new clsLeague starts with.
        League = New clsLeague
        ' Game stats live in each player's own clsGameStatsList, so replacing PlayerList also
        ' leaves behind the game logs that belonged to the old players.
        PlayerList = New clsPlayerList
        ' Current and tourney stats are two separate clsStatsList instances. Both are read with
        ' the same Stat_Input layout, but each goes into its own list.
        CurrentStatsList = New clsStatsList
        TourneyStatsList = New clsStatsList
        TeamList = New clsTeamList
        ' GetTeamStats appends one entry per team, and StoreBinary writes every entry. If old
        ' entries stayed, the next save would write more team-stats records than a load reads back
        ' for the same team count.
        TeamStatsList = New clsTeamStatsList
        ' StoreTeamRecord looks these lists up by team position, 1 to TeamList.Count. Starting
        ' empty makes entry n the block read for the n-th team in the file.
        TeamGameRecordList = New clsTeamRecordList
        TeamSeasonRecordList = New clsTeamRecordList
        TeamCareerRecordList = New clsTeamRecordList
        ' The conference record lists follow the same rule, indexed by conference position instead
        ' of team position.
        ConfGameRecordList = New clsTeamRecordList
        ConfSeasonRecordList = New clsTeamRecordList
        ConfCareerRecordList = New clsTeamRecordList
        ' These three are single clsTeamRecord objects, not lists. GetLeagueRecord writes into
        ' them directly, so each must be a live object before GetBinary reaches the league tables.
        LeagueGameRecord = New clsTeamRecord
        LeagueSeasonRecord = New clsTeamRecord
        LeagueCareerRecord = New clsTeamRecord
        ' Each of these lists is only appended to during a load. Emptying them keeps each Count
        ' equal to the matching header count after GetBinary finishes.
        RecruitReportList = New clsRecruitReportList
        TransferList = New clsTransferList
        RecruitList = New clsRecruitList
        PlayList = New clsPlayList
        SuggestionList = New clsSuggestionList
        ' The 142 schedule lists must match the 142 used in StoreBinary and GetBinary, and
        ' ScheduleList must be dimensioned to hold index 142.
        For i = 1 To 142
            ' GetSchedule calls ScheduleList(i).Add directly, so every index from 1 to 142 needs
            ' its own list object before a load. The loops here, in StoreBinary and in GetBinary
            ' all start at index 1.
            ScheduleList(i) = New clsScheduleList
        Next
    End Sub

    'Private load at startup section
    '-------------------------------
    Public Sub LoadGameBinary(ByVal sFile As String)

        ' Loads the save at sFile into the global lists, then points the league's graphics folders
        ' at this installation. MkDir creates only the last folder, so app/disk must already exist
        ' for the saves folder to be made.
        If Dir(My.Application.Info.DirectoryPath & "/app/disk/saves", FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "/app/disk/saves/")

        ' A missing save shows a toast and returns without touching the league currently in
        ' memory.
        If Dir(sFile, FileAttribute.Normal) = "" Then
            ' The message is sent to the web interface as a JavaScript call. Nothing is returned,
            ' so a caller cannot tell from this Sub whether the load took place.
            g_webUI.executeJavaScript("_e.include.msgboxToast('There is no save game to load!')")
            ' Leaving here also skips the path resets below, so League keeps every path it held
            ' before the call.
            Exit Sub
        End If

        'Load Everything
        GetBinary(sFile)

        'we forgot to store these with the object
        With League
            ' These five paths overwrite what GetLeague just read from the file, so a save made
            ' under another install folder still finds graphics under the current one. The league
            ' logo path is not reset and keeps its stored value.
            .SetCourtPath(My.Application.Info.DirectoryPath & "/app/disk/graphics/courts/")
            ' Each path is rebuilt from the folder the program runs from, with a trailing slash.
            ' The next StoreLeague writes these rebuilt values into the file, so one save brings
            ' the stored paths up to date.
            .SetLogoPath(My.Application.Info.DirectoryPath & "/app/disk/graphics/logos/")
            ' Player photos, jerseys and coach photos follow the same rule. Only the folder name
            ' under graphics differs.
            .SetPhotoPath(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/")
            .SetJerseyPath(My.Application.Info.DirectoryPath & "/app/disk/graphics/jerseys/")
            ' LoadGameBinary does not call CleanStructure itself, so the caller must already have
            ' emptied the lists before this load began.
            .SetCoachPhotoPath(My.Application.Info.DirectoryPath & "/app/disk/graphics/coaches/")
        End With


    End Sub

    'Private store at when we do a save
    '-------------------------------
    Public Sub StoreBinary(ByVal sFile As String)
        ' Writes the full league to sFile, then backs up the career, commissioner and owner
        ' databases and, for linked leagues, exports linked data. The order of the sections below
        ' is the file format, and GetBinary must mirror it section for section.
        Dim iCount As Integer
        Dim jCount As Integer

        'clear up the file if it exists
        If Dir(sFile, FileAttribute.Normal) <> "" Then
            ' The previous save is copied aside before it is deleted. backup.cbb is removed only
            ' after FileClose, so it survives only when the write stops partway. There is a single
            ' fixed backup name, whatever sFile is.
            FileCopy(sFile, My.Application.Info.DirectoryPath & "/app/disk/saves/backup.cbb")
            ' Binary mode does not shorten an existing file. Deleting it first stops bytes from a
            ' longer earlier save from trailing the new data.
            Kill(sFile)
        End If

        'open the file for writing binary
        FileOpen(1, sFile, OpenMode.Binary, OpenAccess.Write)

        'Store Everything
        StoreConfig()

        ' Coaches come right after the header. Their number is not written again; GetBinary relies
        ' on the iCoaches value that StoreConfig has just written, so CoachList must not change
        ' size between the two.
        For iCount = 1 To CoachList.Count
            ' StoreCoach receives a 1-based position, matching how CoachList.Item is indexed
            ' throughout this module.
            StoreCoach(iCount)
        Next
        ' Each player record is followed directly by that player's game stats, so the length of
        ' this section varies from player to player.
        For iCount = 1 To PlayerList.Count
            ' For example, a player with 12 entries in clsGameStatsList produces 13 consecutive
            ' records: the Player_Input, then 12 GameStat_Input records.
            StorePlayer(iCount)
        Next
        For iCount = 1 To TeamList.Count
            ' TeamList.Count is used again further down for the team record tables, and inside
            ' StoreTeam and StoreTransfer for their per-team slot loops. The team list must
            ' therefore keep the same size for the whole save.
            StoreTeam(iCount)
        Next
        For iCount = 1 To ConferenceList.Count
            ' Conferences follow teams. Their count also sets how many conference record blocks
            ' are written after the league record.
            StoreConference(iCount)
        Next
        For iCount = 1 To CurrentStatsList.Count
            ' Current stats and tourney stats are two runs of identical Stat_Input records. On
            ' load, only their two header counts tell where one run ends and the next begins.
            StoreCurrentStats(iCount)
        Next
        For iCount = 1 To TourneyStatsList.Count
            StoreTourneyStats(iCount)
        Next
        ' No team-stats count is stored, and GetBinary reads one team-stats record per team
        ' (Config.iTeams). TeamStatsList must therefore hold exactly TeamList.Count entries when
        ' saving.
        For iCount = 1 To TeamStatsList.Count
            ' Written in TeamStatsList order. GetBinary appends them in the same order, so entry n
            ' stays at position n after a load.
            StoreTeamStats(iCount)
        Next
        For iCount = 1 To InjuryList.Count
            ' Injuries come just before the schedules, and GetBinary reads Config.iInjuries of
            ' them.
            StoreInjuryList(iCount)
        Next
        ' Each schedule list is written as a count followed by that many schedule records.
        ' GetBinary reads the count back into an Integer, so the value written here must keep that
        ' width. An empty list still writes its zero count.
        For i = 1 To 142
            ' For example, a list holding 3 games writes 3, then three Schedule_Input records. The
            ' count for the next list follows directly after the third record.
            FilePut(1, ScheduleList(i).Count)
            For j = 1 To ScheduleList(i).Count
                ' StoreSchedule looks the game up by list and position itself, so only the two
                ' indexes are passed.
                StoreSchedule(i, j)
            Next
        Next
        For iCount = 1 To AwardList.Count
            ' Awards and then recruit reports come before the league record. On load, each
            ' section's length comes from its header count.
            StoreAward(iCount)
        Next
        For iCount = 1 To RecruitReportList.Count
            StoreRecruitReport(iCount)
        Next
        ' The league record sits between the per-entity sections and the record tables, and
        ' GetBinary calls GetLeague at the same position.
        StoreLeague()
        ' The record tables carry no count of their own: one block per team, then one per
        ' conference. They are read back using TeamList.Count and ConferenceList.Count after those
        ' lists are loaded.
        For iCount = 1 To TeamList.Count
            ' StoreTeamRecord indexes the three team record lists by team position, so each of
            ' those lists needs at least TeamList.Count entries.
            StoreTeamRecord(iCount)
        Next
        For iCount = 1 To ConferenceList.Count
            ' The same holds for the three conference record lists, measured against
            ' ConferenceList.Count.
            StoreConferenceRecord(iCount)
        Next
        ' The league tables are written once, 3 × 30 = 90 records in all. They carry no count
        ' because their size does not vary.
        StoreLeagueRecord()

        For iCount = 1 To TransferList.Count
            ' Transfers, suggestions, plays and recruits close out the file in this order, and
            ' GetBinary reads each run using its header count.
            StoreTransfer(iCount)
        Next
        For iCount = 1 To SuggestionList.Count
            StoreSuggestion(iCount)
        Next

        For iCount = 1 To PlayList.Count
            StorePlay(iCount)
        Next

        For iCount = 1 To RecruitList.Count
            StoreRecruit(iCount)
        Next

        ' Closing releases file number 1, which GetBinary and any later FileOpen on that number
        ' need to be free.
        FileClose(1)

        ' Reached only after every section was written and the file closed.
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/backup.cbb") Then Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/backup.cbb")

        ' The databases are backed up into a folder named by the league's save name. The
        ' commissioner database is skipped when it is Nothing.
        BackupAndClean(g_gameDB, My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/career.cbb")
        ' The folder comes from League.GetSaveName, so two leagues with the same save name back up
        ' into the same folder.
        If Not g_commishDB Is Nothing Then BackupAndClean(g_commishDB, My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/commish.coa")

        For iCount = 1 To CoachList.Count
            ' Only human coaches get an owner-database backup. Computer coaches are skipped,
            ' whatever g_ownerDB holds at their index.
            If CoachList.Item(iCount).IsHuman Then
                ' One owner database per human coach, indexed by CoachID narrowed to Short and
                ' saved as "First Last.coa". Two human coaches with the same first and last name
                ' map to the same file.
                BackupAndClean(g_ownerDB(CShort(CoachList.Item(iCount).CoachID)), My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/" & CoachList.Item(iCount).GetFirstName & " " & CoachList.Item(iCount).GetLastName & ".coa")
            End If
        Next
        ' The linked-league export runs only for linked leagues and is skipped when GameDate is 1.
        If League.IsLinkedLeague And League.GameDate <> 1 Then
            ' The two export routines run in this order, after the save file is closed and the
            ' database backups are done.
            DumpDDSPBRookies()

            'dump the linked data
            DumpLinkedData()
        End If
    End Sub

    'Binary -> structure functions
    '-----------------------------
    Public Sub StoreCoach(ByVal iIndex As Integer)
        ' Copies one coach into a Coach_Input and appends it. FilePut lays out a structure's
        ' fields in their declaration order, not the order they are assigned here. Adding,
        ' removing or reordering a field in Coach_Input changes the record size, and files saved
        ' before the change no longer read back correctly.
        Dim tCore As Coach_Input
        ' Shared by the Pipeline and Proteges loops below.
        Dim jCount As Integer 'handle internal arrays here only
        ' Initialize runs before any array element of tCore is assigned. The array fields filled
        ' by index below depend on it.
        tCore.Initialize()

        ' iIndex is 1-based, as passed by StoreBinary's loop from 1 to CoachList.Count.
        With CoachList.Item(iIndex)
            tCore.Academics = .Academics
            tCore.AllAmericanPlayers = .AllAmericanPlayers
            tCore.AllConfPlayers = .AllConfPlayers
            tCore.AlmaMater = .AlmaMater
            tCore.Ambition = .Ambition
            tCore.CareerEarnings = .CareerEarnings
            tCore.Championships = .Championships
            tCore.CoachAge = .CoachAge
            tCore.CoachExperience = .CoachExperience
            tCore.CoachID = .CoachID
            tCore.CoachLosses = .CoachLosses
            ' String fields such as the password, photo and names are taken through Get accessors.
            ' GetCoach restores them through the matching Set methods.
            tCore.CoachPassword = .GetCoachPassword
            tCore.CoachPhoto = .GetCoachPhoto
            tCore.CoachWins = .CoachWins
            tCore.ConfChamps = .ConfChamps
            tCore.ConfCOY = .ConfCOY
            tCore.ContractPerYear = .ContractPerYear
            tCore.ContractYears = .ContractYears
            tCore.CrashDefReb = .CrashDefReb
            tCore.CrashOffReb = .CrashOffReb
            tCore.CurrentRep = .CurrentRep
            tCore.DefIntensity = .DefIntensity
            ' Two-slot values are copied one slot at a time. GetCoach restores them with
            ' SetDefSkill(value, slot): value first, slot second.
            tCore.DefSkill(1) = .GetDefSkill(1)
            tCore.DefSkill(2) = .GetDefSkill(2)
            tCore.Destiny = .Destiny
            tCore.DevPlayer(1) = .GetDevPlayer(1)
            tCore.DevPlayer(2) = .GetDevPlayer(2)
            tCore.DevPoints = .DevPoints
            tCore.Discipline = .Discipline
            tCore.DraftedPlayers = .DraftedPlayers
            tCore.Final4s = .Final4s
            tCore.FireRating = .FireRating
            tCore.FirstName = .GetFirstName
            tCore.FullCtD = .FullCtD
            tCore.HistoricalRep = .HistoricalRep
            tCore.Integrity = .Integrity
            tCore.IsHuman = .IsHuman
            tCore.LastName = .GetLastName
            tCore.Level = .Level
            tCore.MainDef = .MainDef
            tCore.MainPress = .MainPress
            tCore.MainTournAppear = .MainTournAppear
            tCore.Mentor = .Mentor
            tCore.NationalCOY = .NationalCOY
            tCore.NationalPOYs = .NationalPOYs
            tCore.NormalOff = .NormalOff
            tCore.OffFocus = .OffFocus
            tCore.OffPace = .OffPace
            tCore.OffSkill(1) = .GetOffSkill(1)
            tCore.OffSkill(2) = .GetOffSkill(2)
            ' Fifty pipeline slots and 100 protege slots, the same counts GetCoach reads back.
            For jCount = 1 To 50
                ' All 50 slots are written whether or not they hold anything, so the record size
                ' never depends on the coach.
                tCore.Pipeline(jCount) = .GetPipeline(jCount)
            Next
            tCore.PlayerPref = .PlayerPref
            For jCount = 1 To 100
                ' The same holds for all 100 protege slots.
                tCore.Proteges(jCount) = .GetProteges(jCount)
            Next
            tCore.IsProtege = .IsProtege
            ' GetCoach assigns Rotation and RecPoints in the opposite order. This has no effect,
            ' because each value is matched by field name and the file order comes from the
            ' structure.
            tCore.Rotation = .Rotation
            tCore.RecPoints = .RecPoints
            tCore.Recruiting(1) = .GetRecruiting(1)
            tCore.Recruiting(2) = .GetRecruiting(2)
            tCore.Scouting(1) = .GetScouting(1)
            tCore.Scouting(2) = .GetScouting(2)
            tCore.ScoutPoints = .ScoutPoints
            tCore.SecondTournAppear = .SecondTournAppear
            tCore.SecondTournChamps = .SecondTournChamps
            tCore.ThirdTournAppear = .ThirdTournAppear
            tCore.ThirdTournChamps = .ThirdTournChamps
            tCore.FourthTournAppear = .FourthTournAppear
            tCore.FourthTournChamps = .FourthTournChamps
            tCore.Sweet16s = .Sweet16s
            tCore.TeamID = .TeamID
            tCore.Temper = .Temper
            tCore.TransOff = .TransOff
            tCore.TwentyWinSeasons = .TwentyWinSeasons
            ' UniqueCID is copied as stored. Nothing in this routine renumbers coaches.
            tCore.UniqueCID = .UniqueCID
            tCore.ZoneD = .ZoneD
            tCore.CoachStyle = .CoachStyle
            ' The record field is VacationMode and the class property is VactionMode. Each name is
            ' used as it stands on its own side of the copy.
            tCore.VacationMode = .VactionMode

        End With

        ' FilePut without a record number writes at the current file position, so each coach
        ' directly follows the record before it.
        FilePut(1, tCore)

    End Sub
    ''' <summary>
    ''' One Conference_Input per conference, with two division names and sixteen team slots,
    ''' matching GetConference.
    ''' </summary>
    Public Sub StoreConference(ByVal iIndex As Integer)
        ' One record per call. StoreBinary calls this for every conference in list order.
        Dim tCore As Conference_Input
        Dim jCount As Integer
        ' Initialize comes before the DivName and Teams loops, which assign into tCore's arrays.
        tCore.Initialize()
        With ConferenceList.Item(iIndex)
            tCore.ConfAbbrev = .GetConfAbbrev
            tCore.ConferenceID = .ConferenceID
            tCore.ConfName = .GetConfName
            tCore.ConfTourn = .ConfTourn
            tCore.ConfType = .GetConfType
            For jCount = 1 To 2
                ' Both division names are written even when NumDiv is below 2.
                tCore.DivName(jCount) = .GetDivName(jCount)
            Next
            tCore.LogoPath = .GetLogoPath
            tCore.NumDiv = .NumDiv
            tCore.NumInTourn = .NumInTourn
            tCore.NumTeams = .NumTeams
            tCore.Prestige = .Prestige
            For jCount = 1 To 16
                ' All 16 team slots are written whatever NumTeams holds, so every Conference_Input
                ' has the same size.
                tCore.Teams(jCount) = .GetTeams(jCount)
            Next
            tCore.TournType = .GetTournType
        End With
        ' Conferences are appended one after another, with nothing between them.
        FilePut(1, tCore)

    End Sub
    ''' <summary>
    ''' Writes the count header. GetBinary loops on these counts, so each must equal the number of
    ''' records StoreBinary writes for that list. Team stats and schedules are not counted here.
    ''' </summary>
    Public Sub StoreConfig()
        ' tCore is filled only from list counts. This is the first record in the file, and
        ' GetConfig must read it before anything else.
        Dim tCore As Config_Input
        With tCore
            'fill the structure
            .iAwards = AwardList.Count
            ' Each count is taken at the moment the header is written. The loops in StoreBinary
            ' that follow use the same Count properties, so the two agree only if no list changes
            ' during the save.
            .iCoaches = CoachList.Count
            .iConferences = ConferenceList.Count
            .iCurrentStats = CurrentStatsList.Count
            .iInjuries = InjuryList.Count
            .iPlayers = PlayerList.Count
            .iPlays = PlayList.Count
            .iRecruitPool = RecruitList.Count
            .iSuggestions = SuggestionList.Count
            ' On load, iTeams also sets how many team-stats records are read. The team-stats
            ' section itself writes TeamStatsList.Count of them.
            .iTeams = TeamList.Count
            .iTransfers = TransferList.Count
            .iTourneyStats = TourneyStatsList.Count
            .iRecruitReports = RecruitReportList.Count
            'now put it in the binary file
            FilePut(1, tCore)
        End With
    End Sub
    ''' <summary>
    ''' Writes one player record, then all of that player's game stats.
    ''' </summary>
    Public Sub StorePlayer(ByVal iIndex As Integer)
        ' Player_Input holds both scalar fields and fixed arrays of four and ten slots. Initialize
        ' must prepare those arrays before they are filled below.
        Dim tCore As Player_Input
        Dim jCount As Integer, kCount As Integer
        'fill the structure
        tCore.Initialize()
        'Non array properties
        With PlayerList.Item(iIndex)
            ' Scalar fields are copied directly. Names, places, heights and paths go through Get
            ' accessors and come back through Set methods in GetPlayer.
            tCore.Age = .Age
            tCore.AttitudeC = .AttitudeC
            tCore.AttitudeT = .AttitudeT
            tCore.Consistency = .Consistency
            tCore.Country = .Country
            tCore.Credits = .Credits
            tCore.CreditsPot = .CreditsPot
            tCore.DayInjured = .DayInjured
            tCore.Declaring = .Declaring
            tCore.DepthC = .DepthC
            tCore.DepthPF = .DepthPF
            tCore.DepthPG = .DepthPG
            tCore.DepthSF = .DepthSF
            tCore.DepthSG = .DepthSG
            tCore.Destiny = .Destiny
            tCore.DisplayHeight = .GetDisplayHeight
            tCore.DoubleDoubles = .DoubleDoubles
            tCore.Durability = .Durability
            tCore.Endurance = .Endurance
            tCore.Experience = .Experience
            tCore.FirstName = .GetFirstName
            ' GamesStored tells GetPlayer how many GameStat_Input records follow this one. It must
            ' equal the number the loop at the end of this routine writes.
            tCore.GamesStored = .clsGameStatsList.Count
            tCore.GPA = .GPA
            tCore.HasTransferred = .HasTransferred
            tCore.Height = .Height
            tCore.HighAssists = .HighAssists
            tCore.HighBlocks = .HighBlocks
            tCore.HighPoints = .HighPoints
            tCore.HighRebounds = .HighRebounds
            tCore.HighSchool = .GetHighSchool
            tCore.HighSteals = .HighSteals
            tCore.HomeState = .GetHomeState
            tCore.HomeTown = .GetHomeTown
            tCore.InjuryID = .InjuryID
            tCore.InjuryLength = .InjuryLength
            tCore.JerseyNum = .JerseyNum
            tCore.LastName = .GetLastName
            tCore.ModelNumber = .ModelNumber
            tCore.MonthG = .MonthG
            tCore.MonthScore = .MonthScore
            tCore.Personality = .Personality
            ' The photo is taken from GetPhotoPath and restored with SetPhoto, so the two method
            ' names differ on the two sides.
            tCore.Photo = .GetPhotoPath
            tCore.PlayerID = .PlayerID
            tCore.PlayerOfGame = .PlayerOfGame
            tCore.PlayerOfMonth = .PlayerOfMonth
            tCore.PlayerOfWeek = .PlayerOfWeek
            tCore.PlayingTime = .PlayingTime
            tCore.Popularity = .Popularity
            tCore.Position = .Position
            tCore.PrefDrive = .PrefDrive
            tCore.PrefDunk = .PrefDunk
            tCore.PrefJumper = .PrefJumper
            tCore.PrefPerim = .PrefPerim
            tCore.PrefPost = .PrefPost
            tCore.Redshirt = .Redshirt
            tCore.RedshirtMed = .RedshirtMed
            tCore.RedshirtUsed = .RedshirtUsed
            tCore.Rhythm = .Rhythm
            tCore.RookieOfMonth = .RookieOfMonth
            tCore.SAT = .SAT
            tCore.Scholarship = .Scholarship
            'major arrays
            For jCount = 1 To 4
                ' Nineteen four-slot arrays are filled in one pass over slots 1 to 4. GetPlayer
                ' reads them back with a loop of the same shape.
                tCore.ScoutedCredits(jCount) = .GetScoutedCredits(jCount)
                tCore.ScoutedPotential(jCount) = .GetScoutedPotential(jCount)
                tCore.Athletic(jCount) = .GetAthletic(jCount)
                tCore.BballIQ(jCount) = .GetBballIQ(jCount)
                tCore.Block(jCount) = .GetBlock(jCount)
                tCore.Defender(jCount) = .GetDefender(jCount)
                tCore.Discipline(jCount) = .GetDiscipline(jCount)
                tCore.DReb(jCount) = .GetDReb(jCount)
                tCore.DrawFoul(jCount) = .GetDrawFoul(jCount)
                tCore.FGD(jCount) = .GetFGD(jCount)
                tCore.FGI(jCount) = .GetFGI(jCount)
                tCore.FGJ(jCount) = .GetFGJ(jCount)
                tCore.FG3(jCount) = .GetFG3(jCount)
                tCore.FT(jCount) = .GetFT(jCount)
                tCore.Handling(jCount) = .GetHandling(jCount)
                tCore.OReb(jCount) = .GetOReb(jCount)
                tCore.Passing(jCount) = .GetPassing(jCount)
                tCore.Scoring(jCount) = .GetScoring(jCount)
                tCore.Steal(jCount) = .GetSteal(jCount)
            Next
            For kCount = 1 To 10
                ' Two ten-slot arrays, filled together, slot for slot.
                tCore.DefenseAware(kCount) = .GetDefenseAware(kCount)
                tCore.OffenseAware(kCount) = .GetOffenseAware(kCount)
            Next
            tCore.SubOut = .SubOut
            tCore.TeamID = .TeamID
            tCore.TimeInjured = .TimeInjured
            tCore.TripleDoubles = .TripleDoubles
            tCore.UniquePID = .UniquePID
            tCore.WeekG = .WeekG
            tCore.WeekScore = .WeekScore
            tCore.Weight = .Weight
            tCore.WorkEthic = .WorkEthic
            'now put it in the binary file
            FilePut(1, tCore)
            'Record the game stats for the player
            For jCount = 1 To .clsGameStatsList.Count
                ' Game stats are written in list order, and GetPlayerGameStats appends them to the
                ' player's list in the same order.
                StorePlayerGameStats(.clsGameStatsList.Item(jCount))
            Next
        End With
    End Sub
    ''' <summary>
    ''' Copies one team into a Team_Input and appends it. Every fixed loop count below must match
    ''' the same loop in GetTeam.
    ''' </summary>
    Public Sub StoreTeam(ByVal iIndex As Integer)
        ' One Team_Input per call, written in TeamList order.
        Dim tCore As Team_Input
        Dim jCount As Integer, kCount As Integer
        ' Initialize comes before the many array loops below.
        tCore.Initialize()
        With TeamList.Item(iIndex)
            tCore.Academics = .Academics
            tCore.AlternateJerseyPath = .GetAlternateJerseyPath
            For jCount = 1 To 3
                ' The loop bounds here are 3, 50, 10, 3, 4, 3, 9, 4, 20, 14, 5, 40, 15, 5 by 22
                ' and 10, plus the team-count loop. GetTeam uses the same bounds except for the
                ' team-count loop, which it runs to 363.
                tCore.AssignedCoach(jCount) = .GetAssignedCoach(jCount)
            Next
            tCore.Arena = .GetArena
            tCore.AwayJerseyPath = .GetAwayJerseyPath
            tCore.AwayLosses = .AwayLosses
            tCore.AwayWins = .AwayWins
            tCore.BracketBuster = .BracketBuster
            For jCount = 1 To 50
                ' The call list, watch list and coach-called arrays share one 50-slot loop, and
                ' GetTeam reads them back in one loop of the same length.
                tCore.CallList(jCount) = .GetCallList(jCount)
                tCore.WatchList(jCount) = .GetWatchList(jCount)
                tCore.CoachCalled(jCount) = .GetCoachCalled(jCount)
            Next
            For jCount = 1 To 10
                tCore.GameTapes(jCount) = .GetGameTapes(jCount)
            Next
            For jCount = 1 To 3
                tCore.ScoutLive(jCount) = .GetScoutLive(jCount)
            Next
            For jCount = 1 To 4
                tCore.Visiting(jCount) = .GetVisiting(jCount)
                tCore.VisitPitch(jCount) = .GetVisitPitch(jCount)
            Next
            For jCount = 1 To 3
                tCore.Hosting(jCount) = .GetHosting(jCount)
            Next
            For jCount = 1 To 9
                tCore.CampVisit(jCount) = .GetCampVisit(jCount)
            Next
            tCore.Capacity = .Capacity
            tCore.CityName = .GetCityName
            For jCount = 1 To 4
                tCore.CoachID(jCount) = .GetCoachID(jCount)
                tCore.CoachOffering(jCount) = .GetCoachOffering(jCount)
                tCore.CoachOfferSalary(jCount) = .GetCoachOfferSalary(jCount)
                tCore.CoachOfferYears(jCount) = .GetCoachOfferYears(jCount)
            Next
            tCore.ConferenceID = .ConferenceID
            ' ConfID_Orig is saved next to ConferenceID, so both values come back after a load.
            tCore.ConfID_Orig = .ConfID_Orig
            tCore.ConfLosses = .ConfLosses
            tCore.ConfWins = .ConfWins
            ' Team graphics paths such as the court, logo and jerseys are saved as stored on the
            ' team. LoadGameBinary resets only the league's paths, not these.
            tCore.CourtPath = .GetCourtPath
            tCore.CurrentBudget = .CurrentBudget
            tCore.CurrentPrestige = .CurrentPrestige
            tCore.DivisionID = .DivisionID
            tCore.Facilities = .Facilities
            tCore.FacAmenityRank = .FacAmenityRank
            tCore.FacAmenitySpend = .FacAmenitySpend
            tCore.FacTrainRank = .FacTrainRank
            tCore.FacTrainSpend = .FacTrainSpend
            tCore.FacWellnessRank = .FacWellnessRank
            tCore.FacWellnessSpend = .FacWellnessSpend
            tCore.HistoricalPrestige = .HistoricalPrestige
            tCore.HomeJerseyPath = .GetHomeJerseyPath
            tCore.HomeLosses = .HomeLosses
            tCore.HomeWins = .HomeWins
            tCore.HumanOwned = .HumanOwned
            tCore.LogoPath = .GetLogoPath
            tCore.Losses = .Losses
            tCore.MascotName = .GetMascotName
            tCore.NCRival = .NCRival
            tCore.NormalOff = .NormalOff
            tCore.NoScholYearsLeft = .NoScholYearsLeft
            tCore.NoTournYearsLeft = .NoTournYearsLeft
            tCore.NumberColorAlternate = .NumberColorAlternate
            tCore.NumberColorAway = .NumberColorAway
            tCore.NumberColorHome = .NumberColorHome
            tCore.NumPlayers = .NumPlayers
            tCore.NumRedshirt = .NumRedshirt
            tCore.OffFocus = .OffFocus
            tCore.OffPace = .OffPace
            tCore.OrigBudget = .OrigBudget
            tCore.OutlineColorAlternate = .OutlineColorAlternate
            tCore.OutlineColorAway = .OutlineColorAway
            tCore.OutlineColorHome = .OutlineColorHome
            For jCount = 1 To 20
                tCore.PracticeSet(jCount) = .GetPracticeSet(jCount)
            Next
            tCore.PressOpt = .PressOpt
            tCore.PrimeColor = .PrimeColor
            tCore.QuestionsLeft = .QuestionsLeft
            tCore.Rank = .Rank
            For jCount = 1 To 14
                tCore.RecReport(jCount) = .GetRecReport(jCount)
            Next
            tCore.RPI = .RPI
            tCore.RPIRank = .RPIRank
            tCore.ScheduleLevel = .ScheduleLevel
            tCore.ScholarshipsAvail = .ScholarshipsAvail
            tCore.SchoolName = .GetSchoolName
            tCore.SecondColor = .SecondColor
            tCore.State = .GetState
            tCore.TeamAbbrev = .GetTeamAbbrev
            tCore.TeamChampionships = .TeamChampionships
            tCore.TeamConfChamp = .TeamConfChamp
            tCore.TeamFinal4s = .TeamFinal4s
            For jCount = 1 To 5
                tCore.TeamGoals(jCount) = .GetTeamGoals(jCount)
            Next
            tCore.TeamID = .TeamID
            tCore.TeamLosses = .TeamLosses
            tCore.TeamMainTournAppear = .TeamMainTournAppear
            ' The team password is written into the record like any other string field, and
            ' GetTeam restores it with SetTeamPassword.
            tCore.TeamPassword = .GetTeamPassword
            tCore.TeamSecondTournAppear = .TeamSecondTournAppear
            tCore.TeamSecondTournChamps = .TeamSecondTournChamps
            tCore.TeamThirdTournAppear = .TeamThirdTournAppear
            tCore.TeamThirdTournChamps = .TeamThirdTournChamps
            tCore.TeamFourthTournAppear = .TeamFourthTournAppear
            tCore.TeamFourthTournChamps = .TeamFourthTournChamps
            tCore.TeamSweet16s = .TeamSweet16s
            tCore.TeamWins = .TeamWins
            For jCount = 1 To 40
                ' Forty transfer-contact slots, read back by a 40-slot loop in GetTeam.
                tCore.TransferContact(jCount) = .GetTransferContact(jCount)
            Next
            tCore.TransOff = .TransOff
            tCore.WinPct = .WinPct
            tCore.Wins = .Wins
            'need this only for MP leagues that have their own database (but I'll save everything, just in case)
            For jCount = 1 To TeamList.Count
                ' vsTeamW and vsTeamL are filled together, one pair per team position, for slots 1
                ' to TeamList.Count.
                tCore.vsTeamW(jCount) = .GetvsTeamW(jCount)
                tCore.vsTeamL(jCount) = .GetvsTeamL(jCount)
            Next
            For jCount = 1 To 15
                ' CurrentPlayers and DepthChart share one 15-slot loop.
                tCore.CurrentPlayers(jCount) = .GetCurrentPlayers(jCount)
                tCore.DepthChart(jCount) = .GetDepthChart(jCount)
            Next
            ' SubMatrix and LockedMatrix are 5 by 22 and are read back in the same (row, column)
            ' order.
            For jCount = 1 To 5
                For kCount = 1 To 22
                    ' Both matrices are copied inside the same pair of loops, rows 1 to 5 outside
                    ' and columns 1 to 22 inside.
                    tCore.SubMatrix(jCount, kCount) = .GetSubMatrix(jCount, kCount)
                    tCore.LockedMatrix(jCount, kCount) = .GetLockedMatrix(jCount, kCount)
                Next
            Next
            For jCount = 1 To 10
                tCore.DefenseSets(jCount) = .GetDefenseSets(jCount)
                tCore.OffenseSets(jCount) = .GetOffenseSets(jCount)
                tCore.Playbook(jCount) = .GetPlaybook(jCount)
            Next
        End With
        FilePut(1, tCore)

    End Sub
    ''' <summary>
    ''' Writes three blocks of 30 TeamRecord_Input records for team iTeam, in the order game,
    ''' season, career. With 10 teams that is 10 × 90 = 900 records. tCore is reused, but all 17
    ''' slots are overwritten before each FilePut, so nothing carries over between entries.
    ''' </summary>
    Public Sub StoreTeamRecord(ByVal iTeam As Integer)
        ' tCore is initialized once and reused for all 90 records this routine writes.
        Dim tCore As TeamRecord_Input
        Dim jCount As Integer

        'fill the structure
        tCore.Initialize()
        'save off the regular season team game record
        For jCount = 1 To 30
            ' The ID is repeated on each of the 30 records. GetTeamRecord sets TeamID from each
            ' one, so the last record read decides it.
            tCore.ID = TeamGameRecordList.Item(iTeam).TeamID
            ' TeamGameRecordList.Item(iTeam) is the team's clsTeamRecord, and the trailing
            ' (jCount) selects entry jCount of it.
            With TeamGameRecordList.Item(iTeam)(jCount)
                For ijCount = 1 To 17
                    ' Seven parallel arrays, FirstName, LastName, dValue, iHome, iOpp, iTeam and
                    ' iYear, are filled from the entry through its Binary accessors.
                    tCore.FirstName(ijCount) = .BinaryGetFName(ijCount)
                    tCore.LastName(ijCount) = .BinaryGetLName(ijCount)
                    tCore.dValue(ijCount) = .BinaryGetValue(ijCount)
                    tCore.iHome(ijCount) = .BinaryGetHome(ijCount)
                    tCore.iOpp(ijCount) = .BinaryGetOpp(ijCount)
                    tCore.iTeam(ijCount) = .BinaryGetTeam(ijCount)
                    tCore.iYear(ijCount) = .BinaryGetYear(ijCount)
                Next
                ' One FilePut per entry, so the game block is 30 consecutive records.
                FilePut(1, tCore)
            End With
        Next
        'Now do Seasons
        For jCount = 1 To 30
            ' The season block starts right after the 30th game record, and GetTeamRecord reads it
            ' into a second clsTeamRecord.
            tCore.ID = TeamSeasonRecordList.Item(iTeam).TeamID
            With TeamSeasonRecordList.Item(iTeam)(jCount)
                For ijCount = 1 To 17
                    tCore.FirstName(ijCount) = .BinaryGetFName(ijCount)
                    tCore.LastName(ijCount) = .BinaryGetLName(ijCount)
                    tCore.dValue(ijCount) = .BinaryGetValue(ijCount)
                    tCore.iHome(ijCount) = .BinaryGetHome(ijCount)
                    tCore.iOpp(ijCount) = .BinaryGetOpp(ijCount)
                    tCore.iTeam(ijCount) = .BinaryGetTeam(ijCount)
                    tCore.iYear(ijCount) = .BinaryGetYear(ijCount)
                Next
                FilePut(1, tCore)
            End With
        Next

        'Now do the Career
        For jCount = 1 To 30
            ' The career block is the third and last for this team. The next team's game block
            ' follows it directly.
            tCore.ID = TeamCareerRecordList.Item(iTeam).TeamID
            With TeamCareerRecordList.Item(iTeam)(jCount)
                For ijCount = 1 To 17
                    tCore.FirstName(ijCount) = .BinaryGetFName(ijCount)
                    tCore.LastName(ijCount) = .BinaryGetLName(ijCount)
                    tCore.dValue(ijCount) = .BinaryGetValue(ijCount)
                    tCore.iHome(ijCount) = .BinaryGetHome(ijCount)
                    tCore.iOpp(ijCount) = .BinaryGetOpp(ijCount)
                    tCore.iTeam(ijCount) = .BinaryGetTeam(ijCount)
                    tCore.iYear(ijCount) = .BinaryGetYear(ijCount)
                Next
                FilePut(1, tCore)
            End With
        Next

    End Sub
    ''' <summary>
    ''' Same 3 × 30 layout as StoreTeamRecord, written once per conference from the Conf record
    ''' lists. iTeam here is a conference index.
    ''' </summary>
    Public Sub StoreConferenceRecord(ByVal iTeam As Integer)
        ' Same record type and reuse of tCore as StoreTeamRecord, with 90 records per conference.
        Dim tCore As TeamRecord_Input
        Dim jCount As Integer

        'fill the structure
        tCore.Initialize()
        'save off the regular season team game record
        For jCount = 1 To 30
            ' The ID field holds the TeamID property of the conference's record object, because
            ' conference tables use the same clsTeamRecord type as team tables.
            tCore.ID = ConfGameRecordList.Item(iTeam).TeamID
            With ConfGameRecordList.Item(iTeam)(jCount)
                For ijCount = 1 To 17
                    tCore.FirstName(ijCount) = .BinaryGetFName(ijCount)
                    tCore.LastName(ijCount) = .BinaryGetLName(ijCount)
                    tCore.dValue(ijCount) = .BinaryGetValue(ijCount)
                    tCore.iHome(ijCount) = .BinaryGetHome(ijCount)
                    tCore.iOpp(ijCount) = .BinaryGetOpp(ijCount)
                    tCore.iTeam(ijCount) = .BinaryGetTeam(ijCount)
                    tCore.iYear(ijCount) = .BinaryGetYear(ijCount)
                Next
                ' The conference blocks follow all team blocks, in ConferenceList order.
                FilePut(1, tCore)
            End With
        Next
        'Now do Seasons
        For jCount = 1 To 30
            tCore.ID = ConfSeasonRecordList.Item(iTeam).TeamID
            With ConfSeasonRecordList.Item(iTeam)(jCount)
                For ijCount = 1 To 17
                    tCore.FirstName(ijCount) = .BinaryGetFName(ijCount)
                    tCore.LastName(ijCount) = .BinaryGetLName(ijCount)
                    tCore.dValue(ijCount) = .BinaryGetValue(ijCount)
                    tCore.iHome(ijCount) = .BinaryGetHome(ijCount)
                    tCore.iOpp(ijCount) = .BinaryGetOpp(ijCount)
                    tCore.iTeam(ijCount) = .BinaryGetTeam(ijCount)
                    tCore.iYear(ijCount) = .BinaryGetYear(ijCount)
                Next
                FilePut(1, tCore)
            End With
        Next

        'Now do the Career
        For jCount = 1 To 30
            tCore.ID = ConfCareerRecordList.Item(iTeam).TeamID
            With ConfCareerRecordList.Item(iTeam)(jCount)
                For ijCount = 1 To 17
                    tCore.FirstName(ijCount) = .BinaryGetFName(ijCount)
                    tCore.LastName(ijCount) = .BinaryGetLName(ijCount)
                    tCore.dValue(ijCount) = .BinaryGetValue(ijCount)
                    tCore.iHome(ijCount) = .BinaryGetHome(ijCount)
                    tCore.iOpp(ijCount) = .BinaryGetOpp(ijCount)
                    tCore.iTeam(ijCount) = .BinaryGetTeam(ijCount)
                    tCore.iYear(ijCount) = .BinaryGetYear(ijCount)
                Next
                FilePut(1, tCore)
            End With
        Next

    End Sub
    ''' <summary>
    ''' The league-wide tables use the same 3 × 30 layout but are written once, not per team.
    ''' </summary>
    Public Sub StoreLeagueRecord()
        ' tCore is reused for all 90 league records.
        Dim tCore As TeamRecord_Input
        Dim jCount As Integer

        'fill the structure
        tCore.Initialize()
        ' LeagueGameRecord is a single clsTeamRecord rather than a list, so no index is passed in.
        With LeagueGameRecord
            For jCount = 1 To 30
                tCore.ID = .TeamID
                ' .item(jCount) resolves against LeagueGameRecord, the outer With. The inner With
                ' then refers to that entry, whose Binary accessors fill the 17 slots.
                With .item(jCount)
                    For ijCount = 1 To 17
                        tCore.FirstName(ijCount) = .BinaryGetFName(ijCount)
                        tCore.LastName(ijCount) = .BinaryGetLName(ijCount)
                        tCore.dValue(ijCount) = .BinaryGetValue(ijCount)
                        tCore.iHome(ijCount) = .BinaryGetHome(ijCount)
                        tCore.iOpp(ijCount) = .BinaryGetOpp(ijCount)
                        tCore.iTeam(ijCount) = .BinaryGetTeam(ijCount)
                        tCore.iYear(ijCount) = .BinaryGetYear(ijCount)
                    Next
                    FilePut(1, tCore)
                End With
            Next
        End With

        'Now do Seasons
        With LeagueSeasonRecord
            ' The season block uses LeagueSeasonRecord in the same way, and GetLeagueRecord reads
            ' it second.
            For jCount = 1 To 30
                tCore.ID = .TeamID
                With .item(jCount)
                    For ijCount = 1 To 17
                        tCore.FirstName(ijCount) = .BinaryGetFName(ijCount)
                        tCore.LastName(ijCount) = .BinaryGetLName(ijCount)
                        tCore.dValue(ijCount) = .BinaryGetValue(ijCount)
                        tCore.iHome(ijCount) = .BinaryGetHome(ijCount)
                        tCore.iOpp(ijCount) = .BinaryGetOpp(ijCount)
                        tCore.iTeam(ijCount) = .BinaryGetTeam(ijCount)
                        tCore.iYear(ijCount) = .BinaryGetYear(ijCount)
                    Next
                    FilePut(1, tCore)
                End With
            Next
        End With

        'Now do the Career
        With LeagueCareerRecord
            For jCount = 1 To 30
                tCore.ID = .TeamID
                With .item(jCount)
                    For ijCount = 1 To 17
                        tCore.FirstName(ijCount) = .BinaryGetFName(ijCount)
                        tCore.LastName(ijCount) = .BinaryGetLName(ijCount)
                        tCore.dValue(ijCount) = .BinaryGetValue(ijCount)
                        tCore.iHome(ijCount) = .BinaryGetHome(ijCount)
                        tCore.iOpp(ijCount) = .BinaryGetOpp(ijCount)
                        tCore.iTeam(ijCount) = .BinaryGetTeam(ijCount)
                        tCore.iYear(ijCount) = .BinaryGetYear(ijCount)
                    Next
                    FilePut(1, tCore)
                End With
            Next
        End With

    End Sub

    ''' <summary>
    ''' Current and tourney stats share Stat_Input, so changing that structure changes the layout of
    ''' both sections. The 16 FGLoc pairs match GetCurrentStats.
    ''' </summary>
    Public Sub StoreCurrentStats(ByVal iIndex As Integer)
        ' Stat_Input is shared with StoreTourneyStats, so both sections have the same record size.
        Dim tCore As Stat_Input
        Dim jCount As Integer
        'fill the structure
        tCore.Initialize()
        ' iIndex runs from 1 to CurrentStatsList.Count, so the records come out in list order.
        With CurrentStatsList.Item(iIndex)
            tCore.APG = .APG
            tCore.Assists = .Assists
            tCore.Blocks = .Blocks
            tCore.BPG = .BPG
            tCore.DoubleDoubles = .DoubleDoubles
            tCore.DQ = .DQ
            tCore.DRebs = .DRebs
            tCore.dRPG = .dRPG
            tCore.FG3PA = .FG3PA
            tCore.FG3PM = .FG3PM
            tCore.FG3PPct = .FG3PPct
            tCore.FGA = .FGA
            tCore.FGM = .FGM
            tCore.FGPct = .FGPct
            tCore.FTA = .FTA
            tCore.FTM = .FTM
            tCore.FTPct = .FTPct
            tCore.G = .G
            tCore.GS = .GS
            tCore.Minutes = .Minutes
            tCore.MPG = .MPG
            tCore.ORebs = .ORebs
            tCore.ORPG = .ORPG
            tCore.PlayerID = .PlayerID
            tCore.Points = .Points
            tCore.PPG = .PPG
            tCore.RPG = .RPG
            tCore.SeasonID = .SeasonID
            tCore.SPG = .SPG
            tCore.Steals = .Steals
            ' Team is taken through GetTeam and restored by SetTeam in GetCurrentStats.
            tCore.Team = .GetTeam
            tCore.TOPG = .TOPG
            tCore.TripleDoubles = .TripleDoubles
            tCore.Turnovers = .Turnovers
            tCore.Ejections = .Ejections
            tCore.Fouls = .Fouls
            tCore.Touches = .Touches
            tCore.OnFloor = .OnFloor
            tCore.OffFloor = .OffFloor
            tCore.DrivesFaced = .DrivesFaced
            tCore.DrivesStopped = .DrivesStopped
            tCore.ShotsFaced = .ShotsFaced
            tCore.PointsAllowed = .PointsAllowed
            tCore.TOForced = .TOForced
            tCore.Charges = .Charges
            tCore.Techs = .Techs
            For jCount = 1 To 16
                ' Attempt and make arrays share one loop over the 16 slots.
                tCore.FGLocA(jCount) = .GetFGLocA(jCount)
                tCore.FGLocM(jCount) = .GetFGLocM(jCount)
            Next
            ' TournamentID is assigned after the arrays, but its place in the record still follows
            ' Stat_Input's declaration order.
            tCore.TournamentID = .TournamentID

        End With
        FilePut(1, tCore)

    End Sub
    ''' <summary>
    ''' Mirror of StoreCurrentStats for TourneyStatsList. Keep the two field lists identical.
    ''' </summary>
    Public Sub StoreTourneyStats(ByVal iIndex As Integer)
        ' Same layout as StoreCurrentStats, but it reads from TourneyStatsList, and
        ' GetTourneyStats appends to TourneyStatsList.
        Dim tCore As Stat_Input
        Dim jCount As Integer
        'fill the structure
        tCore.Initialize()
        ' iIndex runs from 1 to TourneyStatsList.Count.
        With TourneyStatsList.Item(iIndex)
            tCore.APG = .APG
            tCore.Assists = .Assists
            tCore.Blocks = .Blocks
            tCore.BPG = .BPG
            tCore.DoubleDoubles = .DoubleDoubles
            tCore.DQ = .DQ
            tCore.DRebs = .DRebs
            tCore.dRPG = .dRPG
            tCore.FG3PA = .FG3PA
            tCore.FG3PM = .FG3PM
            tCore.FG3PPct = .FG3PPct
            tCore.FGA = .FGA
            tCore.FGM = .FGM
            tCore.FGPct = .FGPct
            tCore.FTA = .FTA
            tCore.FTM = .FTM
            tCore.FTPct = .FTPct
            tCore.G = .G
            tCore.GS = .GS
            tCore.Minutes = .Minutes
            tCore.MPG = .MPG
            tCore.ORebs = .ORebs
            tCore.ORPG = .ORPG
            tCore.PlayerID = .PlayerID
            tCore.Points = .Points
            tCore.PPG = .PPG
            tCore.RPG = .RPG
            tCore.SeasonID = .SeasonID
            tCore.SPG = .SPG
            tCore.Steals = .Steals
            tCore.Team = .GetTeam
            tCore.TOPG = .TOPG
            tCore.TripleDoubles = .TripleDoubles
            tCore.Turnovers = .Turnovers
            tCore.Ejections = .Ejections
            tCore.Fouls = .Fouls
            tCore.Touches = .Touches
            tCore.OnFloor = .OnFloor
            tCore.OffFloor = .OffFloor
            tCore.DrivesFaced = .DrivesFaced
            tCore.DrivesStopped = .DrivesStopped
            tCore.ShotsFaced = .ShotsFaced
            tCore.PointsAllowed = .PointsAllowed
            tCore.TOForced = .TOForced
            tCore.Charges = .Charges
            tCore.Techs = .Techs

            For jCount = 1 To 16
                tCore.FGLocA(jCount) = .GetFGLocA(jCount)
                tCore.FGLocM(jCount) = .GetFGLocM(jCount)
            Next
            tCore.TournamentID = .TournamentID
        End With
        FilePut(1, tCore)

    End Sub

    ''' <summary>
    ''' Each record holds 5 × 500 lineup combos and 22 × 500 lineup stats, 2,500 + 11,000 = 13,500
    ''' array values. All of them are written whatever number is actually used.
    ''' </summary>
    Public Sub StoreTeamStats(ByVal iIndex As Integer)
        ' A single record holding both the team totals and the large lineup arrays.
        Dim tCore As TeamStat_Input
        Dim jCount As Integer, kCount As Integer
        'fill the structure
        tCore.Initialize()
        ' This reads TeamStatsList.Item(iIndex), not TeamList. Entries are matched to teams here
        ' only by position, with TeamID copied into each record.
        With TeamStatsList.Item(iIndex)
            tCore.OpponentAssists = .OpponentAssists
            tCore.OpponentBlocks = .OpponentBlocks
            tCore.OpponentFG3PA = .OpponentFG3PA
            tCore.OpponentFG3PM = .OpponentFG3PM
            tCore.OpponentFGA = .OpponentFGA
            tCore.OpponentFGM = .OpponentFGM
            tCore.OpponentFTA = .OpponentFTA
            tCore.OpponentFTM = .OpponentFTM
            tCore.OpponentPoints = .OpponentPoints
            tCore.OpponentDefRebounds = .OpponentDefRebounds
            tCore.OpponentOffRebounds = .OpponentOffRebounds
            tCore.OpponentSteals = .OpponentSteals
            tCore.OpponentTurnovers = .OpponentTurnovers
            tCore.TeamAssists = .TeamAssists
            tCore.TeamBlocks = .TeamBlocks
            tCore.TeamFG3PA = .TeamFG3PA
            tCore.TeamFG3PM = .TeamFG3PM
            tCore.TeamFGA = .TeamFGA
            tCore.TeamFGM = .TeamFGM
            tCore.TeamFTA = .TeamFTA
            tCore.TeamFTM = .TeamFTM
            tCore.TeamG = .TeamG
            tCore.TeamID = .TeamID
            tCore.TeamName = .GetTeamName
            tCore.TeamPoints = .TeamPoints
            tCore.TeamDefRebounds = .TeamDefRebounds
            tCore.TeamOffRebounds = .TeamOffRebounds
            tCore.TeamSteals = .TeamSteals
            tCore.TeamTurnovers = .TeamTurnovers

            For jCount = 1 To 5
                For kCount = 1 To 500
                    ' All 500 columns of every combo row are copied, used or not.
                    tCore.LineupCombo(jCount, kCount) = .GetLineupCombo(jCount, kCount)
                Next
            Next
            For jCount = 1 To 22
                For kCount = 1 To 500
                    ' With 10 teams, this section stores 10 × 13,500 = 135,000 lineup values.
                    tCore.LineupStat(jCount, kCount) = .GetLineupStat(jCount, kCount)
                Next
            Next
        End With
        FilePut(1, tCore)

    End Sub
    ''' <summary>
    ''' Called only from StorePlayer, immediately after that player's record, so its position in the
    ''' file depends on the player it belongs to.
    ''' </summary>
    Public Sub StorePlayerGameStats(ByVal oGameStat As clsGameStat)
        'Note: Game stats are always stored as a part of Player and not univerally in the binary file
        Dim tCore As GameStat_Input
        'fill the structure
        With oGameStat
            ' oGameStat is handed in by StorePlayer from the player's own list rather than looked
            ' up by index.
            tCore.Assists = .Assists
            tCore.Blocks = .Blocks
            tCore.GameDate = .GameDate
            tCore.DRebs = .DRebs
            tCore.FG3PA = .FG3PA
            tCore.FG3PM = .FG3PM
            tCore.FGA = .FGA
            tCore.FGM = .FGM
            tCore.Fouls = .Fouls
            tCore.FTA = .FTA
            tCore.FTM = .FTM
            ' GameID, Opponent and Team come through Get accessors and are restored by Set methods
            ' in GetPlayerGameStats.
            tCore.GameID = .GetGameID
            tCore.HomeID = .HomeID
            tCore.Minutes = .Minutes
            tCore.Opponent = .GetOpponent
            tCore.OpponentID = .OpponentID
            tCore.ORebs = .ORebs
            tCore.PlayerID = .PlayerID
            tCore.PlusMinus = .PlusMinus
            tCore.Points = .Points
            tCore.Position = .Position
            tCore.Rookie = .Rookie
            tCore.Starter = .Starter
            tCore.StartingPosition = .StartingPosition
            tCore.Steals = .Steals
            tCore.Team = .GetTeam
            tCore.TeamID = .TeamID
            tCore.Turnovers = .Turnovers
            tCore.VisitorID = .VisitorID
        End With
        ' Each record lands directly after the player record or after the previous game stat of
        ' the same player.
        FilePut(1, tCore)

    End Sub

    Public Sub StoreInjuryList(ByVal iIndex As Integer)
        Dim tCore As Injury_Input
        With InjuryList.Item(iIndex)
            tCore.InjuryID = .InjuryID
            ' The injury name goes out through GetInjuryName and comes back through SetInjuryName.
            tCore.InjuryName = .GetInjuryName
            tCore.InjuryCode = .InjuryCode
            tCore.MaxTime = .MaxTime
            tCore.EffBlocking = .EffBlocking
            tCore.EffDefense = .EffDefense
            tCore.EffEndurance = .EffEndurance
            tCore.EffHandling = .EffHandling
            tCore.EffPassing = .EffPassing
            tCore.EffRebounding = .EffRebounding
            tCore.EffScoring = .EffScoring
            tCore.EffShooting = .EffShooting
            tCore.EffStealing = .EffStealing
        End With
        ' Injuries are written in InjuryList order, and GetInjuryList appends them back in that
        ' order.
        FilePut(1, tCore)

    End Sub
    ''' <summary>
    ''' Writes game j of schedule list i. StoreBinary has already written the count for list i.
    ''' </summary>
    Public Sub StoreSchedule(ByVal i As Integer, ByVal j As Integer)
        ' One Schedule_Input per game, written after the count that StoreBinary already put down
        ' for list i.
        Dim tCore As Schedule_Input
        Dim jCount As Integer
        'fill the structure
        tCore.Initialize()

        ' ScheduleList(i).Item(j) is game j of list i. StoreBinary passes j from 1 to that list's
        ' count.
        With ScheduleList(i).Item(j)
            tCore.Attendance = .Attendance
            tCore.GameDate = .GameDate
            tCore.GameNo = .GameNo
            tCore.Home = .Home
            tCore.HomeBiggestLead = .HomeBiggestLead
            tCore.HomeFastBreakPoints = .HomeFastBreakPoints
            tCore.HomeH1 = .HomeH1
            tCore.HomeH2 = .HomeH2
            tCore.HomeHighAssists = .HomeHighAssists
            tCore.HomeHighAssistsPlayer = .HomeHighAssistsPlayer
            tCore.HomeHighPoints = .HomeHighPoints
            tCore.HomeHighPointsPlayer = .HomeHighPointsPlayer
            tCore.HomeHighRebounds = .HomeHighRebounds
            tCore.HomeHighReboundsPlayer = .HomeHighReboundsPlayer
            For jCount = 1 To 10
                ' Ten HomeInc slots here and ten VisitorInc slots further down are read back by
                ' GetSchedule in the same order.
                tCore.HomeInc(jCount) = .GetHomeInc(jCount)
            Next
            tCore.HomeOT = .HomeOT
            tCore.HomePointsInPaint = .HomePointsInPaint
            tCore.HomeRank = .HomeRank
            tCore.HomeScore = .HomeScore
            tCore.HomeSecondChancePoints = .HomeSecondChancePoints
            tCore.HomeSeed = .HomeSeed
            tCore.LeadChanges = .LeadChanges
            ' Locked is saved as stored, unlike PlayWatch.
            tCore.Locked = .Locked
            ' PlayWatch is always saved as False, so every game comes back from a load with
            ' PlayWatch off, whatever its value in memory.
            tCore.PlayWatch = False
            tCore.POTG = .POTG
            tCore.Region = .Region
            tCore.Ties = .Ties
            tCore.Tournament = .Tournament
            tCore.TournamentNumber = .TournamentNumber
            tCore.Visitor = .Visitor
            tCore.VisitorBiggestLead = .VisitorBiggestLead
            tCore.VisitorFastBreakPoints = .VisitorFastBreakPoints
            tCore.VisitorH1 = .VisitorH1
            tCore.VisitorH2 = .VisitorH2
            tCore.VisitorHighAssists = .VisitorHighAssists
            tCore.VisitorHighAssistsPlayer = .VisitorHighAssistsPlayer
            tCore.VisitorHighPoints = .VisitorHighPoints
            tCore.VisitorHighPointsPlayer = .VisitorHighPointsPlayer
            tCore.VisitorHighRebounds = .VisitorHighRebounds
            tCore.VisitorHighReboundsPlayer = .VisitorHighReboundsPlayer
            For jCount = 1 To 10
                tCore.VisitorInc(jCount) = .GetVisitorInc(jCount)
            Next
            tCore.VisitorOT = .VisitorOT
            tCore.VisitorPointsInPaint = .VisitorPointsInPaint
            tCore.VisitorRank = .VisitorRank
            tCore.VisitorScore = .VisitorScore
            tCore.VisitorSecondChancePoints = .VisitorSecondChancePoints
            tCore.VisitorSeed = .VisitorSeed
        End With
        FilePut(1, tCore)

    End Sub
    Public Sub StoreAward(ByVal iIndex As Integer)
        Dim tCore As Award_Input
        With AwardList.Item(iIndex)
            ' The award, player name and team name are strings read through getters. The other
            ' award fields are copied directly.
            tCore.Award = .GetAward
            tCore.GameMonth = .GameMonth
            tCore.PlayerID = .PlayerID
            tCore.PlayerName = .GetPlayerName
            tCore.ConfID = .ConfID
            tCore.Season = .Season
            tCore.TeamName = .GetTeamName
            tCore.Week = .Week
        End With
        ' Awards are written in AwardList order.
        FilePut(1, tCore)
    End Sub
    ''' <summary>
    ''' 200 slots each of credits, player and rank per report, matching GetRecruitReports.
    ''' </summary>
    Public Sub StoreRecruitReport(ByVal iIndex As Integer)
        Dim tCore As RecruitReport_Input
        Dim jCount As Integer
        ' Initialize prepares tCore before its three 200-slot arrays are filled.
        tCore.Initialize()

        With RecruitReportList.Item(iIndex)
            tCore.ReportID = .ReportID
            For jCount = 1 To 200
                ' Credits, Player and Rank are filled in one pass, so slot n of each array is
                ' written together.
                tCore.Credits(jCount) = .GetCredits(jCount)
                tCore.Player(jCount) = .GetPlayer(jCount)
                tCore.Rank(jCount) = .GetRank(jCount)
            Next
        End With
        FilePut(1, tCore)
    End Sub

    Public Sub StoreTransfer(ByVal iIndex As Integer)
        Dim tCore As Transfer_Input
        Dim jCount As Integer
        'fill the structure
        tCore.Initialize()
        With TransferList.Item(iIndex)
            tCore.PlayerID = .PlayerID
            tCore.TransferFrom = .TransferFrom
            For jCount = 1 To 10
                ' All ten TopTen slots are always written.
                tCore.TopTen(jCount) = .GetTopTen(jCount)
            Next
            ' Only the first TeamList.Count point and offer slots are filled, while GetTransfer
            ' reads 363. Slots past the team count keep what Initialize gave them.
            For jCount = 1 To TeamList.Count
                ' For example, with 64 teams, 64 pairs are copied and slots 65 to 363 keep their
                ' Initialize values.
                tCore.PointsSpent(jCount) = .GetPointsSpent(jCount)
                tCore.ScholarshipOffer(jCount) = .GetScholarshipOffer(jCount)
            Next
        End With
        FilePut(1, tCore)
    End Sub
    ''' <summary>
    ''' Writes the single League_Input. Five of the graphics paths stored here are replaced by
    ''' LoadGameBinary after a load.
    ''' </summary>
    Public Sub StoreLeague()
        ' One League_Input for the whole league, written between the recruit reports and the team
        ' record tables.
        Dim tCore As League_Input
        Dim jCount As Integer
        'fill the structure
        tCore.Initialize()
        With League
            tCore.AllowConfMove = .AllowConfMove
            tCore.AllowIllegalRec = .AllowIllegalRec
            tCore.MaxReqYears = .MaxReqYears
            tCore.LeaveEarlyLevel = .LeaveEarlyLevel
            tCore.AutoDepth = .AutoDepth
            tCore.AutoManage = .AutoManage
            tCore.AutoOffseason = .AutoOffseason
            tCore.CoachPhotoPath = .GetCoachPhotoPath
            tCore.CourtPath = .GetCourtPath
            ' The same League.GameDate value also decides, in StoreBinary, whether the
            ' linked-league export runs.
            tCore.GameDate = .GameDate
            tCore.DisplayMode = .DisplayMode
            tCore.FirstYear = .FirstYear
            tCore.InjuryFactor = .InjuryFactor
            tCore.IsMPLeague = .IsMPLeague
            tCore.IsRelegationLeague = .IsRelegationLeague
            tCore.JobPressure = .JobPressure
            tCore.JerseyPath = .GetJerseyPath
            tCore.LastHTML = .LastHTML
            tCore.LeagueLogoPath = .GetLeagueLogoPath
            tCore.LeagueName = .GetLeagueName
            tCore.LogoPath = .GetLogoPath
            tCore.MainTourn = .GetMainTourn
            tCore.MainTourn16 = .GetMainTourn16
            tCore.MainTourn8 = .GetMainTourn8
            tCore.MainTourn4 = .GetMainTourn4
            tCore.NoFire = .NoFire
            tCore.NoRatings = .NoRatings
            tCore.NumTeams = .NumTeams
            tCore.PhotoPath = .GetPhotoPath
            ' SaveName is also the folder name StoreBinary uses for the database backups.
            tCore.SaveName = .GetSaveName
            tCore.SeasonID = .SeasonID
            tCore.SecondTourn = .GetSecondTourn
            tCore.ThirdTourn = .GetThirdTourn
            tCore.FourthTourn = .GetFourthTourn
            tCore.OutputPBP = .OutputPBP
            tCore.RecruitingDifficulty = .RecruitingDifficulty
            tCore.AutoSave = .AutoSave
            tCore.AutoSim = .AutoSim
            tCore.StopOnEmail = .StopOnEmail
            tCore.StopOnInjury = .StopOnInjury
            tCore.TeamLoaded = .TeamLoaded
            ' TotalCIDs and TotalPIDs are saved with the league, so their values resume from the
            ' saved state after a load.
            tCore.TotalCIDs = .TotalCIDs
            tCore.TotalPIDs = .TotalPIDs
            tCore.UseQuickRecruiting = .UseQuickRecruiting
            tCore.UseSound = .UseSound
            tCore.SimStyle = .SimStyle
            tCore.MakeGameLogs = .MakeGameLogs
            tCore.ShowPriorSimDay = .ShowPriorSimDay
            ' IsLinkedLeague is saved here and is the same flag StoreBinary checks before
            ' exporting linked data.
            tCore.IsLinkedLeague = .IsLinkedLeague
            tCore.UseTransferPortal = .UseTransferPortal
            tCore.TickerDisplay = .TickerDisplay
            ' The four FTP strings are copied through their getters, like the other text settings.
            tCore.FTPPassword = .GetFTPPassword
            tCore.FTPSite = .GetFTPSite
            tCore.FTPUser = .GetFTPUser
            tCore.FTPPath = .GetFTPPath

            ' Both polls are 25 rows by 2 columns.
            For jCount = 1 To 25
                For ijCount = 1 To 2
                    ' Both polls share one pair of loops, rows 1 to 25 outside and columns 1 to 2
                    ' inside. GetLeague reads them with the same nesting.
                    tCore.APPoll(jCount, ijCount) = .GetAPPoll(jCount, ijCount)
                    tCore.WSPoll(jCount, ijCount) = .GetWSPoll(jCount, ijCount)
                Next
            Next
            For jCount = 1 To 50
                ' All 50 NortonList slots are written.
                tCore.NortonList(jCount) = .GetNortonList(jCount)
            Next
            For jCount = 1 To 4
                ' Four region slots, restored by SetRegions in GetLeague.
                tCore.Regions(jCount) = .GetRegions(jCount)
            Next
            ' Nineteen tournament slots, each with a lock flag, a logo and a name.
            For jCount = 1 To 19
                tCore.TournLocked(jCount) = .GetTournLocked(jCount)
                tCore.TournLogo(jCount) = .GetTournLogo(jCount)
                tCore.TournName(jCount) = .GetTournName(jCount)
            Next
            tCore.GameType = .GameType
            tCore.SelectReport = .SelectReport
            tCore.SelectList = .SelectList
            tCore.SelectAvail = .SelectAvail
            tCore.SelectJuco = .SelectJuco
            tCore.SelectPosition = .SelectPosition
            tCore.SelectStar = .SelectStar
            tCore.LastColSort = .LastColSort

        End With
        FilePut(1, tCore)
    End Sub
    Public Sub StoreSuggestion(ByVal iIndex As Integer)
        Dim tCore As Suggestion_Input
        With SuggestionList.Item(iIndex)
            tCore.Length = .Length
            tCore.OldRating = .OldRating
            tCore.OldRating2 = .OldRating2
            tCore.Player = .Player
            tCore.SuggestedBy = .SuggestedBy
            tCore.SuggestedTo = .SuggestedTo
            tCore.SuggestionID = .SuggestionID
            tCore.TeamID = .TeamID
            tCore.TimeExpired = .TimeExpired
        End With
        FilePut(1, tCore)
    End Sub
    Public Sub StorePlay(ByVal iIndex As Integer)
        ' One Play_Input per play, in PlayList order.
        Dim tCore As Play_Input
        Dim jCount As Integer, kCount As Integer
        'fill the structure
        tCore.Initialize()
        With PlayList.Item(iIndex)
            tCore.PlayID = .PlayID
            tCore.PlayName = .GetPlayName
            tCore.TotalStages = .TotalStages
            For jCount = 1 To 10
                ' Action and Target hold one slot per stage, for ten stages. Stages past
                ' TotalStages are written as well.
                tCore.Action(jCount) = .GetAction(jCount)
                tCore.Target(jCount) = .GetTarget(jCount)
                For kCount = 1 To 5

                    ' Location is indexed (slot, stage), with kCount running 1 to 5 inside stage
                    ' jCount 1 to 10. GetPlay uses the same index order.
                    tCore.Location(kCount, jCount) = .GetLocation(kCount, jCount)
                Next
            Next
        End With
        ' Plays come just before recruits, which are the last section.
        FilePut(1, tCore)
    End Sub
    ''' <summary>
    ''' Copies one recruit into a Recruit_Input and appends it. Recruits are the last section of the
    ''' file.
    ''' </summary>
    Public Sub StoreRecruit(ByVal iIndex As Integer)
        ' Recruit_Input is a separate structure from Player_Input, with its own array sizes.
        Dim tCore As Recruit_Input
        Dim jCount As Integer
        'fill the structure
        tCore.Initialize()
        With RecruitList.Item(iIndex)
            tCore.Age = .Age
            tCore.APG = .APG
            tCore.BPG = .BPG
            tCore.CampAttend = .CampAttend
            tCore.CommittedTeam = .CommittedTeam
            tCore.Consistency = .Consistency
            tCore.Country = .Country
            tCore.Credits = .Credits
            tCore.CreditsPot = .CreditsPot
            ' Display height, names, home details and photo go through getters. The other fields
            ' are copied directly.
            tCore.DisplayHeight = .GetDisplayHeight
            tCore.Durability = .Durability
            tCore.Endurance = .Endurance
            tCore.FG3APG = .FG3APG
            tCore.FG3Percent = .FG3Percent
            tCore.FGAPG = .FGAPG
            tCore.FGPercent = .FGPercent
            tCore.FirstName = .GetFirstName
            tCore.FPG = .FPG
            tCore.FTPercent = .FTPercent
            tCore.GPA = .GPA
            tCore.Height = .Height
            tCore.HighSchool = .GetHighSchool
            tCore.HomeState = .GetHomeState
            tCore.HomeTown = .GetHomeTown
            tCore.LastName = .GetLastName
            tCore.ModelNumber = .ModelNumber
            tCore.MPG = .MPG
            tCore.NumParents = .NumParents
            tCore.ParentInfluence = .ParentInfluence
            tCore.ParentsWealth = .ParentsWealth
            tCore.Personality = .Personality
            ' The photo comes from GetPhotoPath and is restored with SetPhoto in GetRecruit.
            tCore.Photo = .GetPhotoPath
            tCore.Popularity = .Popularity
            tCore.Position = .Position
            tCore.PPG = .PPG
            tCore.PrefDrive = .PrefDrive
            tCore.PrefDunk = .PrefDunk
            tCore.PrefJumper = .PrefJumper
            tCore.PrefPerim = .PrefPerim
            tCore.PrefPost = .PrefPost
            tCore.Qualified = .Qualified
            ' RecruitID is copied unchanged, and nothing here renumbers recruits.
            tCore.RecruitID = .RecruitID
            tCore.RPG = .RPG
            tCore.SAT = .SAT
            tCore.Signed = .Signed
            tCore.SPG = .SPG
            tCore.TOPG = .TOPG
            tCore.Verbal = .Verbal
            tCore.Weight = .Weight
            tCore.WillDeclare = .WillDeclare
            tCore.WorkEthic = .WorkEthic
            tCore.Year = .Year
            For jCount = 1 To 2
                ' Recruits carry two slots per rating array, where StorePlayer writes four for
                ' players.
                tCore.Athletic(jCount) = .GetAthletic(jCount)
                tCore.BballIQ(jCount) = .GetBballIQ(jCount)
                tCore.Block(jCount) = .GetBlock(jCount)
                tCore.Defender(jCount) = .GetDefender(jCount)
                tCore.Discipline(jCount) = .GetDiscipline(jCount)
                tCore.DrawFoul(jCount) = .GetDrawFoul(jCount)
                tCore.DReb(jCount) = .GetDReb(jCount)
                tCore.FG3(jCount) = .GetFG3(jCount)
                tCore.FGD(jCount) = .GetFGD(jCount)
                tCore.FGI(jCount) = .GetFGI(jCount)
                tCore.FGJ(jCount) = .GetFGJ(jCount)
                tCore.FT(jCount) = .GetFT(jCount)
                tCore.Handling(jCount) = .GetHandling(jCount)
                tCore.OReb(jCount) = .GetOReb(jCount)
                tCore.Passing(jCount) = .GetPassing(jCount)
                tCore.Scoring(jCount) = .GetScoring(jCount)
                tCore.Steal(jCount) = .GetSteal(jCount)
            Next
            For jCount = 1 To 10
                ' Two ten-slot arrays, as in StorePlayer.
                tCore.DefenseAware(jCount) = .GetDefenseAware(jCount)
                tCore.OffenseAware(jCount) = .GetOffenseAware(jCount)
            Next
            ' Unlike StoreTeam and StoreTransfer, all 363 slots are written here regardless of the
            ' team count.
            For jCount = 1 To 363
                'need all of the data for multiplayer leagues
                tCore.Bribes(jCount) = .GetBribes(jCount)
                ' All six per-team arrays are filled in the same pass over slots 1 to 363.
                tCore.Interest(jCount) = .GetInterest(jCount)
                tCore.PointsSpent(jCount) = .GetPointsSpent(jCount)
                tCore.ScholarshipOffer(jCount) = .GetScholarshipOffer(jCount)
                tCore.ScoutedCredits(jCount) = .GetScoutedCredits(jCount)
                tCore.Visited(jCount) = .GetVisited(jCount)
            Next
            For jCount = 1 To 2
                ' These five arrays have two slots each and share one loop.
                tCore.NationalRank(jCount) = .GetNationalRank(jCount)
                tCore.NationalRankLast(jCount) = .GetNationalRankLast(jCount)
                tCore.ParentsSchools(jCount) = .GetParentsSchools(jCount)
                tCore.RegionRank(jCount) = .GetRegionRank(jCount)
                tCore.RegionRankLast(jCount) = .GetRegionRankLast(jCount)
            Next
            For jCount = 1 To 5
                tCore.ParentsTop(jCount) = .GetParentsTop(jCount)
            Next
            For jCount = 1 To 10
                tCore.PlayerTop(jCount) = .GetPlayerTop(jCount)
            Next
            For jCount = 1 To 7
                tCore.ParentWants(jCount) = .GetParentWants(jCount)
                tCore.PlayerWants(jCount) = .GetPlayerWants(jCount)
            Next
            For jCount = 1 To 4
                tCore.WSSNRank(jCount) = .GetWSSNRank(jCount)
                tCore.WSSNRankLast(jCount) = .GetWSSNRankLast(jCount)
            Next
        End With
        ' This is the final record type in the file. Nothing is written after the last recruit.
        FilePut(1, tCore)
    End Sub

    'File -> binary functions
    '------------------------
    Public Sub GetBinary(ByVal sFile As String)
        ' Reads the sections in the exact order StoreBinary wrote them. Every list is appended to,
        ' so CleanStructure must have emptied them first. The record-table loops use
        ' TeamList.Count and ConferenceList.Count, which equal the stored counts only when those
        ' lists started empty.
        Dim iCount As Integer, jCount As Integer
        ' FileOpen sits outside the Try. If opening fails, no FileClose runs and nothing has been
        ' read.
        FileOpen(1, sFile, OpenMode.Binary, OpenAccess.Read)
        ' An exception from any Get routine leaves GetBinary after the file is closed. Lists
        ' already appended to keep their partial contents.
        Try

        ' The header must be read first, because every count-driven loop below uses Config.
        GetConfig()
        For iCount = 1 To Config.iCoaches
            ' Each Get routine reads its record at the current position and appends it to its
            ' list.
            GetCoach()
        Next
        For iCount = 1 To Config.iPlayers
            ' GetPlayer also reads that player's game-stat records, so this loop can read far more
            ' records than iPlayers.
            GetPlayer()
        Next
        For iCount = 1 To Config.iTeams
            GetTeam()
        Next
        For iCount = 1 To Config.iConferences
            GetConference()
        Next
        For iCount = 1 To Config.iCurrentStats
            GetCurrentStats()
        Next
        For iCount = 1 To Config.iTourneyStats
            GetTourneyStats()
        Next
        ' Team stats have no stored count and are read one per team.
        For iCount = 1 To Config.iTeams
            ' With iTeams at 10, ten TeamStat_Input records are read here, whatever
            ' TeamStatsList.Count was at save time.
            GetTeamStats()
        Next
        For iCount = 1 To Config.iInjuries
            GetInjuryList()
        Next
        For i = 1 To 142
            ' jCount receives the count written before each schedule list and is reused for every
            ' list.
            FileGet(1, jCount)
            ' A count of 0 skips this loop, and the next value read is the following list's count.
            For j = 1 To jCount
                ' GetSchedule is given only the list index and appends to that list.
                GetSchedule(i)
            Next
        Next
        For iCount = 1 To Config.iAwards
            GetAward()
        Next
        For iCount = 1 To Config.iRecruitReports
            GetRecruitReports()
        Next
        ' GetLeague sits between the recruit reports and the record tables, at the same position
        ' where StoreLeague wrote its record.
        GetLeague()
        For iCount = 1 To TeamList.Count
            GetTeamRecord()
        Next
        For iCount = 1 To ConferenceList.Count
            GetConferenceRecord()
        Next
        ' Read once, straight into the three league record objects.
        GetLeagueRecord()
        For iCount = 1 To Config.iTransfers
            GetTransfer()
        Next
        For iCount = 1 To Config.iSuggestions
            GetSuggestions()
        Next
        For iCount = 1 To Config.iPlays
            GetPlay()
        Next
        For iCount = 1 To Config.iRecruitPool
            ' Recruits are the final section. After them the Finally block closes the file.
            GetRecruit()
        Next

        Finally
            ' Runs on success and on error alike, so file number 1 is free afterwards.
            FileClose(1)
        End Try

    End Sub

    'Private get at startup section
    '-------------------------------
    Public Sub GetConfig()
        ' Fills Config from the header. Every count-driven loop in GetBinary depends on these
        ' values.
        Dim tCore As Config_Input
        ' Reads the header at the very start of the file. GetBinary calls this immediately after
        ' opening.
        FileGet(1, tCore)
        ' Config is the object CleanStructure created. Only its count fields are set here.
        With Config
            .iAwards = tCore.iAwards
            .iCoaches = tCore.iCoaches
            .iConferences = tCore.iConferences
            .iCurrentStats = tCore.iCurrentStats
            .iInjuries = tCore.iInjuries
            .iPlayers = tCore.iPlayers
            .iPlays = tCore.iPlays
            .iRecruitPool = tCore.iRecruitPool
            .iSuggestions = tCore.iSuggestions
            .iTeams = tCore.iTeams
            .iTransfers = tCore.iTransfers
            .iTourneyStats = tCore.iTourneyStats
            .iRecruitReports = tCore.iRecruitReports
        End With

    End Sub
    ''' <summary>
    ''' Builds one clsCoach from the next Coach_Input and appends it, so CoachList order follows
    ''' file order.
    ''' </summary>
    Public Sub GetCoach()
        Dim tCore As Coach_Input
        Dim oItem As clsCoach
        Dim jCount As Integer
        ' A new clsCoach per call, so nothing carries over between coaches.
        oItem = New clsCoach
        ' FileGet fills tCore from the next bytes, using the same Coach_Input layout StoreCoach
        ' wrote.
        FileGet(1, tCore)
        With oItem
            .Academics = tCore.Academics
            .AllAmericanPlayers = tCore.AllAmericanPlayers
            .AllConfPlayers = tCore.AllConfPlayers
            .AlmaMater = tCore.AlmaMater
            .Ambition = tCore.Ambition
            .CareerEarnings = tCore.CareerEarnings
            .Championships = tCore.Championships
            .CoachAge = tCore.CoachAge
            .CoachExperience = tCore.CoachExperience
            .CoachID = tCore.CoachID
            .CoachLosses = tCore.CoachLosses
            ' String fields come back through setter methods rather than property assignment.
            .SetCoachPassword(tCore.CoachPassword)
            .SetCoachPhoto(tCore.CoachPhoto)
            .CoachWins = tCore.CoachWins
            .ConfChamps = tCore.ConfChamps
            .ConfCOY = tCore.ConfCOY
            .ContractPerYear = tCore.ContractPerYear
            .ContractYears = tCore.ContractYears
            .CrashDefReb = tCore.CrashDefReb
            .CrashOffReb = tCore.CrashOffReb
            .CurrentRep = tCore.CurrentRep
            .DefIntensity = tCore.DefIntensity
            ' Indexed setters take the value first and the slot second.
            .SetDefSkill(tCore.DefSkill(1), 1)
            .SetDefSkill(tCore.DefSkill(2), 2)
            .Destiny = tCore.Destiny
            .SetDevPlayer(tCore.DevPlayer(1), 1)
            .SetDevPlayer(tCore.DevPlayer(2), 2)
            .DevPoints = tCore.DevPoints
            .Discipline = tCore.Discipline
            .DraftedPlayers = tCore.DraftedPlayers
            .Final4s = tCore.Final4s
            .FireRating = tCore.FireRating
            .SetFirstName(tCore.FirstName)
            .FullCtD = tCore.FullCtD
            .HistoricalRep = tCore.HistoricalRep
            .Integrity = tCore.Integrity
            .IsHuman = tCore.IsHuman
            .SetLastName(tCore.LastName)
            .Level = tCore.Level
            .MainDef = tCore.MainDef
            .MainPress = tCore.MainPress
            .MainTournAppear = tCore.MainTournAppear
            .Mentor = tCore.Mentor
            .NationalCOY = tCore.NationalCOY
            .NationalPOYs = tCore.NationalPOYs
            .NormalOff = tCore.NormalOff
            .OffFocus = tCore.OffFocus
            .OffPace = tCore.OffPace
            .SetOffSkill(tCore.OffSkill(1), 1)
            .SetOffSkill(tCore.OffSkill(2), 2)
            For jCount = 1 To 50
                ' All 50 pipeline slots are read, as written.
                .SetPipeline(tCore.Pipeline(jCount), jCount)
            Next
            .PlayerPref = tCore.PlayerPref
            For jCount = 1 To 100
                .SetProteges(tCore.Proteges(jCount), jCount)
            Next
            .IsProtege = tCore.IsProtege
            .RecPoints = tCore.RecPoints
            .Rotation = tCore.Rotation
            .SetRecruiting(tCore.Recruiting(1), 1)
            .SetRecruiting(tCore.Recruiting(2), 2)
            .SetScouting(tCore.Scouting(1), 1)
            .SetScouting(tCore.Scouting(2), 2)
            .ScoutPoints = tCore.ScoutPoints
            .SecondTournAppear = tCore.SecondTournAppear
            .SecondTournChamps = tCore.SecondTournChamps
            .ThirdTournAppear = tCore.ThirdTournAppear
            .ThirdTournChamps = tCore.ThirdTournChamps
            .FourthTournAppear = tCore.FourthTournAppear
            .FourthTournChamps = tCore.FourthTournChamps
            .Sweet16s = tCore.Sweet16s
            .TeamID = tCore.TeamID
            .Temper = tCore.Temper
            .TransOff = tCore.TransOff
            .TwentyWinSeasons = tCore.TwentyWinSeasons
            .UniqueCID = tCore.UniqueCID
            .ZoneD = tCore.ZoneD
            .CoachStyle = tCore.CoachStyle
            ' The record's VacationMode is assigned to the class property VactionMode.
            .VactionMode = tCore.VacationMode
        End With
        ' Appending keeps file order, so coach n in the file becomes CoachList item n.
        CoachList.Add(oItem)
    End Sub
    Public Sub GetConference()
        Dim tCore As Conference_Input
        Dim oItem As clsConference
        Dim iCount As Integer

        ' A fresh structure is created before FileGet fills it.
        tCore = New Conference_Input
        oItem = New clsConference
        FileGet(1, tCore)
        With oItem
            .SetConfAbbrev(tCore.ConfAbbrev)
            .ConferenceID = tCore.ConferenceID
            .SetConfName(tCore.ConfName)
            .ConfTourn = tCore.ConfTourn
            .SetConfType(tCore.ConfType)
            For iCount = 1 To 2
                ' Both division names are restored, whatever NumDiv holds.
                .SetDivName(tCore.DivName(iCount), iCount)
            Next
            .SetLogoPath(tCore.LogoPath)
            .NumDiv = tCore.NumDiv
            .NumInTourn = tCore.NumInTourn
            .NumTeams = tCore.NumTeams
            .Prestige = tCore.Prestige
            For iCount = 1 To 16
                ' All 16 team slots are restored, whatever NumTeams holds.
                .SetTeams(tCore.Teams(iCount), iCount)
            Next
            .SetTournType(tCore.TournType)
        End With
        ' Conferences are appended in file order.
        ConferenceList.Add(oItem)

    End Sub
    ''' <summary>
    ''' Reads one player, then immediately reads that player's game stats before the next player
    ''' record.
    ''' </summary>
    Public Sub GetPlayer()

        Dim tCore As Player_Input
        Dim oItem As clsPlayer
        Dim iCount As Integer, jCount As Integer
        ' A new clsPlayer per call. Its own game-stat list receives the records read further down.
        oItem = New clsPlayer
        ' Reads the Player_Input that StorePlayer wrote, which ends where the player's game stats
        ' begin.
        FileGet(1, tCore)
        With oItem
            .Age = tCore.Age
            .AttitudeC = tCore.AttitudeC
            .AttitudeT = tCore.AttitudeT
            .Consistency = tCore.Consistency
            .Country = tCore.Country
            .Credits = tCore.Credits
            .CreditsPot = tCore.CreditsPot
            .DayInjured = tCore.DayInjured
            .Declaring = tCore.Declaring
            .DepthC = tCore.DepthC
            .DepthPF = tCore.DepthPF
            .DepthPG = tCore.DepthPG
            .DepthSF = tCore.DepthSF
            .DepthSG = tCore.DepthSG
            .Destiny = tCore.Destiny
            ' DisplayHeight comes back through SetDisplayHeight, matching GetDisplayHeight on the
            ' save side.
            .SetDisplayHeight(tCore.DisplayHeight)
            .DoubleDoubles = tCore.DoubleDoubles
            .Durability = tCore.Durability
            .Endurance = tCore.Endurance
            .Experience = tCore.Experience
            .SetFirstName(tCore.FirstName)
            .GPA = tCore.GPA
            .HasTransferred = tCore.HasTransferred
            .Height = tCore.Height
            .HighAssists = tCore.HighAssists
            .HighBlocks = tCore.HighBlocks
            .HighPoints = tCore.HighPoints
            .HighRebounds = tCore.HighRebounds
            .SetHighSchool(tCore.HighSchool)
            .HighSteals = tCore.HighSteals
            .SetHomeState(tCore.HomeState)
            .SetHomeTown(tCore.HomeTown)
            .InjuryID = tCore.InjuryID
            .InjuryLength = tCore.InjuryLength
            .JerseyNum = tCore.JerseyNum
            .SetLastName(tCore.LastName)
            .ModelNumber = tCore.ModelNumber
            .MonthG = tCore.MonthG
            .MonthScore = tCore.MonthScore
            .Personality = tCore.Personality
            ' SetPhoto receives the value StorePlayer took from GetPhotoPath.
            .SetPhoto(tCore.Photo)
            .PlayerID = tCore.PlayerID
            .PlayerOfGame = tCore.PlayerOfGame
            .PlayerOfMonth = tCore.PlayerOfMonth
            .PlayerOfWeek = tCore.PlayerOfWeek
            .PlayingTime = tCore.PlayingTime
            .Popularity = tCore.Popularity
            .Position = tCore.Position
            .PrefDrive = tCore.PrefDrive
            .PrefDunk = tCore.PrefDunk
            .PrefJumper = tCore.PrefJumper
            .PrefPerim = tCore.PrefPerim
            .PrefPost = tCore.PrefPost
            .Redshirt = tCore.Redshirt
            .RedshirtMed = tCore.RedshirtMed
            .RedshirtUsed = tCore.RedshirtUsed
            .Rhythm = tCore.Rhythm
            .RookieOfMonth = tCore.RookieOfMonth
            .SAT = tCore.SAT
            .Scholarship = tCore.Scholarship
            For jCount = 1 To 4
                ' Nineteen four-slot arrays, read in the same loop shape StorePlayer used.
                .SetScoutedCredits(tCore.ScoutedCredits(jCount), jCount)
                .SetScoutedPotential(tCore.ScoutedPotential(jCount), jCount)
                .SetAthletic(tCore.Athletic(jCount), jCount)
                .SetBballIQ(tCore.BballIQ(jCount), jCount)
                .SetBlock(tCore.Block(jCount), jCount)
                .SetDefender(tCore.Defender(jCount), jCount)
                .SetDiscipline(tCore.Discipline(jCount), jCount)
                .SetDReb(tCore.DReb(jCount), jCount)
                .SetDrawFoul(tCore.DrawFoul(jCount), jCount)
                .SetFGD(tCore.FGD(jCount), jCount)
                .SetFGI(tCore.FGI(jCount), jCount)
                .SetFGJ(tCore.FGJ(jCount), jCount)
                .SetFG3(tCore.FG3(jCount), jCount)
                .SetFT(tCore.FT(jCount), jCount)
                .SetHandling(tCore.Handling(jCount), jCount)
                .SetOReb(tCore.OReb(jCount), jCount)
                .SetPassing(tCore.Passing(jCount), jCount)
                .SetScoring(tCore.Scoring(jCount), jCount)
                .SetSteal(tCore.Steal(jCount), jCount)
            Next
            For iCount = 1 To 10
                ' Two ten-slot arrays, slot for slot.
                .SetDefenseAware(tCore.DefenseAware(iCount), iCount)
                .SetOffenseAware(tCore.OffenseAware(iCount), iCount)
            Next
            .SubOut = tCore.SubOut
            .TeamID = tCore.TeamID
            .TimeInjured = tCore.TimeInjured
            .TripleDoubles = tCore.TripleDoubles
            .UniquePID = tCore.UniquePID
            .WeekG = tCore.WeekG
            .WeekScore = tCore.WeekScore
            .Weight = tCore.Weight
            .WorkEthic = tCore.WorkEthic
            'Now we get the game records stored with the player
            For iCount = 1 To tCore.GamesStored
                ' GamesStored sets how many game-stat records to read. A value of 0 reads none,
                ' and the next bytes belong to the following player.
                GetPlayerGameStats(oItem)
            Next
        End With
        ' The player is added only after its game stats are read, so each list entry is complete
        ' when added.
        PlayerList.Add(oItem)

    End Sub
    ''' <summary>
    ''' Reads one game-stat record and adds it to oPlayer's own list, not to a global one.
    ''' </summary>
    Public Sub GetPlayerGameStats(ByVal oPlayer As clsPlayer)
        Dim tCore As GameStat_Input
        Dim oItem As clsGameStat
        ' A fresh tCore and a fresh clsGameStat per call.
        tCore = New GameStat_Input
        oItem = New clsGameStat
        ' Reads the next GameStat_Input, which directly follows the player record or the previous
        ' game stat.
        FileGet(1, tCore)
        'Note: Game stats are always stored as a part of Player and not universally in the binary file
        With oItem
            .Assists = tCore.Assists
            .Blocks = tCore.Blocks
            .GameDate = tCore.GameDate
            .DRebs = tCore.DRebs
            .FG3PA = tCore.FG3PA
            .FG3PM = tCore.FG3PM
            .FGA = tCore.FGA
            .FGM = tCore.FGM
            .Fouls = tCore.Fouls
            .FTA = tCore.FTA
            .FTM = tCore.FTM
            ' GameID, Opponent and Team are restored through Set methods, matching the Get
            ' accessors used when saving.
            .SetGameID(tCore.GameID)
            .HomeID = tCore.HomeID
            .Minutes = tCore.Minutes
            .SetOpponent(tCore.Opponent)
            .OpponentID = tCore.OpponentID
            .ORebs = tCore.ORebs
            .PlayerID = tCore.PlayerID
            .PlusMinus = tCore.PlusMinus
            .Points = tCore.Points
            .Position = tCore.Position
            .Rookie = tCore.Rookie
            .Starter = tCore.Starter
            .StartingPosition = tCore.StartingPosition
            .Steals = tCore.Steals
            .SetTeam(tCore.Team)
            .TeamID = tCore.TeamID
            .Turnovers = tCore.Turnovers
            .VisitorID = tCore.VisitorID
        End With
        ' Added to oPlayer's clsGameStatsList in file order.
        oPlayer.clsGameStatsList.Add(oItem)
    End Sub

    ''' <summary>
    ''' Builds one clsTeam from the next Team_Input. The loop bounds must match StoreTeam.
    ''' </summary>
    Public Sub GetTeam()
        Dim tCore As Team_Input
        Dim oItem As clsTeam
        Dim iCount As Integer, jCount As Integer

        ' A fresh structure and a fresh clsTeam per team.
        tCore = New Team_Input
        oItem = New clsTeam
        ' Reads the Team_Input that StoreTeam wrote at this position.
        FileGet(1, tCore)

        With oItem
            .Academics = tCore.Academics
            .SetAlternateJerseyPath(tCore.AlternateJerseyPath)
            For iCount = 1 To 3
                ' Indexed setters take the value first and the slot second.
                .SetAssignedCoach(tCore.AssignedCoach(iCount), iCount)
            Next
            .SetArena(tCore.Arena)
            .SetAwayJerseyPath(tCore.AwayJerseyPath)
            .AwayLosses = tCore.AwayLosses
            .AwayWins = tCore.AwayWins
            .BracketBuster = tCore.BracketBuster
            For iCount = 1 To 50
                ' The call list, watch list and coach-called arrays are read back together, as
                ' written.
                .SetCallList(tCore.CallList(iCount), iCount)
                .SetWatchList(tCore.WatchList(iCount), iCount)
                .SetCoachCalled(tCore.CoachCalled(iCount), iCount)
            Next
            For iCount = 1 To 10
                .SetGameTapes(tCore.GameTapes(iCount), iCount)
            Next
            For iCount = 1 To 3
                .SetScoutLive(tCore.ScoutLive(iCount), iCount)
            Next
            For iCount = 1 To 4
                .SetVisiting(tCore.Visiting(iCount), iCount)
                .SetVisitPitch(tCore.VisitPitch(iCount), iCount)
            Next
            For iCount = 1 To 3
                .SetHosting(tCore.Hosting(iCount), iCount)
            Next
            For iCount = 1 To 9
                .SetCampVisit(tCore.CampVisit(iCount), iCount)
            Next
            .Capacity = tCore.Capacity
            .SetCityName(tCore.CityName)
            For iCount = 1 To 4
                .SetCoachID(tCore.CoachID(iCount), iCount)
                .SetCoachOffering(tCore.CoachOffering(iCount), iCount)
                .SetCoachOfferSalary(tCore.CoachOfferSalary(iCount), iCount)
                .SetCoachOfferYears(tCore.CoachOfferYears(iCount), iCount)
            Next
            .ConferenceID = tCore.ConferenceID
            .ConfID_Orig = tCore.ConfID_Orig
            .ConfLosses = tCore.ConfLosses
            .ConfWins = tCore.ConfWins
            ' The team court path is restored as stored. LoadGameBinary resets the league's paths,
            ' not the team's.
            .SetCourtPath(tCore.CourtPath)
            .CurrentBudget = tCore.CurrentBudget
            .CurrentPrestige = tCore.CurrentPrestige
            .DivisionID = tCore.DivisionID
            .Facilities = tCore.Facilities
            .FacAmenityRank = tCore.FacAmenityRank
            .FacAmenitySpend = tCore.FacAmenitySpend
            .FacTrainRank = tCore.FacTrainRank
            .FacTrainSpend = tCore.FacTrainSpend
            .FacWellnessRank = tCore.FacWellnessRank
            .FacWellnessSpend = tCore.FacWellnessSpend
            .HistoricalPrestige = tCore.HistoricalPrestige
            .SetHomeJerseyPath(tCore.HomeJerseyPath)
            .HomeLosses = tCore.HomeLosses
            .HomeWins = tCore.HomeWins
            .HumanOwned = tCore.HumanOwned
            .SetLogoPath(tCore.LogoPath)
            .Losses = tCore.Losses
            .SetMascotName(tCore.MascotName)
            .NCRival = tCore.NCRival
            .NormalOff = tCore.NormalOff
            .NoScholYearsLeft = tCore.NoScholYearsLeft
            .NoTournYearsLeft = tCore.NoTournYearsLeft
            .NumberColorAlternate = tCore.NumberColorAlternate
            .NumberColorAway = tCore.NumberColorAway
            .NumberColorHome = tCore.NumberColorHome
            .NumPlayers = tCore.NumPlayers
            .NumRedshirt = tCore.NumRedshirt
            .OffFocus = tCore.OffFocus
            .OffPace = tCore.OffPace
            .OrigBudget = tCore.OrigBudget
            .OutlineColorAlternate = tCore.OutlineColorAlternate
            .OutlineColorAway = tCore.OutlineColorAway
            .OutlineColorHome = tCore.OutlineColorHome
            For iCount = 1 To 20
                .SetPracticeSet(tCore.PracticeSet(iCount), iCount)
            Next
            .PressOpt = tCore.PressOpt
            .PrimeColor = tCore.PrimeColor
            .QuestionsLeft = tCore.QuestionsLeft
            .Rank = tCore.Rank
            For iCount = 1 To 14
                .SetRecReport(tCore.RecReport(iCount), iCount)
            Next
            .RPI = tCore.RPI
            .RPIRank = tCore.RPIRank
            .ScheduleLevel = tCore.ScheduleLevel
            .ScholarshipsAvail = tCore.ScholarshipsAvail
            .SetSchoolName(tCore.SchoolName)
            .SecondColor = tCore.SecondColor
            .SetState(tCore.State)
            .SetTeamAbbrev(tCore.TeamAbbrev)
            .TeamChampionships = tCore.TeamChampionships
            .TeamConfChamp = tCore.TeamConfChamp
            .TeamFinal4s = tCore.TeamFinal4s
            For iCount = 1 To 5
                .SetTeamGoals(tCore.TeamGoals(iCount), iCount)
            Next
            .TeamID = tCore.TeamID
            .TeamLosses = tCore.TeamLosses
            .TeamMainTournAppear = tCore.TeamMainTournAppear
            ' The team password is restored through SetTeamPassword.
            .SetTeamPassword(tCore.TeamPassword)
            .TeamSecondTournAppear = tCore.TeamSecondTournAppear
            .TeamSecondTournChamps = tCore.TeamSecondTournChamps
            .TeamThirdTournAppear = tCore.TeamThirdTournAppear
            .TeamThirdTournChamps = tCore.TeamThirdTournChamps
            .TeamFourthTournAppear = tCore.TeamFourthTournAppear
            .TeamFourthTournChamps = tCore.TeamFourthTournChamps
            .TeamSweet16s = tCore.TeamSweet16s
            .TeamWins = tCore.TeamWins
            For iCount = 1 To 40
                .SetTransferContact(tCore.TransferContact(iCount), iCount)
            Next
            .TransOff = tCore.TransOff
            .WinPct = tCore.WinPct
            .Wins = tCore.Wins
            ' All 363 win/loss slots are read, whether or not the league has that many teams.
            For iCount = 1 To 363
                ' For example, with 64 teams, slots 1 to 64 come from StoreTeam's loop, and slots
                ' 65 to 363 hold whatever Initialize gave tCore when it was saved.
                .SetvsTeamW(tCore.vsTeamW(iCount), iCount)
                .SetvsTeamL(tCore.vsTeamL(iCount), iCount)
            Next
            For iCount = 1 To 15
                .SetCurrentPlayers(tCore.CurrentPlayers(iCount), iCount)
                .SetDepthChart(tCore.DepthChart(iCount), iCount)
            Next
            For iCount = 1 To 5
                For jCount = 1 To 22
                    ' Rows 1 to 5 outside and columns 1 to 22 inside, as in StoreTeam.
                    .SetSubMatrix(tCore.SubMatrix(iCount, jCount), iCount, jCount)
                    .SetLockedMatrix(tCore.LockedMatrix(iCount, jCount), iCount, jCount)
                Next
            Next
            For iCount = 1 To 10
                .SetDefenseSets(tCore.DefenseSets(iCount), iCount)
                .SetOffenseSets(tCore.OffenseSets(iCount), iCount)
                .SetPlaybook(tCore.Playbook(iCount), iCount)
            Next
        End With
        ' Teams are appended in file order, so the record-table loops later find TeamList.Count
        ' equal to the number just read.
        TeamList.Add(oItem)
    End Sub
    ''' <summary>
    ''' Reads one team's game, season and career blocks, 30 records each, into three separate
    ''' clsTeamRecord objects.
    ''' </summary>
    Public Sub GetTeamRecord()
        Dim tCore As TeamRecord_Input
        Dim oItem As clsTeamRecord
        Dim iCount As Integer, jCount As Integer
        ' tCore is reused for all 90 reads, and each FileGet overwrites its fields.
        tCore = New TeamRecord_Input
        ' A fresh clsTeamRecord for the game block. The season and career blocks each get their
        ' own object further down.
        oItem = New clsTeamRecord

        For iCount = 1 To 30
            FileGet(1, tCore)
            oItem.TeamID = tCore.ID
            ' oItem.item(iCount) is entry iCount of the new record object. It must already exist
            ' inside clsTeamRecord, because nothing here creates it.
            With oItem.item(iCount)
                For jCount = 1 To 17
                    ' BinarySet calls take the slot first and the value second, unlike the entity
                    ' setters elsewhere in this module.
                    .BinarySetFName(jCount, tCore.FirstName(jCount))
                    .BinarySetLName(jCount, tCore.LastName(jCount))
                    .BinarySetValue(jCount, tCore.dValue(jCount))
                    .BinarySetHome(jCount, tCore.iHome(jCount))
                    .BinarySetOpp(jCount, tCore.iOpp(jCount))
                    .BinarySetTeam(jCount, tCore.iTeam(jCount))
                    .BinarySetYear(jCount, tCore.iYear(jCount))
                Next
            End With
        Next
        ' The game block is added first, so TeamGameRecordList position n holds the block for team
        ' n in file order.
        TeamGameRecordList.Add(oItem)
        oItem = Nothing 'recreate for next set
        ' Replacing oItem keeps the season block from writing into the object just added to the
        ' game list.
        oItem = New clsTeamRecord
        'Seasons
        For iCount = 1 To 30
            FileGet(1, tCore)
            oItem.TeamID = tCore.ID
            With oItem.item(iCount)
                For jCount = 1 To 17
                    .BinarySetFName(jCount, tCore.FirstName(jCount))
                    .BinarySetLName(jCount, tCore.LastName(jCount))
                    .BinarySetValue(jCount, tCore.dValue(jCount))
                    .BinarySetHome(jCount, tCore.iHome(jCount))
                    .BinarySetOpp(jCount, tCore.iOpp(jCount))
                    .BinarySetTeam(jCount, tCore.iTeam(jCount))
                    .BinarySetYear(jCount, tCore.iYear(jCount))
                Next
            End With
        Next
        ' Season blocks go to TeamSeasonRecordList, one per team, in the same order.
        TeamSeasonRecordList.Add(oItem)

        'Career
        oItem = Nothing 'recreate for next set
        oItem = New clsTeamRecord
        For iCount = 1 To 30
            FileGet(1, tCore)
            oItem.TeamID = tCore.ID
            With oItem.item(iCount)
                For jCount = 1 To 17
                    .BinarySetFName(jCount, tCore.FirstName(jCount))
                    .BinarySetLName(jCount, tCore.LastName(jCount))
                    .BinarySetValue(jCount, tCore.dValue(jCount))
                    .BinarySetHome(jCount, tCore.iHome(jCount))
                    .BinarySetOpp(jCount, tCore.iOpp(jCount))
                    .BinarySetTeam(jCount, tCore.iTeam(jCount))
                    .BinarySetYear(jCount, tCore.iYear(jCount))
                Next
            End With
        Next
        ' The career block completes this team's 90 records.
        TeamCareerRecordList.Add(oItem)

    End Sub
    ''' <summary>
    ''' Same 3 × 30 layout as GetTeamRecord, added to the three Conf record lists.
    ''' </summary>
    Public Sub GetConferenceRecord()
        Dim tCore As TeamRecord_Input
        Dim oItem As clsTeamRecord
        Dim iCount As Integer, jCount As Integer
        ' Same reuse of one tCore for 90 reads as in GetTeamRecord.
        tCore = New TeamRecord_Input
        oItem = New clsTeamRecord

        For iCount = 1 To 30
            ' The conference blocks start right after the last team's career block.
            FileGet(1, tCore)
            oItem.TeamID = tCore.ID
            With oItem.item(iCount)
                For jCount = 1 To 17
                    .BinarySetFName(jCount, tCore.FirstName(jCount))
                    .BinarySetLName(jCount, tCore.LastName(jCount))
                    .BinarySetValue(jCount, tCore.dValue(jCount))
                    .BinarySetHome(jCount, tCore.iHome(jCount))
                    .BinarySetOpp(jCount, tCore.iOpp(jCount))
                    .BinarySetTeam(jCount, tCore.iTeam(jCount))
                    .BinarySetYear(jCount, tCore.iYear(jCount))
                Next
            End With
        Next
        ' ConfGameRecordList entry n belongs to conference n, matching ConferenceList order.
        ConfGameRecordList.Add(oItem)
        oItem = Nothing 'recreate for next set
        ' A new object again, so each list gets its own clsTeamRecord.
        oItem = New clsTeamRecord
        'Seasons
        For iCount = 1 To 30
            FileGet(1, tCore)
            oItem.TeamID = tCore.ID
            With oItem.item(iCount)
                For jCount = 1 To 17
                    .BinarySetFName(jCount, tCore.FirstName(jCount))
                    .BinarySetLName(jCount, tCore.LastName(jCount))
                    .BinarySetValue(jCount, tCore.dValue(jCount))
                    .BinarySetHome(jCount, tCore.iHome(jCount))
                    .BinarySetOpp(jCount, tCore.iOpp(jCount))
                    .BinarySetTeam(jCount, tCore.iTeam(jCount))
                    .BinarySetYear(jCount, tCore.iYear(jCount))
                Next
            End With
        Next
        ConfSeasonRecordList.Add(oItem)

        'Career
        oItem = Nothing 'recreate for next set
        oItem = New clsTeamRecord
        For iCount = 1 To 30
            FileGet(1, tCore)
            oItem.TeamID = tCore.ID
            With oItem.item(iCount)
                For jCount = 1 To 17
                    .BinarySetFName(jCount, tCore.FirstName(jCount))
                    .BinarySetLName(jCount, tCore.LastName(jCount))
                    .BinarySetValue(jCount, tCore.dValue(jCount))
                    .BinarySetHome(jCount, tCore.iHome(jCount))
                    .BinarySetOpp(jCount, tCore.iOpp(jCount))
                    .BinarySetTeam(jCount, tCore.iTeam(jCount))
                    .BinarySetYear(jCount, tCore.iYear(jCount))
                Next
            End With
        Next
        ' The career block completes this conference's 90 records.
        ConfCareerRecordList.Add(oItem)
    End Sub
    ''' <summary>
    ''' Fills the existing league record objects in place rather than adding new ones, so
    ''' CleanStructure must have created them beforehand.
    ''' </summary>
    Public Sub GetLeagueRecord()
        Dim tCore As TeamRecord_Input
        Dim oItem As New clsTeamRecord
        Dim iCount As Integer, jCount As Integer
        ' One tCore serves all 90 league records.
        tCore = New TeamRecord_Input

        ' No new objects are made here. LeagueGameRecord is the instance CleanStructure created,
        ' and its 30 entries are overwritten.
        With LeagueGameRecord
            For iCount = 1 To 30
                FileGet(1, tCore)
                ' TeamID is reassigned on each of the 30 reads.
                .TeamID = tCore.ID
                With .item(iCount)
                    For jCount = 1 To 17
                        ' The slot comes first and the value second, as in GetTeamRecord.
                        .BinarySetFName(jCount, tCore.FirstName(jCount))
                        .BinarySetLName(jCount, tCore.LastName(jCount))
                        .BinarySetValue(jCount, tCore.dValue(jCount))
                        .BinarySetHome(jCount, tCore.iHome(jCount))
                        .BinarySetOpp(jCount, tCore.iOpp(jCount))
                        .BinarySetTeam(jCount, tCore.iTeam(jCount))
                        .BinarySetYear(jCount, tCore.iYear(jCount))
                    Next
                End With
            Next
        End With

        'Seasons
        With LeagueSeasonRecord
            ' The season block is read into LeagueSeasonRecord, second of the three.
            For iCount = 1 To 30
                FileGet(1, tCore)
                .TeamID = tCore.ID
                With .item(iCount)
                    For jCount = 1 To 17
                        .BinarySetFName(jCount, tCore.FirstName(jCount))
                        .BinarySetLName(jCount, tCore.LastName(jCount))
                        .BinarySetValue(jCount, tCore.dValue(jCount))
                        .BinarySetHome(jCount, tCore.iHome(jCount))
                        .BinarySetOpp(jCount, tCore.iOpp(jCount))
                        .BinarySetTeam(jCount, tCore.iTeam(jCount))
                        .BinarySetYear(jCount, tCore.iYear(jCount))
                    Next
                End With
            Next
        End With

        'Career
        With LeagueCareerRecord
            ' The career block is the last of the 90 league records. Transfers follow it.
            For iCount = 1 To 30
                FileGet(1, tCore)
                .TeamID = tCore.ID
                With .item(iCount)
                    For jCount = 1 To 17
                        .BinarySetFName(jCount, tCore.FirstName(jCount))
                        .BinarySetLName(jCount, tCore.LastName(jCount))
                        .BinarySetValue(jCount, tCore.dValue(jCount))
                        .BinarySetHome(jCount, tCore.iHome(jCount))
                        .BinarySetOpp(jCount, tCore.iOpp(jCount))
                        .BinarySetTeam(jCount, tCore.iTeam(jCount))
                        .BinarySetYear(jCount, tCore.iYear(jCount))
                    Next
                End With
            Next
        End With
    End Sub

    Public Sub GetCurrentStats()
        Dim tCore As Stat_Input
        Dim oItem As clsStat
        Dim iCount As Integer
        ' A fresh structure and a fresh clsStat per record.
        tCore = New Stat_Input
        oItem = New clsStat

        ' Reads one Stat_Input from the current-stats run.
        FileGet(1, tCore)
        With oItem
            .APG = tCore.APG
            .Assists = tCore.Assists
            .Blocks = tCore.Blocks
            .BPG = tCore.BPG
            .DoubleDoubles = tCore.DoubleDoubles
            .DQ = tCore.DQ
            .DRebs = tCore.DRebs
            .dRPG = tCore.dRPG
            .FG3PA = tCore.FG3PA
            .FG3PM = tCore.FG3PM
            .FG3PPct = tCore.FG3PPct
            .FGA = tCore.FGA
            .FGM = tCore.FGM
            .FGPct = tCore.FGPct
            .FTA = tCore.FTA
            .FTM = tCore.FTM
            .FTPct = tCore.FTPct
            .G = tCore.G
            .GS = tCore.GS
            .Minutes = tCore.Minutes
            .MPG = tCore.MPG
            .ORebs = tCore.ORebs
            .ORPG = tCore.ORPG
            .PlayerID = tCore.PlayerID
            .Points = tCore.Points
            .PPG = tCore.PPG
            .RPG = tCore.RPG
            .SeasonID = tCore.SeasonID
            .SPG = tCore.SPG
            .Steals = tCore.Steals
            ' Team is restored with SetTeam, matching GetTeam on the save side.
            .SetTeam(tCore.Team)
            .TOPG = tCore.TOPG
            .TripleDoubles = tCore.TripleDoubles
            .Turnovers = tCore.Turnovers
            .Ejections = tCore.Ejections
            .Fouls = tCore.Fouls
            .Touches = tCore.Touches
            .OnFloor = tCore.OnFloor
            .OffFloor = tCore.OffFloor
            .DrivesFaced = tCore.DrivesFaced
            .DrivesStopped = tCore.DrivesStopped
            .ShotsFaced = tCore.ShotsFaced
            .PointsAllowed = tCore.PointsAllowed
            .TOForced = tCore.TOForced
            .Charges = tCore.Charges
            .Techs = tCore.Techs

            For iCount = 1 To 16
                ' The 16 attempt and make slots are restored in one loop.
                .SetFGLocA(tCore.FGLocA(iCount), iCount)
                .SetFGLocM(tCore.FGLocM(iCount), iCount)
            Next
            .TournamentID = tCore.TournamentID

        End With
        ' Appended to CurrentStatsList in file order.
        CurrentStatsList.Add(oItem)
    End Sub
    Public Sub GetTourneyStats()
        Dim tCore As Stat_Input
        Dim oItem As clsStat
        Dim iCount As Integer
        tCore = New Stat_Input
        oItem = New clsStat
        ' Same Stat_Input layout as GetCurrentStats, read from the run that follows it.
        FileGet(1, tCore)
        With oItem
            .APG = tCore.APG
            .Assists = tCore.Assists
            .Blocks = tCore.Blocks
            .BPG = tCore.BPG
            .DoubleDoubles = tCore.DoubleDoubles
            .DQ = tCore.DQ
            .DRebs = tCore.DRebs
            .dRPG = tCore.dRPG
            .FG3PA = tCore.FG3PA
            .FG3PM = tCore.FG3PM
            .FG3PPct = tCore.FG3PPct
            .FGA = tCore.FGA
            .FGM = tCore.FGM
            .FGPct = tCore.FGPct
            .FTA = tCore.FTA
            .FTM = tCore.FTM
            .FTPct = tCore.FTPct
            .G = tCore.G
            .GS = tCore.GS
            .Minutes = tCore.Minutes
            .MPG = tCore.MPG
            .ORebs = tCore.ORebs
            .ORPG = tCore.ORPG
            .PlayerID = tCore.PlayerID
            .Points = tCore.Points
            .PPG = tCore.PPG
            .RPG = tCore.RPG
            .SeasonID = tCore.SeasonID
            .SPG = tCore.SPG
            .Steals = tCore.Steals
            .SetTeam(tCore.Team)
            .TOPG = tCore.TOPG
            .TripleDoubles = tCore.TripleDoubles
            .Turnovers = tCore.Turnovers
            .Ejections = tCore.Ejections
            .Fouls = tCore.Fouls
            .Touches = tCore.Touches
            .OnFloor = tCore.OnFloor
            .OffFloor = tCore.OffFloor
            .DrivesFaced = tCore.DrivesFaced
            .DrivesStopped = tCore.DrivesStopped
            .ShotsFaced = tCore.ShotsFaced
            .PointsAllowed = tCore.PointsAllowed
            .TOForced = tCore.TOForced
            .Charges = tCore.Charges
            .Techs = tCore.Techs

            For iCount = 1 To 16
                .SetFGLocA(tCore.FGLocA(iCount), iCount)
                .SetFGLocM(tCore.FGLocM(iCount), iCount)
            Next
            .TournamentID = tCore.TournamentID
        End With
        ' Appended to TourneyStatsList, not CurrentStatsList.
        TourneyStatsList.Add(oItem)
    End Sub
    ''' <summary>
    ''' Reads the 5 × 500 combo and 22 × 500 stat arrays, 13,500 values per team.
    ''' </summary>
    Public Sub GetTeamStats()
        Dim tCore As TeamStat_Input
        Dim oItem As clsTeamStat
        Dim iCount As Integer, jCount As Integer
        tCore = New TeamStat_Input
        oItem = New clsTeamStat
        ' Reads one TeamStat_Input, including its 13,500 lineup values.
        FileGet(1, tCore)
        With oItem
            .OpponentAssists = tCore.OpponentAssists
            .OpponentBlocks = tCore.OpponentBlocks
            .OpponentFG3PA = tCore.OpponentFG3PA
            .OpponentFG3PM = tCore.OpponentFG3PM
            .OpponentFGA = tCore.OpponentFGA
            .OpponentFGM = tCore.OpponentFGM
            .OpponentFTA = tCore.OpponentFTA
            .OpponentFTM = tCore.OpponentFTM
            .OpponentPoints = tCore.OpponentPoints
            .OpponentDefRebounds = tCore.OpponentDefRebounds
            .OpponentOffRebounds = tCore.OpponentOffRebounds
            .OpponentSteals = tCore.OpponentSteals
            .OpponentTurnovers = tCore.OpponentTurnovers
            .TeamAssists = tCore.TeamAssists
            .TeamBlocks = tCore.TeamBlocks
            .TeamFG3PA = tCore.TeamFG3PA
            .TeamFG3PM = tCore.TeamFG3PM
            .TeamFGA = tCore.TeamFGA
            .TeamFGM = tCore.TeamFGM
            .TeamFTA = tCore.TeamFTA
            .TeamFTM = tCore.TeamFTM
            .TeamG = tCore.TeamG
            .TeamID = tCore.TeamID
            ' TeamName is restored through SetTeamName.
            .SetTeamName(tCore.TeamName)
            .TeamPoints = tCore.TeamPoints
            .TeamDefRebounds = tCore.TeamDefRebounds
            .TeamOffRebounds = tCore.TeamOffRebounds
            .TeamSteals = tCore.TeamSteals
            .TeamTurnovers = tCore.TeamTurnovers
            For iCount = 1 To 5
                For jCount = 1 To 500
                    ' All 500 columns of each combo row are restored.
                    .SetLineupCombo(tCore.LineupCombo(iCount, jCount), iCount, jCount)
                Next
            Next
            For iCount = 1 To 22
                For jCount = 1 To 500
                    ' The 22 stat rows by 500 columns are restored in row order.
                    .SetLineupStat(tCore.LineupStat(iCount, jCount), iCount, jCount)
                Next
            Next
        End With
        ' TeamStatsList position n gets the n-th team-stats record.
        TeamStatsList.Add(oItem)
    End Sub

    Public Sub GetInjuryList()
        Dim tCore As Injury_Input
        Dim oItem As clsInjury
        tCore = New Injury_Input
        oItem = New clsInjury
        ' Reads one Injury_Input, in the order StoreInjuryList wrote them.
        FileGet(1, tCore)
        With oItem
            .InjuryID = tCore.InjuryID
            .SetInjuryName(tCore.InjuryName)
            .InjuryCode = tCore.InjuryCode
            .MaxTime = tCore.MaxTime
            .EffBlocking = tCore.EffBlocking
            .EffDefense = tCore.EffDefense
            .EffEndurance = tCore.EffEndurance
            .EffHandling = tCore.EffHandling
            .EffPassing = tCore.EffPassing
            .EffRebounding = tCore.EffRebounding
            .EffScoring = tCore.EffScoring
            .EffShooting = tCore.EffShooting
            .EffStealing = tCore.EffStealing
        End With
        ' Injuries are appended in file order.
        InjuryList.Add(oItem)

    End Sub
    ''' <summary>
    ''' Adds the next schedule record to list i. GetBinary decides how many to read from the count
    ''' that precedes each list.
    ''' </summary>
    Public Sub GetSchedule(ByVal i As Integer)
        Dim tCore As Schedule_Input
        Dim oItem As clsSchedule
        Dim iCount As Integer
        tCore = New Schedule_Input
        oItem = New clsSchedule
        ' Reads one Schedule_Input. GetBinary has already consumed the count for this list.
        FileGet(1, tCore)
        With oItem
            .Attendance = tCore.Attendance
            .GameDate = tCore.GameDate
            .GameNo = tCore.GameNo
            .Home = tCore.Home
            .HomeBiggestLead = tCore.HomeBiggestLead
            .HomeFastBreakPoints = tCore.HomeFastBreakPoints
            .HomeH1 = tCore.HomeH1
            .HomeH2 = tCore.HomeH2
            .HomeHighAssists = tCore.HomeHighAssists
            .HomeHighAssistsPlayer = tCore.HomeHighAssistsPlayer
            .HomeHighPoints = tCore.HomeHighPoints
            .HomeHighPointsPlayer = tCore.HomeHighPointsPlayer
            .HomeHighRebounds = tCore.HomeHighRebounds
            .HomeHighReboundsPlayer = tCore.HomeHighReboundsPlayer
            For iCount = 1 To 10
                ' The ten HomeInc slots come back in order, and the VisitorInc slots further down
                ' likewise.
                .SetHomeInc(tCore.HomeInc(iCount), iCount)
            Next
            .HomeOT = tCore.HomeOT
            .HomePointsInPaint = tCore.HomePointsInPaint
            .HomeRank = tCore.HomeRank
            .HomeScore = tCore.HomeScore
            .HomeSecondChancePoints = tCore.HomeSecondChancePoints
            .HomeSeed = tCore.HomeSeed
            .LeadChanges = tCore.LeadChanges
            .Locked = tCore.Locked
            ' Files written by StoreSchedule always hold False here.
            .PlayWatch = tCore.PlayWatch
            .POTG = tCore.POTG
            .Region = tCore.Region
            .Ties = tCore.Ties
            .Tournament = tCore.Tournament
            .TournamentNumber = tCore.TournamentNumber
            .Visitor = tCore.Visitor
            .VisitorBiggestLead = tCore.VisitorBiggestLead
            .VisitorFastBreakPoints = tCore.VisitorFastBreakPoints
            .VisitorH1 = tCore.VisitorH1
            .VisitorH2 = tCore.VisitorH2
            .VisitorHighAssists = tCore.VisitorHighAssists
            .VisitorHighAssistsPlayer = tCore.VisitorHighAssistsPlayer
            .VisitorHighPoints = tCore.VisitorHighPoints
            .VisitorHighPointsPlayer = tCore.VisitorHighPointsPlayer
            .VisitorHighRebounds = tCore.VisitorHighRebounds
            .VisitorHighReboundsPlayer = tCore.VisitorHighReboundsPlayer
            For iCount = 1 To 10
                .SetVisitorInc(tCore.VisitorInc(iCount), iCount)
            Next
            .VisitorOT = tCore.VisitorOT
            .VisitorPointsInPaint = tCore.VisitorPointsInPaint
            .VisitorRank = tCore.VisitorRank
            .VisitorScore = tCore.VisitorScore
            .VisitorSecondChancePoints = tCore.VisitorSecondChancePoints
            .VisitorSeed = tCore.VisitorSeed
        End With
        ' Appended to list i, so game order within each list matches the saved order.
        ScheduleList(i).Add(oItem)

    End Sub
    Public Sub GetAward()
        Dim tCore As Award_Input
        Dim oItem As clsAward
        tCore = New Award_Input
        oItem = New clsAward
        ' Reads one Award_Input. Its strings come back through setter methods.
        FileGet(1, tCore)
        With oItem
            .SetAward(tCore.Award)
            .GameMonth = tCore.GameMonth
            .PlayerID = tCore.PlayerID
            .SetPlayerName(tCore.PlayerName)
            .ConfID = tCore.ConfID
            .Season = tCore.Season
            .SetTeamName(tCore.TeamName)
            .Week = tCore.Week
        End With
        ' Awards are appended in file order.
        AwardList.Add(oItem)
    End Sub
    Public Sub GetRecruitReports()
        Dim tCore As RecruitReport_Input
        Dim oItem As clsRecruitReport
        Dim iCount As Integer
        tCore = New RecruitReport_Input
        oItem = New clsRecruitReport
        ' Reads one RecruitReport_Input, including its three 200-slot arrays.
        FileGet(1, tCore)

        With oItem
            .ReportID = tCore.ReportID
            For iCount = 1 To 200
                ' Slot n of Credits, Player and Rank is restored in the same pass.
                .SetCredits(tCore.Credits(iCount), iCount)
                .SetPlayer(tCore.Player(iCount), iCount)
                .SetRank(tCore.Rank(iCount), iCount)
            Next
        End With
        ' Reports are appended in file order.
        RecruitReportList.Add(oItem)
    End Sub

    ''' <summary>
    ''' Reads all 363 point and offer slots. Entries past the team count hold what StoreTransfer
    ''' left from Initialize.
    ''' </summary>
    Public Sub GetTransfer()
        Dim tCore As Transfer_Input
        Dim oItem As clsTransfer
        Dim iCount As Integer
        tCore = New Transfer_Input
        oItem = New clsTransfer
        ' Reads one Transfer_Input, including all of its per-team slots.
        FileGet(1, tCore)
        With oItem
            .PlayerID = tCore.PlayerID
            .TransferFrom = tCore.TransferFrom
            For iCount = 1 To 10
                .SetTopTen(tCore.TopTen(iCount), iCount)
            Next
            For iCount = 1 To 363
                ' Points and offers are restored together, slot for slot.
                .SetPointsSpent(tCore.PointsSpent(iCount), iCount)
                .SetScholarshipOffer(tCore.ScholarshipOffer(iCount), iCount)
            Next
        End With
        ' Transfers are appended in file order.
        TransferList.Add(oItem)
    End Sub
    ''' <summary>
    ''' Restores the single league settings record into the existing League object.
    ''' </summary>
    Public Sub GetLeague()
        Dim tCore As League_Input
        Dim iCount As Integer, jCount As Integer
        tCore = New League_Input
        ' Reads the single League_Input from its place after the recruit reports.
        FileGet(1, tCore)

        ' League is the object CleanStructure created. Its properties are set one by one from
        ' tCore.
        With League
            .AllowConfMove = tCore.AllowConfMove
            .AllowIllegalRec = tCore.AllowIllegalRec
            .MaxReqYears = tCore.MaxReqYears
            .LeaveEarlyLevel = tCore.LeaveEarlyLevel
            .AutoDepth = tCore.AutoDepth
            .AutoManage = tCore.AutoManage
            .AutoOffseason = tCore.AutoOffseason
            ' Paths restored here. LoadGameBinary later replaces the court, logo, photo, jersey
            ' and coach photo paths.
            .SetCoachPhotoPath(tCore.CoachPhotoPath)
            .SetCourtPath(tCore.CourtPath)
            .GameDate = tCore.GameDate
            .DisplayMode = tCore.DisplayMode
            .FirstYear = tCore.FirstYear
            .InjuryFactor = tCore.InjuryFactor
            .IsMPLeague = tCore.IsMPLeague
            .IsRelegationLeague = tCore.IsRelegationLeague
            .JobPressure = tCore.JobPressure
            .SetJerseyPath(tCore.JerseyPath)
            .LastHTML = tCore.LastHTML
            .SetLeagueLogoPath(tCore.LeagueLogoPath)
            .SetLeagueName(tCore.LeagueName)
            .SetLogoPath(tCore.LogoPath)
            .SetMainTourn(tCore.MainTourn)
            .SetMainTourn16(tCore.MainTourn16)
            .SetMainTourn8(tCore.MainTourn8)
            .SetMainTourn4(tCore.MainTourn4)
            .NoFire = tCore.NoFire
            .NoRatings = tCore.NoRatings
            .NumTeams = tCore.NumTeams
            .SetPhotoPath(tCore.PhotoPath)
            ' The restored SaveName also names the backup folder the next StoreBinary uses.
            .SetSaveName(tCore.SaveName)
            .SeasonID = tCore.SeasonID
            .SetSecondTourn(tCore.SecondTourn)
            .SetThirdTourn(tCore.ThirdTourn)
            .SetFourthTourn(tCore.FourthTourn)
            .OutputPBP = tCore.OutputPBP
            .RecruitingDifficulty = tCore.RecruitingDifficulty
            .AutoSave = tCore.AutoSave
            .AutoSim = tCore.AutoSim
            .StopOnEmail = tCore.StopOnEmail
            .StopOnInjury = tCore.StopOnInjury
            .TeamLoaded = tCore.TeamLoaded
            .TotalCIDs = tCore.TotalCIDs
            .TotalPIDs = tCore.TotalPIDs
            .UseQuickRecruiting = tCore.UseQuickRecruiting
            .UseSound = tCore.UseSound
            .SimStyle = tCore.SimStyle
            .MakeGameLogs = tCore.MakeGameLogs
            .ShowPriorSimDay = tCore.ShowPriorSimDay
            ' The restored IsLinkedLeague decides whether the next save runs the linked-league
            ' export.
            .IsLinkedLeague = tCore.IsLinkedLeague
            .UseTransferPortal = tCore.UseTransferPortal
            .TickerDisplay = tCore.TickerDisplay
            .SetFTPPassword(tCore.FTPPassword)
            .SetFTPSite(tCore.FTPSite)
            .SetFTPUser(tCore.FTPUser)
            .SetFTPPath(tCore.FTPPath)

            For iCount = 1 To 25
                For jCount = 1 To 2
                    ' Rows 1 to 25 outside and columns 1 to 2 inside, matching StoreLeague.
                    .SetAPPoll(tCore.APPoll(iCount, jCount), iCount, jCount)
                    .SetWSPoll(tCore.WSPoll(iCount, jCount), iCount, jCount)
                Next
            Next
            For iCount = 1 To 50
                .SetNortonList(tCore.NortonList(iCount), iCount)
            Next
            For iCount = 1 To 4
                .SetRegions(tCore.Regions(iCount), iCount)
            Next
            For iCount = 1 To 19
                ' Nineteen tournament slots, each restoring a lock flag, a logo and a name.
                .SetTournLocked(tCore.TournLocked(iCount), iCount)
                .SetTournLogo(tCore.TournLogo(iCount), iCount)
                .SetTournName(tCore.TournName(iCount), iCount)
            Next
            .GameType = tCore.GameType
            .SelectReport = tCore.SelectReport
            .SelectList = tCore.SelectList
            .SelectAvail = tCore.SelectAvail
            .SelectJuco = tCore.SelectJuco
            .SelectPosition = tCore.SelectPosition
            .SelectStar = tCore.SelectStar
            ' The last League field. The team record tables follow in the file.
            .LastColSort = tCore.LastColSort

        End With

    End Sub
    Public Sub GetSuggestions()
        Dim tCore As Suggestion_Input
        Dim oItem As clsSuggestion
        tCore = New Suggestion_Input
        oItem = New clsSuggestion
        ' Reads one Suggestion_Input in list order.
        FileGet(1, tCore)
        With oItem
            .Length = tCore.Length
            .OldRating = tCore.OldRating
            .OldRating2 = tCore.OldRating2
            .Player = tCore.Player
            .SuggestedBy = tCore.SuggestedBy
            .SuggestedTo = tCore.SuggestedTo
            .SuggestionID = tCore.SuggestionID
            .TeamID = tCore.TeamID
            .TimeExpired = tCore.TimeExpired
        End With
        ' Suggestions are appended in file order.
        SuggestionList.Add(oItem)

    End Sub
    ''' <summary>
    ''' Rebuilds one play. Location is read as (slot, stage), the same order StorePlay wrote it.
    ''' </summary>
    Public Sub GetPlay()
        Dim tCore As Play_Input
        Dim oItem As clsPlay
        Dim iCount As Integer, jCount As Integer

        tCore = New Play_Input
        oItem = New clsPlay
        ' Reads one Play_Input, including all ten stages.
        FileGet(1, tCore)
        With oItem
            .PlayID = tCore.PlayID
            .SetPlayName(tCore.PlayName)
            .TotalStages = tCore.TotalStages
            For iCount = 1 To 10
                .SetAction(tCore.Action(iCount), iCount)
                .SetTarget(tCore.Target(iCount), iCount)
                For jCount = 1 To 5
                    ' jCount is the slot and iCount the stage here, the reverse of the loop roles
                    ' in StorePlay, but the index order into Location is the same.
                    .SetLocation(tCore.Location(jCount, iCount), jCount, iCount)
                Next
            Next
        End With
        ' Plays are appended in file order.
        PlayList.Add(oItem)
    End Sub
    ''' <summary>
    ''' Reads the last section of the file, one recruit per call. Rating arrays have two slots each
    ''' and the per-team arrays 363.
    ''' </summary>
    Public Sub GetRecruit()
        Dim tCore As Recruit_Input
        Dim oItem As clsRecruit
        Dim iCount As Integer
        tCore = New Recruit_Input
        oItem = New clsRecruit
        ' Reads one Recruit_Input. The recruit section runs to the end of the file.
        FileGet(1, tCore)
        With oItem
            .Age = tCore.Age
            .APG = tCore.APG
            .BPG = tCore.BPG
            .CampAttend = tCore.CampAttend
            .CommittedTeam = tCore.CommittedTeam
            .Consistency = tCore.Consistency
            .Country = tCore.Country
            .Credits = tCore.Credits
            .CreditsPot = tCore.CreditsPot
            .SetDisplayHeight(tCore.DisplayHeight)
            .Durability = tCore.Durability
            .Endurance = tCore.Endurance
            .FG3APG = tCore.FG3APG
            .FG3Percent = tCore.FG3Percent
            .FGAPG = tCore.FGAPG
            .FGPercent = tCore.FGPercent
            .SetFirstName(tCore.FirstName)
            .FPG = tCore.FPG
            .FTPercent = tCore.FTPercent
            .GPA = tCore.GPA
            .Height = tCore.Height
            .SetHighSchool(tCore.HighSchool)
            .SetHomeState(tCore.HomeState)
            .SetHomeTown(tCore.HomeTown)
            .SetLastName(tCore.LastName)
            .ModelNumber = tCore.ModelNumber
            .MPG = tCore.MPG
            .NumParents = tCore.NumParents
            .ParentInfluence = tCore.ParentInfluence
            .ParentsWealth = tCore.ParentsWealth
            .Personality = tCore.Personality
            .SetPhoto(tCore.Photo)
            .Popularity = tCore.Popularity
            .Position = tCore.Position
            .PPG = tCore.PPG
            .PrefDrive = tCore.PrefDrive
            .PrefDunk = tCore.PrefDunk
            .PrefJumper = tCore.PrefJumper
            .PrefPerim = tCore.PrefPerim
            .PrefPost = tCore.PrefPost
            .Qualified = tCore.Qualified
            .RecruitID = tCore.RecruitID
            .RPG = tCore.RPG
            .SAT = tCore.SAT
            .Signed = tCore.Signed
            .SPG = tCore.SPG
            .TOPG = tCore.TOPG
            .Verbal = tCore.Verbal
            .Weight = tCore.Weight
            .WillDeclare = tCore.WillDeclare
            .WorkEthic = tCore.WorkEthic
            .Year = tCore.Year
            For iCount = 1 To 2
                ' Recruit rating arrays have two slots each, restored in one loop.
                .SetAthletic(tCore.Athletic(iCount), iCount)
                .SetBballIQ(tCore.BballIQ(iCount), iCount)
                .SetBlock(tCore.Block(iCount), iCount)
                .SetDefender(tCore.Defender(iCount), iCount)
                .SetDiscipline(tCore.Discipline(iCount), iCount)
                .SetDrawFoul(tCore.DrawFoul(iCount), iCount)
                .SetDReb(tCore.DReb(iCount), iCount)
                .SetFG3(tCore.FG3(iCount), iCount)
                .SetFGD(tCore.FGD(iCount), iCount)
                .SetFGI(tCore.FGI(iCount), iCount)
                .SetFGJ(tCore.FGJ(iCount), iCount)
                .SetFT(tCore.FT(iCount), iCount)
                .SetHandling(tCore.Handling(iCount), iCount)
                .SetOReb(tCore.OReb(iCount), iCount)
                .SetPassing(tCore.Passing(iCount), iCount)
                .SetScoring(tCore.Scoring(iCount), iCount)
                .SetSteal(tCore.Steal(iCount), iCount)
            Next
            For iCount = 1 To 10
                .SetDefenseAware(tCore.DefenseAware(iCount), iCount)
                .SetOffenseAware(tCore.OffenseAware(iCount), iCount)
            Next
            For iCount = 1 To 363
                ' All six per-team arrays are restored in one pass over slots 1 to 363.
                .SetBribes(tCore.Bribes(iCount), iCount)
                .SetInterest(tCore.Interest(iCount), iCount)
                .SetPointsSpent(tCore.PointsSpent(iCount), iCount)
                .SetScholarshipOffer(tCore.ScholarshipOffer(iCount), iCount)
                .SetScoutedCredits(tCore.ScoutedCredits(iCount), iCount)
                .SetVisited(tCore.Visited(iCount), iCount)
            Next
            For iCount = 1 To 2
                ' These five two-slot arrays are restored together, as StoreRecruit wrote them.
                .SetNationalRank(tCore.NationalRank(iCount), iCount)
                .SetNationalRankLast(tCore.NationalRankLast(iCount), iCount)
                .SetParentsSchools(tCore.ParentsSchools(iCount), iCount)
                .SetRegionRank(tCore.RegionRank(iCount), iCount)
                .SetRegionRankLast(tCore.RegionRankLast(iCount), iCount)
            Next
            For iCount = 1 To 5
                .SetParentsTop(tCore.ParentsTop(iCount), iCount)
            Next
            For iCount = 1 To 10
                .SetPlayerTop(tCore.PlayerTop(iCount), iCount)
            Next
            For iCount = 1 To 7
                .SetParentWants(tCore.ParentWants(iCount), iCount)
                .SetPlayerWants(tCore.PlayerWants(iCount), iCount)
            Next
            For iCount = 1 To 4
                .SetWSSNRank(tCore.WSSNRank(iCount), iCount)
                .SetWSSNRankLast(tCore.WSSNRankLast(iCount), iCount)
            Next
        End With
        ' Recruits are appended in file order.
        RecruitList.Add(oItem)
    End Sub

End Module
