''' <summary>
''' Defines twenty value-type records made of public fields, with no logic beyond sizing their
''' arrays. Thirteen of the structures have array fields that start as Nothing. Each of those has an
''' Initialize method that ReDims every one of its arrays to a fixed upper bound, and it must run
''' before any element is read or written. The other seven hold only scalars and strings, so they
''' are ready to use as soon as they are declared. Arrays are reference types, so assigning one of
''' these structures to another variable copies the array references, and both copies then share the
''' same array contents.
''' </summary>
Module modUserTypes23
    ''' <summary>
    ''' Scalar fields default to 0, False or Nothing. The seven array fields stay Nothing until
    ''' Initialize runs, so indexing OffSkill or Proteges on a freshly declared value throws
    ''' NullReferenceException.
    ''' </summary>
    Structure Coach23_Input
        Public CoachID As Integer
        Public UniqueCID As Integer
        Public TeamID As Integer
        Public Level As Integer
        Public IsHuman As Boolean
        Public CoachPassword As String
        Public FirstName As String
        Public LastName As String
        Public CoachPhoto As String
        Public CoachStyle As Integer
        Public CoachAge As Integer
        Public CoachExperience As Integer
        ''' <summary>
        ''' OffSkill, DefSkill, DevPlayer, Scouting and Recruiting all get upper bound 2 in
        ''' Initialize. Each therefore holds three values at indices 0, 1 and 2, and one loop bound
        ''' covers all five.
        ''' </summary>
        Public OffSkill() As Integer
        Public DefSkill() As Integer
        Public DevPlayer() As Integer
        Public Scouting() As Integer
        Public Recruiting() As Integer
        Public Pipeline() As Integer
        Public Mentor As Integer
        Public Proteges() As Integer
        Public IsProtege As Boolean
        Public AlmaMater As Integer
        Public RecPoints As Integer
        Public ScoutPoints As Integer
        Public DevPoints As Integer
        Public TransOff As Integer
        Public NormalOff As Integer
        Public MainDef As Integer
        Public MainPress As Integer
        Public OffPace As Integer
        Public OffFocus As Integer
        Public Rotation As Integer
        Public PlayerPref As Integer
        Public FullCtD As Integer
        Public ZoneD As Integer
        Public DefIntensity As Integer
        Public CrashDefReb As Integer
        Public CrashOffReb As Integer
        Public Ambition As Integer
        Public Academics As Integer
        Public Discipline As Integer
        Public Integrity As Integer
        Public CurrentRep As Integer
        Public HistoricalRep As Integer
        Public FireRating As Integer
        Public Temper As Integer
        Public Destiny As Integer
        Public CoachWins As Integer
        Public CoachLosses As Integer
        Public ConfChamps As Integer
        Public MainTournAppear As Integer
        Public Sweet16s As Integer
        Public Final4s As Integer
        Public Championships As Integer
        Public SecondTournAppear As Integer
        Public SecondTournChamps As Integer
        Public ThirdTournAppear As Integer
        Public ThirdTournChamps As Integer
        Public FourthTournAppear As Integer
        Public FourthTournChamps As Integer
        Public TwentyWinSeasons As Integer
        Public ConfCOY As Integer
        Public NationalCOY As Integer
        Public AllConfPlayers As Integer
        Public AllAmericanPlayers As Integer
        Public NationalPOYs As Integer
        Public DraftedPlayers As Integer
        Public ContractYears As Integer
        Public ContractPerYear As Integer
        Public CareerEarnings As Integer
        ''' <summary>
        ''' Every call allocates fresh zero-filled arrays, because ReDim without Preserve discards
        ''' prior contents, so calling it again on a populated coach wipes all seven arrays. It
        ''' mutates only the instance it is called on; called on a copy, such as a value read
        ''' through a list indexer, it leaves the original's arrays Nothing.
        ''' </summary>
        Public Sub Initialize()
            ReDim OffSkill(2)
            ReDim DefSkill(2)
            ReDim DevPlayer(2)
            ReDim Scouting(2)
            ReDim Recruiting(2)
            ' VB upper bounds are inclusive. Pipeline(50) gives 51 slots (0..50) and Proteges(100)
            ' gives 101 (0..100); UBound returns 50 and 100, while Length returns 51 and 101.
            ReDim Pipeline(50)
            ReDim Proteges(100)
        End Sub
    End Structure
    ''' <summary>
    ''' Only DivName and Teams need allocation. NumTeams is a separate Integer that nothing here
    ''' ties to the length of Teams, so code that changes one must keep the other consistent.
    ''' </summary>
    Structure Conference23_Input
        Public ConferenceID As Integer
        Public NumTeams As Integer
        Public ConfTourn As Boolean
        Public NumInTourn As Integer
        Public Prestige As Integer
        Public NumDiv As Integer
        Public DivName() As String
        Public ConfType As String
        Public TournType As String
        Public ConfName As String
        Public ConfAbbrev As String
        Public LogoPath As String
        Public Teams() As Integer
        ''' <summary>
        ''' Teams(16) yields 17 Integer slots, indices 0..16, all 0. DivName(2) yields three String
        ''' slots that are Nothing, not empty strings, until assigned.
        ''' </summary>
        Public Sub Initialize()
            ReDim DivName(2)
            ReDim Teams(16)
        End Sub
    End Structure
    ''' <summary>
    ''' Holds settings alongside several fixed-size tables: two two-dimensional grids, three
    ''' parallel tournament arrays and two lists. None of these can be indexed until Initialize has
    ''' run.
    ''' </summary>
    Structure League23_Input
        Public GameType As Integer
        Public LeagueName As String
        Public SaveName As String
        Public MainTourn As String
        Public SecondTourn As String
        Public ThirdTourn As String
        Public FourthTourn As String
        Public MainTourn16 As String
        Public MainTourn8 As String
        Public MainTourn4 As String
        ''' <summary>
        ''' TournName, TournLogo and TournLocked all get upper bound 19, so one index from 0 to 19
        ''' addresses the same slot in all three. TournLocked slots start False.
        ''' </summary>
        Public TournName() As String
        Public TournLogo() As String
        Public TournLocked() As Boolean
        Public NumTeams As Integer
        Public TotalPIDs As Integer
        Public TotalCIDs As Integer
        Public SeasonID As Integer
        Public FirstYear As Integer
        Public GameDate As Integer
        Public AllowConfMove As Boolean
        Public MaxReqYears As Integer
        Public LeaveEarlyLevel As Integer
        Public NoFire As Boolean
        Public TeamLoaded As Integer
        Public CoachLoaded As Integer
        Public AutoSave As Boolean
        Public AutoSim As Boolean
        Public StopOnInjury As Boolean
        Public StopOnEmail As Boolean
        Public OutputPBP As Boolean
        Public AutoDepth As Boolean
        Public AutoManage As Boolean
        Public AutoOffseason As Boolean
        Public IsMPLeague As Boolean
        Public IsRelegationLeague As Boolean
        Public DisplayMode As Integer
        Public LastHTML As Integer
        Public NoRatings As Boolean
        Public AllowIllegalRec As Boolean
        Public RecruitingDifficulty As Integer
        Public InjuryFactor As Integer
        Public JobPressure As Integer
        Public MakeGameLogs As Boolean
        Public UseQuickRecruiting As Boolean
        Public UseSound As Boolean
        Public SimStyle As Integer
        Public ShowPriorSimDay As Boolean
        Public IsLinkedLeague As Boolean
        Public UseTransferPortal As Boolean
        Public FTPSite As String
        Public FTPUser As String
        Public FTPPath As String
        Public FTPPassword As String
        ''' <summary>
        ''' Two-dimensional: after ReDim APPoll(25, 2) the first index runs 0..25 and the second
        ''' 0..2, giving 26 × 3 = 78 Integer cells. WSPoll has the same shape, so any index pair
        ''' valid in one is valid in the other.
        ''' </summary>
        Public APPoll(,) As Integer
        Public WSPoll(,) As Integer
        Public NortonList() As Integer
        Public Regions() As String
        Public LeagueLogoPath As String
        Public LogoPath As String
        Public CourtPath As String
        Public PhotoPath As String
        Public CoachPhotoPath As String
        Public JerseyPath As String
        Public SelectReport As Integer
        Public SelectList As Integer
        Public SelectAvail As Integer
        Public SelectJuco As Integer
        Public SelectPosition As Integer
        Public SelectStar As Integer
        Public LastColSort As Integer
        ''' <summary>
        ''' No ReDim here uses Preserve, so reallocation discards any grid, list or tournament data
        ''' already held. Afterwards, APPoll.GetUpperBound(0) is 25 and GetUpperBound(1) is 2.
        ''' </summary>
        Public Sub Initialize()
            ReDim APPoll(25, 2)
            ReDim WSPoll(25, 2)
            ' NortonList(50) gives 51 Integer slots, and Regions(4) gives five String slots that
            ' each start as Nothing.
            ReDim NortonList(50)
            ReDim Regions(4)
            ReDim TournName(19)
            ReDim TournLogo(19)
            ReDim TournLocked(19)
        End Sub
    End Structure
    ''' <summary>
    ''' Of its 21 array fields, nineteen get upper bound 4 and OffenseAware and DefenseAware get 10.
    ''' None exist until Initialize runs.
    ''' </summary>
    Structure Player23_Input
        Public PlayerID As Integer
        Public UniquePID As Integer
        Public TeamID As Integer
        Public Destiny As Integer
        Public ModelNumber As Integer
        Public FirstName As String
        Public LastName As String
        Public Photo As String
        Public DepthPG As Boolean
        Public DepthSG As Boolean
        Public DepthSF As Boolean
        Public DepthPF As Boolean
        Public DepthC As Boolean
        Public Redshirt As Boolean
        Public RedshirtUsed As Boolean
        Public RedshirtMed As Boolean
        Public Scholarship As Boolean
        Public Position As Integer
        Public Age As Integer
        Public Experience As Integer
        Public JerseyNum As Integer
        Public Height As Integer
        Public Weight As Integer
        Public DisplayHeight As String
        Public HighSchool As String
        Public HomeTown As String
        Public HomeState As String
        Public Country As Integer
        Public SAT As Integer
        ''' <summary>
        ''' GPA, AttitudeC and AttitudeT are Double, unlike the Integer fields around them. Storing
        ''' one of them into an Integer needs a conversion that rounds, and CInt uses banker's
        ''' rounding, so 2.5 becomes 2 and 3.5 becomes 4.
        ''' </summary>
        Public GPA As Double
        Public AttitudeC As Double
        Public AttitudeT As Double
        Public Consistency As Integer
        Public Rhythm As Integer
        Public Declaring As Boolean
        Public HasTransferred As Boolean
        Public Personality As Integer
        Public Durability As Integer
        Public WorkEthic As Integer
        Public Popularity As Integer
        Public PlayingTime As Integer
        Public ScoutedCredits() As Integer
        Public ScoutedPotential() As Integer
        Public PrefDunk As Integer
        Public PrefPost As Integer
        Public PrefDrive As Integer
        Public PrefJumper As Integer
        Public PrefPerim As Integer
        ''' <summary>
        ''' FGD through Athletic each get five slots (0..4), but the same-named arrays in
        ''' Recruit23_Input get only three (0..2). Copying a player's array element by element into
        ''' a recruit's therefore throws IndexOutOfRangeException at index 3 unless the loop stops
        ''' at the recruit array's UBound.
        ''' </summary>
        Public FGD() As Integer
        Public FGI() As Integer
        Public FGJ() As Integer
        Public FT() As Integer
        Public FG3() As Integer
        Public Scoring() As Integer
        Public Passing() As Integer
        Public Handling() As Integer
        Public OReb() As Integer
        Public DReb() As Integer
        Public Block() As Integer
        Public Steal() As Integer
        Public Defender() As Integer
        Public Discipline() As Integer
        Public DrawFoul() As Integer
        Public BballIQ() As Integer
        Public Athletic() As Integer
        Public OffenseAware() As Integer
        Public DefenseAware() As Integer
        Public Endurance As Integer
        Public TimeInjured As Integer
        Public InjuryLength As Integer
        Public DayInjured As Integer
        Public InjuryID As Integer
        Public SubOut As Integer
        Public Credits As Integer
        Public CreditsPot As Integer
        Public HighPoints As Integer
        Public HighRebounds As Integer
        Public HighAssists As Integer
        Public HighBlocks As Integer
        Public HighSteals As Integer
        Public DoubleDoubles As Integer
        Public TripleDoubles As Integer
        Public PlayerOfGame As Integer
        Public PlayerOfWeek As Integer
        Public PlayerOfMonth As Integer
        Public RookieOfMonth As Integer
        Public WeekScore As Integer
        Public WeekG As Integer
        Public MonthScore As Integer
        Public MonthG As Integer
        Public GamesStored As Integer
        ''' <summary>
        ''' Allocates all 21 array fields with zeroed contents. Calling it again on an existing
        ''' player resets every array, including ScoutedCredits and ScoutedPotential, to 0.
        ''' </summary>
        Public Sub Initialize()
            ReDim ScoutedCredits(4)
            ReDim ScoutedPotential(4)
            ReDim FGD(4)
            ReDim FGI(4)
            ReDim FGJ(4)
            ReDim FT(4)
            ReDim FG3(4)
            ReDim Scoring(4)
            ReDim Passing(4)
            ReDim Handling(4)
            ReDim OReb(4)
            ReDim DReb(4)
            ReDim Block(4)
            ReDim Steal(4)
            ReDim Defender(4)
            ReDim Discipline(4)
            ReDim DrawFoul(4)
            ReDim BballIQ(4)
            ReDim Athletic(4)
            ' OffenseAware(10) and DefenseAware(10) give eleven slots each, indices 0..10, the
            ' same bounds used for these fields in Recruit23_Input.
            ReDim OffenseAware(10)
            ReDim DefenseAware(10)
        End Sub
    End Structure
    ''' <summary>
    ''' Three arrays of equal size. After Initialize, any index i from 0 to 200 is valid in Credits,
    ''' Player and Rank alike, 201 entries each.
    ''' </summary>
    Structure RecruitReport23_Input
        Public ReportID As Integer
        Public Credits() As Integer
        Public Player() As Integer
        Public Rank() As Integer
        ''' <summary>
        ''' Each call replaces all three arrays, zeroing 603 Integer slots (3 × 201).
        ''' </summary>
        Public Sub Initialize()
            ReDim Credits(200)
            ReDim Player(200)
            ReDim Rank(200)
        End Sub
    End Structure
    ''' <summary>
    ''' Every field is scalar except HomeInc and VisitorInc, which Initialize sizes identically.
    ''' </summary>
    Structure Schedule23_Input
        Public GameDate As Integer
        Public Home As Integer
        Public GameNo As Integer
        Public Visitor As Integer
        Public Locked As Boolean
        Public HomeScore As Integer
        Public VisitorScore As Integer
        Public Attendance As Integer
        Public POTG As Integer
        Public Tournament As Boolean
        Public TournamentNumber As Integer
        Public Region As Integer
        Public HomeSeed As Integer
        Public VisitorSeed As Integer
        Public HomeRank As Integer
        Public VisitorRank As Integer
        Public PlayWatch As Boolean
        Public HomeHighPointsPlayer As Integer
        Public HomeHighPoints As Integer
        Public HomeHighAssistsPlayer As Integer
        Public HomeHighAssists As Integer
        Public HomeHighReboundsPlayer As Integer
        Public HomeHighRebounds As Integer
        Public VisitorHighPointsPlayer As Integer
        Public VisitorHighPoints As Integer
        Public VisitorHighAssistsPlayer As Integer
        Public VisitorHighAssists As Integer
        Public VisitorHighReboundsPlayer As Integer
        Public VisitorHighRebounds As Integer
        Public HomeH1 As Integer
        Public HomeH2 As Integer
        Public HomeOT As Integer
        Public VisitorH1 As Integer
        Public VisitorH2 As Integer
        Public VisitorOT As Integer
        ''' <summary>
        ''' Both get upper bound 10 in Initialize, so each has eleven slots (0..10), and an index
        ''' valid for one is valid for the other.
        ''' </summary>
        Public HomeInc() As Integer
        Public VisitorInc() As Integer
        Public LeadChanges As Integer
        Public Ties As Integer
        Public HomePointsInPaint As Integer
        Public HomeSecondChancePoints As Integer
        Public HomeFastBreakPoints As Integer
        Public HomeBiggestLead As Integer
        Public VisitorPointsInPaint As Integer
        Public VisitorSecondChancePoints As Integer
        Public VisitorFastBreakPoints As Integer
        Public VisitorBiggestLead As Integer
        Public Sub Initialize()
            ReDim HomeInc(10)
            ReDim VisitorInc(10)
        End Sub
    End Structure
    ''' <summary>
    ''' Mixes Integer counts with twelve Object fields, from MPG through TOPG. The Object fields
    ''' start as Nothing and can hold a value of any type, so numeric code must convert them first;
    ''' under VB conversion rules, Nothing becomes 0.
    ''' </summary>
    Structure Stat23_Input
        Public SeasonID As Integer
        Public Team As String
        Public TournamentID As Integer
        Public PlayerID As Integer
        Public G As Integer
        Public GS As Integer
        Public Minutes As Integer
        ''' <summary>
        ''' Because the field is Object, a number stored here is boxed, and summing or comparing it
        ''' goes through late binding unless it is first converted with CDbl or similar.
        ''' CDbl(Nothing) returns 0.
        ''' </summary>
        Public MPG As Object
        Public FGA As Integer
        Public FGM As Integer
        Public FGPct As Object
        Public FTA As Integer
        Public FTM As Integer
        Public FTPct As Object
        Public FG3PA As Integer
        Public FG3PM As Integer
        Public FG3PPct As Object
        Public Points As Integer
        Public PPG As Object
        Public Assists As Integer
        Public APG As Object
        Public ORebs As Integer
        Public DRebs As Integer
        Public ORPG As Object
        Public dRPG As Object
        Public RPG As Object
        Public Steals As Integer
        Public SPG As Object
        Public Blocks As Integer
        Public BPG As Object
        Public Turnovers As Integer
        Public TOPG As Object
        Public DQ As Integer
        Public DoubleDoubles As Integer
        Public TripleDoubles As Integer
        Public Ejections As Integer
        Public Fouls As Integer
        ''' <summary>
        ''' FGLocA and FGLocM both get upper bound 16, seventeen slots each, so the same index 0..16
        ''' works in both arrays.
        ''' </summary>
        Public FGLocA() As Integer
        Public FGLocM() As Integer
        Public Touches As Integer
        Public OnFloor As Integer
        Public OffFloor As Integer
        Public DrivesFaced As Integer
        Public DrivesStopped As Integer
        Public ShotsFaced As Integer
        Public PointsAllowed As Integer
        Public TOForced As Integer
        Public Charges As Integer
        Public Techs As Integer
        ''' <summary>
        ''' Only the two location arrays are allocated. The Object fields stay Nothing, so this
        ''' method gives them no numeric starting value.
        ''' </summary>
        Public Sub Initialize()
            ReDim FGLocA(16)
            ReDim FGLocM(16)
        End Sub
    End Structure
    ''' <summary>
    ''' The largest record here: Initialize allocates all 27 of its arrays, two of them
    ''' two-dimensional, and each is Nothing before that call.
    ''' </summary>
    Structure Team23_Input
        Public TeamID As Integer
        Public SchoolName As String
        Public MascotName As String
        Public CityName As String
        Public State As String
        Public TeamAbbrev As String
        Public NCRival As Integer
        Public CurrentPrestige As Integer
        Public HistoricalPrestige As Integer
        Public Rank As Integer
        ''' <summary>
        ''' RPI is Object while RPIRank is Integer. RPI starts as Nothing and takes on whatever type
        ''' is assigned, so arithmetic on it needs an explicit conversion.
        ''' </summary>
        Public RPI As Object
        Public RPIRank As Integer
        Public ScholarshipsAvail As Integer
        Public TransferContact() As Integer
        Public CallList() As Integer
        Public WatchList() As Integer
        Public GameTapes() As Integer
        Public ScoutLive() As Integer
        Public Hosting() As Integer
        Public Visiting() As Integer
        Public VisitPitch() As Integer
        Public QuestionsLeft As Integer
        Public CoachCalled() As Integer
        Public NoScholYearsLeft As Integer
        Public NoTournYearsLeft As Integer
        Public CoachID() As Integer
        Public DivisionID As Integer
        Public ConferenceID As Integer
        Public ConfID_Orig As Integer
        Public Wins As Integer
        Public Losses As Integer
        Public WinPct As Integer
        Public HomeWins As Integer
        Public HomeLosses As Integer
        Public AwayWins As Integer
        Public AwayLosses As Integer
        ''' <summary>
        ''' vsTeamW and vsTeamL both get upper bound 363, giving 364 slots each, so one index
        ''' reaches the same position in both. This is the same bound Transfer23_Input and
        ''' Recruit23_Input use for PointsSpent.
        ''' </summary>
        Public vsTeamW() As Integer
        Public vsTeamL() As Integer
        Public ConfWins As Integer
        Public ConfLosses As Integer
        Public Arena As String
        Public Capacity As Integer
        Public Facilities As Integer
        Public FacTrainSpend As Integer
        Public FacAmenitySpend As Integer
        Public FacWellnessSpend As Integer
        Public FacTrainRank As Integer
        Public FacAmenityRank As Integer
        Public FacWellnessRank As Integer
        Public Academics As Integer
        Public OrigBudget As Integer
        Public CurrentBudget As Integer
        ''' <summary>
        ''' RecReport(14) and CampVisit(8) are Boolean arrays, so after Initialize all of their 15
        ''' and 9 slots read False rather than Nothing.
        ''' </summary>
        Public RecReport() As Boolean
        Public CampVisit() As Boolean
        Public ScheduleLevel As Integer
        Public CoachOffering() As Integer
        Public CoachOfferSalary() As Integer
        Public CoachOfferYears() As Integer
        Public NumPlayers As Integer
        Public NumRedshirt As Integer
        Public HumanOwned As Boolean
        Public TeamWins As Integer
        Public TeamLosses As Integer
        Public TeamConfChamp As Integer
        Public TeamMainTournAppear As Integer
        Public TeamSweet16s As Integer
        Public TeamFinal4s As Integer
        Public TeamChampionships As Integer
        Public TeamSecondTournAppear As Integer
        Public TeamSecondTournChamps As Integer
        Public TeamThirdTournAppear As Integer
        Public TeamThirdTournChamps As Integer
        Public TeamFourthTournAppear As Integer
        Public TeamFourthTournChamps As Integer
        ''' <summary>
        ''' DepthChart and CurrentPlayers share upper bound 15, giving sixteen slots each, indices
        ''' 0..15.
        ''' </summary>
        Public DepthChart() As Integer
        Public CurrentPlayers() As Integer
        ''' <summary>
        ''' SubMatrix is an Integer grid whose cells start at 0. LockedMatrix has the same shape
        ''' (bounds 5 and 22, 6 × 23 = 138 cells), but its Object cells start as Nothing, and
        ''' Nothing converts to 0 or False when compared or tested.
        ''' </summary>
        Public SubMatrix(,) As Integer
        Public LockedMatrix(,) As Object
        Public Playbook() As Integer
        Public PressOpt As Integer
        Public TransOff As Integer
        Public NormalOff As Integer
        Public OffenseSets() As Integer
        Public DefenseSets() As Integer
        Public OffFocus As Integer
        Public OffPace As Integer
        Public AssignedCoach() As Integer
        Public PracticeSet() As Integer
        Public TeamGoals() As Integer
        Public BracketBuster As Integer
        Public LogoPath As String
        Public CourtPath As String
        Public HomeJerseyPath As String
        Public AwayJerseyPath As String
        Public AlternateJerseyPath As String
        Public PrimeColor As Integer
        Public SecondColor As Integer
        Public NumberColorHome As Integer
        Public NumberColorAway As Integer
        Public NumberColorAlternate As Integer
        Public OutlineColorHome As Integer
        Public OutlineColorAway As Integer
        Public OutlineColorAlternate As Integer
        Public TeamPassword As String
        ''' <summary>
        ''' Every ReDim here runs without Preserve, so a second call zeroes every list, grid and set
        ''' at once. CoachOffering, CoachOfferSalary and CoachOfferYears share upper bound 4, so a
        ''' single index 0..4 addresses all three.
        ''' </summary>
        Public Sub Initialize()
            ReDim TransferContact(40)
            ReDim CallList(50)
            ReDim WatchList(50)
            ReDim GameTapes(10)
            ReDim ScoutLive(3)
            ReDim Hosting(3)
            ReDim Visiting(4)
            ReDim VisitPitch(4)
            ReDim CoachCalled(50)
            ReDim CoachID(4)
            ReDim vsTeamW(363)
            ReDim vsTeamL(363)
            ReDim RecReport(14)
            ReDim CampVisit(8)
            ReDim CoachOffering(4)
            ReDim CoachOfferSalary(4)
            ReDim CoachOfferYears(4)
            ReDim DepthChart(15)
            ReDim CurrentPlayers(15)
            ' After ReDim SubMatrix(5, 22), GetLength(0) is 6 and GetLength(1) is 23. A first
            ' index above 5 or a second above 22 throws IndexOutOfRangeException.
            ReDim SubMatrix(5, 22)
            ReDim LockedMatrix(5, 22)
            ReDim Playbook(10)
            ReDim OffenseSets(10)
            ReDim DefenseSets(10)
            ReDim AssignedCoach(3)
            ReDim PracticeSet(20)
            ReDim TeamGoals(5)
        End Sub
    End Structure
    ''' <summary>
    ''' Scalar totals plus two lineup grids. The grids are the only arrays, and they exist only
    ''' after Initialize.
    ''' </summary>
    Structure TeamStat23_Input
        Public TeamID As Integer
        Public TeamName As String
        Public TeamG As Integer
        Public TeamFGA As Integer
        Public TeamFGM As Integer
        Public TeamFTA As Integer
        Public TeamFTM As Integer
        Public TeamFG3PA As Integer
        Public TeamFG3PM As Integer
        Public TeamPoints As Integer
        Public TeamAssists As Integer
        Public TeamDefRebounds As Integer
        Public TeamOffRebounds As Integer
        Public TeamSteals As Integer
        Public TeamBlocks As Integer
        Public TeamTurnovers As Integer
        Public OpponentFGA As Integer
        Public OpponentFGM As Integer
        Public OpponentFTA As Integer
        Public OpponentFTM As Integer
        Public OpponentFG3PA As Integer
        Public OpponentFG3PM As Integer
        Public OpponentPoints As Integer
        Public OpponentAssists As Integer
        Public OpponentDefRebounds As Integer
        Public OpponentOffRebounds As Integer
        Public OpponentSteals As Integer
        Public OpponentBlocks As Integer
        Public OpponentTurnovers As Integer
        ''' <summary>
        ''' LineupCombo is Integer with 6 × 501 = 3006 cells; LineupStat is Long with 23 × 501 =
        ''' 11523 cells, about 92 KB at 8 bytes each. Both have a second dimension of 0..500, so any
        ''' column index valid in one is valid in the other.
        ''' </summary>
        Public LineupCombo(,) As Integer
        Public LineupStat(,) As Long
        ''' <summary>
        ''' Each call allocates about 104 KB of zeroed cells (12,024 bytes for LineupCombo plus
        ''' 92,184 for LineupStat). Initializing many values therefore multiplies that memory, and
        ''' calling it again discards existing lineup data.
        ''' </summary>
        Public Sub Initialize()
            ReDim LineupCombo(5, 500)
            ReDim LineupStat(22, 500)
        End Sub
    End Structure
    ''' <summary>
    ''' Seven arrays that all get upper bound 31 in Initialize, so every index 0..31 (32 entries) is
    ''' valid in each of them.
    ''' </summary>
    Structure TeamRecord23_Input
        Public ID As Integer
        ''' <summary>
        ''' The FirstName and LastName slots start as Nothing, while the numeric arrays start at 0
        ''' or 0.0. String checks on an unfilled slot must therefore allow for Nothing.
        ''' </summary>
        Public FirstName() As String
        Public LastName() As String
        Public dValue() As Double
        Public iTeam() As Integer
        Public iYear() As Integer
        Public iOpp() As Integer
        Public iHome() As Integer
        Public Sub Initialize()
            ReDim dValue(31)
            ReDim iTeam(31)
            ReDim iYear(31)
            ReDim iOpp(31)
            ReDim iHome(31)
            ReDim FirstName(31)
            ReDim LastName(31)
        End Sub
    End Structure
    ''' <summary>
    ''' TopTen has upper bound 10, so it holds eleven slots (0..10). PointsSpent and
    ''' ScholarshipOffer share bound 363, so one index addresses both.
    ''' </summary>
    Structure Transfer23_Input
        Public PlayerID As Integer
        Public TransferFrom As Integer
        Public TopTen() As Integer
        Public PointsSpent() As Integer
        Public ScholarshipOffer() As Boolean
        ''' <summary>
        ''' Allocates 11 + 364 + 364 slots. ScholarshipOffer entries start False and the Integer
        ''' arrays start at 0.
        ''' </summary>
        Public Sub Initialize()
            ReDim TopTen(10)
            ReDim PointsSpent(363)
            ReDim ScholarshipOffer(363)
        End Sub
    End Structure
    ''' <summary>
    ''' Initialize allocates all 36 of its arrays. The ratings get upper bound 2, the two awareness
    ''' arrays 10, and five per-index arrays 363.
    ''' </summary>
    Structure Recruit23_Input
        Public RecruitID As Integer
        Public FirstName As String
        Public LastName As String
        Public Photo As String
        Public ModelNumber As Integer
        Public Position As Integer
        Public Age As Integer
        Public Year As Integer
        Public Height As Integer
        Public Weight As Integer
        Public DisplayHeight As String
        Public HighSchool As String
        Public HomeTown As String
        Public HomeState As String
        Public Country As Integer
        Public WillDeclare As Boolean
        Public SAT As Integer
        Public GPA As Double
        Public Personality As Integer
        Public Consistency As Integer
        Public Durability As Integer
        Public WorkEthic As Integer
        Public Popularity As Integer
        Public PrefDunk As Integer
        Public PrefPost As Integer
        Public PrefDrive As Integer
        Public PrefJumper As Integer
        Public PrefPerim As Integer
        Public FGD() As Integer
        Public FGI() As Integer
        Public FGJ() As Integer
        Public FT() As Integer
        Public FG3() As Integer
        Public Scoring() As Integer
        Public Passing() As Integer
        Public Handling() As Integer
        Public OReb() As Integer
        Public DReb() As Integer
        Public Block() As Integer
        Public Steal() As Integer
        Public Defender() As Integer
        Public Discipline() As Integer
        Public DrawFoul() As Integer
        Public BballIQ() As Integer
        Public Athletic() As Integer
        Public OffenseAware() As Integer
        Public DefenseAware() As Integer
        Public Endurance As Integer
        Public Credits As Integer
        Public CreditsPot As Integer
        ''' <summary>
        ''' PPG through FPG are Double here, whereas the same-named fields in Stat23_Input are
        ''' Object. Moving a value from one of those into these fields needs CDbl, which returns 0
        ''' for Nothing.
        ''' </summary>
        Public PPG As Double
        Public RPG As Double
        Public APG As Double
        Public SPG As Double
        Public BPG As Double
        Public TOPG As Double
        Public MPG As Double
        Public FGAPG As Double
        Public FG3APG As Double
        Public FGPercent As Double
        Public FG3Percent As Double
        Public FTPercent As Double
        Public FPG As Double
        ''' <summary>
        ''' PointsSpent, Interest, ScoutedCredits, Bribes and ScholarshipOffer all get upper bound
        ''' 363 (364 slots). Visited gets 358 (359 slots), so an index from 359 to 363 that is valid
        ''' in the other five throws IndexOutOfRangeException on Visited.
        ''' </summary>
        Public PointsSpent() As Integer
        Public Interest() As Integer
        Public ScoutedCredits() As Integer
        Public Bribes() As Integer
        Public ScholarshipOffer() As Boolean
        Public Visited() As Boolean
        Public Verbal As Boolean
        Public Signed As Boolean
        Public Qualified As Boolean
        Public CommittedTeam As Integer
        ''' <summary>
        ''' WSSNRank and WSSNRankLast have five slots each (bound 4). The NationalRank and
        ''' RegionRank pairs have three each (bound 2).
        ''' </summary>
        Public WSSNRank() As Integer
        Public WSSNRankLast() As Integer
        Public NationalRank() As Integer
        Public NationalRankLast() As Integer
        Public RegionRank() As Integer
        Public RegionRankLast() As Integer
        Public ParentsTop() As Integer
        Public PlayerTop() As Integer
        Public ParentWants() As Integer
        Public ParentInfluence As Integer
        Public PlayerWants() As Integer
        Public CampAttend As Integer
        Public NumParents As Integer
        Public ParentsWealth As Integer
        Public ParentsSchools() As Integer
        ''' <summary>
        ''' As in the other Initialize methods, ReDim without Preserve discards the previous arrays,
        ''' so a second call resets interest, offers, visit flags and every rank array to 0 or
        ''' False.
        ''' </summary>
        Public Sub Initialize()
            ReDim FGD(2)
            ReDim FGI(2)
            ReDim FGJ(2)
            ReDim FT(2)
            ReDim FG3(2)
            ReDim Scoring(2)
            ReDim Passing(2)
            ReDim Handling(2)
            ReDim OReb(2)
            ReDim DReb(2)
            ReDim Block(2)
            ReDim Steal(2)
            ReDim Defender(2)
            ReDim Discipline(2)
            ReDim DrawFoul(2)
            ReDim BballIQ(2)
            ReDim Athletic(2)
            ReDim OffenseAware(10)
            ReDim DefenseAware(10)
            ReDim PointsSpent(363)
            ReDim Interest(363)
            ReDim ScoutedCredits(363)
            ReDim Bribes(363)
            ReDim ScholarshipOffer(363)
            ReDim Visited(358)
            ReDim WSSNRank(4)
            ReDim WSSNRankLast(4)
            ReDim NationalRank(2)
            ReDim NationalRankLast(2)
            ReDim RegionRank(2)
            ReDim RegionRankLast(2)
            ReDim ParentsTop(5)
            ReDim PlayerTop(10)
            ' ParentWants and PlayerWants share bound 7 (eight slots), but ParentsTop has six
            ' slots and PlayerTop eleven. Loops over these arrays must use each array's own
            ' UBound.
            ReDim ParentWants(7)
            ReDim PlayerWants(7)
            ReDim ParentsSchools(2)
        End Sub
    End Structure
    ''' <summary>
    ''' Location is a 6 × 11 grid (bounds 5 and 10), and Action and Target have eleven slots each.
    ''' The second index of Location and the index of Action and Target therefore share the range
    ''' 0..10. Nothing here checks TotalStages against those bounds.
    ''' </summary>
    Structure Play23_Input
        Public PlayID As Integer
        Public PlayName As String
        Public TotalStages As Integer
        Public Location(,) As Integer
        Public Action() As Integer
        Public Target() As Integer
        Public Sub Initialize()
            ReDim Location(5, 10)
            ReDim Action(10)
            ReDim Target(10)
        End Sub
    End Structure
    ''' <summary>
    ''' Only scalar and string fields, so no Initialize is needed; the string fields default to
    ''' Nothing.
    ''' </summary>
    Structure Award23_Input
        Public PlayerID As Integer
        Public Season As Integer
        Public GameMonth As Integer
        Public Week As Integer
        Public ConfID As Integer
        Public PlayerName As String
        Public TeamName As String
        Public Award As String
    End Structure
    ''' <summary>
    ''' Thirteen Integer fields and no arrays, so a declared value is ready to use with every field
    ''' at 0.
    ''' </summary>
    Structure Config23_Input
        Public iAwards As Integer
        Public iCoaches As Integer
        Public iConferences As Integer
        Public iInjuries As Integer
        Public iPlayers As Integer
        Public iCurrentStats As Integer
        Public iTourneyStats As Integer
        Public iTeams As Integer
        Public iTransfers As Integer
        Public iRecruitPool As Integer
        Public iRecruitReports As Integer
        Public iPlays As Integer
        Public iSuggestions As Integer
    End Structure
    
    ''' <summary>
    ''' Four Integer fields only, so the default value is all zeros and needs no setup.
    ''' </summary>
    Structure GameLog23_Input
        Public Home As Integer
        Public Visitor As Integer
        Public GameKey As Integer
        Public GameType As Integer
    End Structure
    ''' <summary>
    ''' No arrays, so it is usable without initialization. Team, Opponent and GameID start as
    ''' Nothing, and Starter and Rookie start False.
    ''' </summary>
    Structure GameStat23_Input
        Public GameDate As Integer
        Public Team As String
        Public Opponent As String
        Public GameID As String
        Public PlayerID As Integer
        Public TeamID As Integer
        Public OpponentID As Integer
        Public HomeID As Integer
        Public VisitorID As Integer
        Public Minutes As Integer
        Public FGA As Integer
        Public FGM As Integer
        Public FTA As Integer
        Public FTM As Integer
        Public FG3PA As Integer
        Public FG3PM As Integer
        Public Points As Integer
        Public Assists As Integer
        Public ORebs As Integer
        Public DRebs As Integer
        Public Steals As Integer
        Public Blocks As Integer
        Public Turnovers As Integer
        Public Fouls As Integer
        Public PlusMinus As Integer
        Public Position As Integer
        Public Starter As Boolean
        Public Rookie As Boolean
        Public StartingPosition As Integer
    End Structure
    ''' <summary>
    ''' Scalars only: every Eff field defaults to 0, and InjuryName defaults to Nothing.
    ''' </summary>
    Structure Injury23_Input
        Public InjuryID As Integer
        Public InjuryName As String
        Public InjuryCode As Integer
        Public MaxTime As Integer
        Public EffScoring As Integer
        Public EffHandling As Integer
        Public EffPassing As Integer
        Public EffRebounding As Integer
        Public EffDefense As Integer
        Public EffShooting As Integer
        Public EffBlocking As Integer
        Public EffStealing As Integer
        Public EffEndurance As Integer
    End Structure
    ''' <summary>
    ''' Pairs an Integer with a Double. Array elements of this type are copied as whole values, so
    ''' rearranging an array of them (for example, with Array.Sort and a comparison on dValue) keeps
    ''' each lID with its dValue.
    ''' </summary>
    Structure Sort23_Type
        Public lID As Integer
        Public dValue As Double
    End Structure
    ''' <summary>
    ''' Nine Integer fields and no arrays, so the default value is all zeros and needs no
    ''' initialization.
    ''' </summary>
    Structure Suggestion23_Input
        Public SuggestionID As Integer
        Public TeamID As Integer
        Public SuggestedBy As Integer
        Public SuggestedTo As Integer
        Public Player As Integer
        Public Length As Integer
        Public TimeExpired As Integer
        Public OldRating As Integer
        Public OldRating2 As Integer
    End Structure
End Module
