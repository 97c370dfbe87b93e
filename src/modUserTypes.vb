' Declares the record types that the program passes around for coaches, conferences, leagues,
' players, recruits, teams, schedules, games, statistics, plays, awards, injuries and suggestions.
' Each one is a plain structure of public fields, and its only behaviour is an optional Initialize
' method. An array field starts as Nothing when its structure is declared, so code must call
' Initialize on a value before it indexes any of that value's arrays. Structures with only scalar
' and string fields have no Initialize and can be used as declared. Several types share array
' bounds, such as the 0 to 363 arrays in teams, transfers and recruits, so one index value fits
' all of them.
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports Steamworks
Imports QlmLicenseLib
Imports System.Media
Imports System.Math
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Members of a module are shared and promoted to the enclosing namespace, so these structures can
''' be named anywhere in the project without the module prefix.
''' </summary>
Module modUserTypes

#Region "Structures"
    ''' <summary>
    ''' Fields declared with Dim inside a structure are Public. Copying a Coach_Input copies its
    ''' scalars and string references, but its array fields still point at the same arrays, so a
    ''' change made through one copy's Proteges or Pipeline shows in the other copy too.
    ''' </summary>
    Public Structure Coach_Input
        Dim CoachID As Integer
        Dim UniqueCID As Integer
        Dim TeamID As Integer
        Dim Level As Integer
        Dim IsHuman As Boolean
        Dim CoachPassword As String

        Dim VacationMode As Boolean
        'Personal Information
        Dim FirstName As String
        Dim LastName As String
        Dim CoachPhoto As String
        Dim CoachStyle As Integer
        Dim CoachAge As Integer
        Dim CoachExperience As Integer

        'Skills
        Dim OffSkill() As Integer 'Calculated after game form 1 to 10
        Dim DefSkill() As Integer 'Calculated after game form 1 to 10
        Dim DevPlayer() As Integer

        'Recruiting
        Dim Scouting() As Integer '1-Player, 2-Credits, 3-Pot
        ''' <summary>
        ''' Like Scouting, this array gets three slots (indices 0 to 2) from Initialize, so reading
        ''' index 3 raises IndexOutOfRangeException.
        ''' </summary>
        Dim Recruiting() As Integer

        Dim Pipeline() As Integer
        Dim Mentor As Integer
        ''' <summary>
        ''' Initialize gives Proteges 101 slots (0 to 100) and Pipeline 51 slots (0 to 50), and
        ''' every slot starts at zero.
        ''' </summary>
        Dim Proteges() As Integer
        Dim IsProtege As Boolean
        Dim AlmaMater As Integer

        'Current Season Stats
        Dim RecPoints As Integer
        Dim ScoutPoints As Integer
        Dim DevPoints As Integer

        'Playing System
        Dim TransOff As Integer
        Dim NormalOff As Integer
        Dim MainDef As Integer
        Dim MainPress As Integer
        Dim OffPace As Integer
        Dim OffFocus As Integer
        Dim Rotation As Integer

        'Recruiting Preference
        Dim PlayerPref As Integer
        Dim FullCtD As Integer
        Dim ZoneD As Integer
        Dim DefIntensity As Integer
        Dim CrashDefReb As Integer
        Dim CrashOffReb As Integer

        Dim Ambition As Integer
        Dim Academics As Integer
        Dim Discipline As Integer
        Dim Integrity As Integer

        'Current Prestige
        Dim CurrentRep As Integer
        Dim HistoricalRep As Integer

        'Future Prestige
        Dim FireRating As Integer
        Dim Temper As Integer
        Dim Destiny As Integer

        'Career Stats
        Dim CoachWins As Integer
        Dim CoachLosses As Integer
        Dim ConfChamps As Integer

        'Main Tournament Stats
        Dim MainTournAppear As Integer
        Dim Sweet16s As Integer
        Dim Final4s As Integer
        Dim Championships As Integer

        'Second Tournament
        Dim SecondTournAppear As Integer
        Dim SecondTournChamps As Integer

        'Third Tournament
        Dim ThirdTournAppear As Integer
        Dim ThirdTournChamps As Integer

        'Fourth Tournament
        Dim FourthTournAppear As Integer
        Dim FourthTournChamps As Integer

        'Awards
        Dim TwentyWinSeasons As Integer
        Dim ConfCOY As Integer
        Dim NationalCOY As Integer
        Dim AllConfPlayers As Integer
        Dim AllAmericanPlayers As Integer
        Dim NationalPOYs As Integer
        Dim DraftedPlayers As Integer

        'Contract
        Dim ContractYears As Integer
        Dim ContractPerYear As Integer
        Dim CareerEarnings As Integer

        ''' <summary>
        ''' VB array bounds are upper bounds, so New Integer(2) {} has three elements. Every call
        ''' replaces each array with a fresh zero-filled one, so running it on a populated coach
        ''' resets skills, scouting, recruiting, proteges and pipeline to zeros while leaving every
        ''' scalar field untouched.
        ''' </summary>
        Public Sub Initialize()
            Recruiting = New Integer(2) {}
            Scouting = New Integer(2) {}
            Proteges = New Integer(100) {}
            DevPlayer = New Integer(2) {}
            OffSkill = New Integer(2) {}
            DefSkill = New Integer(2) {}
            Pipeline = New Integer(50) {}
        End Sub
    End Structure

    Public Structure Conference_Input
        Dim ConferenceID As Integer
        Dim NumTeams As Integer
        Dim ConfTourn As Boolean
        Dim NumInTourn As Integer
        Dim Prestige As Integer
        Dim NumDiv As Integer
        Dim DivName() As String
        Dim ConfType As String
        Dim TournType As String
        Dim ConfName As String
        Dim ConfAbbrev As String
        Dim LogoPath As String

        'Teams
        Dim Teams() As Integer

        ''' <summary>
        ''' DivName gets slots 0 to 2 and Teams gets slots 0 to 16, so Teams can record at most 17
        ''' entries. Nothing here ties that size to NumTeams.
        ''' </summary>
        Public Sub Initialize()
            DivName = New String(2) {}
            Teams = New Integer(16) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Holds league-wide settings, tournament naming and the current poll tables. As with the other
    ''' types, none of its arrays exist until Initialize runs.
    ''' </summary>
    Public Structure League_Input
        Dim GameType As Integer
        Dim LeagueName As String
        Dim SaveName As String
        Dim MainTourn As String
        Dim SecondTourn As String
        Dim ThirdTourn As String
        Dim FourthTourn As String
        Dim MainTourn16 As String
        Dim MainTourn8 As String
        Dim MainTourn4 As String
        ''' <summary>
        ''' After Initialize, TournName, TournLogo and TournLocked are parallel arrays of 20 entries
        ''' (0 to 19), so one index reaches the name, logo path and locked flag for the same
        ''' tournament.
        ''' </summary>
        Dim TournName() As String
        Dim TournLogo() As String
        Dim TournLocked() As Boolean

        'Options
        Dim NumTeams As Integer
        Dim TotalPIDs As Integer
        Dim TotalCIDs As Integer
        Dim SeasonID As Integer 'Current and Previous Season
        Dim FirstYear As Integer 'First year of league
        Dim GameDate As Integer
        Dim AllowConfMove As Boolean
        Dim MaxReqYears As Integer
        Dim LeaveEarlyLevel As Integer 'Level out of 5 for early entries
        Dim NoFire As Boolean ' If true, can't be replaced
        Dim TeamLoaded As Integer
        Dim CoachLoaded As Integer
        Dim AutoSave As Boolean
        Dim AutoSim As Boolean
        Dim StopOnInjury As Boolean
        Dim StopOnEmail As Boolean
        Dim OutputPBP As Boolean
        Dim AutoDepth As Boolean
        Dim AutoManage As Boolean
        Dim AutoOffseason As Boolean
        Dim IsMPLeague As Boolean
        Dim IsRelegationLeague As Boolean
        Dim DisplayMode As Integer 'Old HTML 
        Dim LastHTML As Integer
        Dim NoRatings As Boolean
        Dim AllowIllegalRec As Boolean
        Dim RecruitingDifficulty As Integer
        Dim InjuryFactor As Integer
        Dim JobPressure As Integer
        Dim MakeGameLogs As Boolean
        Dim UseQuickRecruiting As Boolean
        Dim UseSound As Boolean
        Dim SimStyle As Integer
        Dim ShowPriorSimDay As Boolean
        Dim IsLinkedLeague As Boolean
        Dim UseTransferPortal As Boolean
        Dim TickerDisplay As Integer
        Dim FTPSite As String
        Dim FTPUser As String
        Dim FTPPath As String
        Dim FTPPassword As String
        'Playoff Pictures
        Dim APPoll(,) As Integer 'Current AP Week 1-25
        Dim WSPoll(,) As Integer 'Current Internet Week 1-25

        'Coaching
        Dim NortonList() As Integer 'Future HOF coaches

        'Lists
        Dim Regions() As String
        Dim LeagueLogoPath As String
        Dim LogoPath As String 'New
        Dim CourtPath As String 'New
        Dim PhotoPath As String 'New
        Dim CoachPhotoPath As String 'New
        Dim JerseyPath As String 'New

        Dim SelectReport As Integer
        Dim SelectList As Integer
        Dim SelectAvail As Integer
        Dim SelectJuco As Integer
        Dim SelectPosition As Integer
        Dim SelectStar As Integer

        Dim LastColSort As Integer

        ''' <summary>
        ''' Regions gets five slots (0 to 4) and NortonList gets 51 (0 to 50). In the
        ''' two-dimensional poll arrays the first index selects the row and the second selects the
        ''' column.
        ''' </summary>
        Public Sub Initialize()
            APPoll = New Integer(25, 2) {}
            WSPoll = New Integer(25, 2) {}
            NortonList = New Integer(50) {}
            Regions = New String(4) {}
            TournName = New String(19) {}
            TournLogo = New String(19) {}
            TournLocked = New Boolean(19) {}
        End Sub
    End Structure

    Public Structure Player_Input
        Dim PlayerID As Integer
        Dim UniquePID As Integer 'Not Data Base So update everytime
        Dim TeamID As Integer
        Dim Destiny As Integer

        'Personal Info
        Dim ModelNumber As Integer
        Dim FirstName As String
        Dim LastName As String
        Dim Photo As String

        'Current Season Stats
        Dim DepthPG As Boolean
        Dim DepthSG As Boolean
        Dim DepthSF As Boolean
        Dim DepthPF As Boolean
        Dim DepthC As Boolean

        Dim Redshirt As Boolean
        Dim RedshirtUsed As Boolean
        Dim RedshirtMed As Boolean
        Dim Scholarship As Boolean
        Dim Position As Integer

        Dim Age As Integer

        Dim Experience As Integer  'Number of Seasons played

        Dim JerseyNum As Integer

        Dim Height As Integer
        Dim Weight As Integer
        Dim DisplayHeight As String 'New
        Dim HighSchool As String
        Dim HomeTown As String
        Dim HomeState As String
        Dim Country As Integer

        Dim SAT As Integer
        Dim GPA As Double

        Dim AttitudeC As Double
        Dim AttitudeT As Double
        Dim Consistency As Integer
        Dim Rhythm As Integer

        Dim Declaring As Boolean
        Dim HasTransferred As Boolean

        'MentalInfo
        Dim Personality As Integer 'Mental Toughness
        Dim Durability As Integer
        Dim WorkEthic As Integer
        Dim Popularity As Integer
        Dim PlayingTime As Integer

        'Scouting
        Dim ScoutedCredits() As Integer 'Scouted Credits Based on Skills 
        Dim ScoutedPotential() As Integer

        Dim PrefDunk As Integer
        Dim PrefPost As Integer
        Dim PrefDrive As Integer
        Dim PrefJumper As Integer
        Dim PrefPerim As Integer

        'Offensive Skills
        Dim FGD() As Integer
        Dim FGI() As Integer
        Dim FGJ() As Integer
        Dim FT() As Integer
        Dim FG3() As Integer
        Dim Scoring() As Integer
        Dim Passing() As Integer
        Dim Handling() As Integer

        Dim OReb() As Integer
        Dim DReb() As Integer
        Dim Block() As Integer
        Dim Steal() As Integer
        Dim Defender() As Integer
        Dim Discipline() As Integer
        Dim DrawFoul() As Integer
        Dim BballIQ() As Integer
        Dim Athletic() As Integer
        Dim OffenseAware() As Integer
        Dim DefenseAware() As Integer
        Dim Endurance As Integer
        Dim TimeInjured As Integer
        Dim InjuryLength As Integer
        Dim DayInjured As Integer
        Dim InjuryID As Integer
        Dim SubOut As Integer 'Minutes Player wants to come out of game

        'Recruiting
        Dim Credits As Integer
        Dim CreditsPot As Integer

        'Awards
        Dim HighPoints As Integer
        Dim HighRebounds As Integer
        Dim HighAssists As Integer
        Dim HighBlocks As Integer
        Dim HighSteals As Integer
        Dim DoubleDoubles As Integer
        Dim TripleDoubles As Integer

        Dim PlayerOfGame As Integer
        Dim PlayerOfWeek As Integer
        Dim PlayerOfMonth As Integer
        Dim RookieOfMonth As Integer 'Last month's rookie of month
        'Rolling
        Dim WeekScore As Integer
        Dim WeekG As Integer
        Dim MonthScore As Integer
        Dim MonthG As Integer
        Dim GamesStored As Integer

        ''' <summary>
        ''' Most scouting and skill arrays get five zero-filled slots (0 to 4), but OffenseAware and
        ''' DefenseAware get eleven (0 to 10). Endurance, the injury fields and the other scalars
        ''' are not touched here, so re-running Initialize clears ratings but keeps those values.
        ''' </summary>
        Public Sub Initialize()
            ScoutedCredits = New Integer(4) {}
            ScoutedPotential = New Integer(4) {}

            FGD = New Integer(4) {}
            FGI = New Integer(4) {}
            FGJ = New Integer(4) {}
            FT = New Integer(4) {}
            FG3 = New Integer(4) {}
            Scoring = New Integer(4) {}
            Passing = New Integer(4) {}
            Handling = New Integer(4) {}
            OReb = New Integer(4) {}
            DReb = New Integer(4) {}
            Block = New Integer(4) {}
            Steal = New Integer(4) {}
            Defender = New Integer(4) {}
            Discipline = New Integer(4) {}
            DrawFoul = New Integer(4) {}
            BballIQ = New Integer(4) {}
            Athletic = New Integer(4) {}
            OffenseAware = New Integer(10) {}
            DefenseAware = New Integer(10) {}
        End Sub
    End Structure

    ''' <summary>
    ''' After Initialize, Credits, Player and Rank are parallel arrays of 201 slots (0 to 200), and
    ''' entries belong together only by sharing an index. No field here records how many slots are
    ''' in use.
    ''' </summary>
    Public Structure RecruitReport_Input
        Dim ReportID As Integer
        Dim Credits() As Integer
        Dim Player() As Integer
        Dim Rank() As Integer
        Public Sub Initialize()
            Credits = New Integer(200) {}
            Player = New Integer(200) {}
            Rank = New Integer(200) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Scores, halves, seeds and game leaders are plain integers. Only HomeInc and VisitorInc need
    ''' Initialize, which gives each of them 11 slots (0 to 10).
    ''' </summary>
    Public Structure Schedule_Input
        Dim GameDate As Integer
        Dim Home As Integer
        Dim GameNo As Integer
        Dim Visitor As Integer
        Dim Locked As Boolean
        Dim HomeScore As Integer
        Dim VisitorScore As Integer
        Dim Attendance As Integer
        Dim POTG As Integer 'Player of the game
        Dim Tournament As Boolean
        Dim TournamentNumber As Integer
        Dim Region As Integer
        Dim HomeSeed As Integer
        Dim VisitorSeed As Integer
        Dim HomeRank As Integer
        Dim VisitorRank As Integer
        Dim PlayWatch As Boolean 'Coaches watching game?
        Dim HomeHighPointsPlayer As Integer
        Dim HomeHighPoints As Integer
        Dim HomeHighAssistsPlayer As Integer
        Dim HomeHighAssists As Integer
        Dim HomeHighReboundsPlayer As Integer
        Dim HomeHighRebounds As Integer
        Dim VisitorHighPointsPlayer As Integer
        Dim VisitorHighPoints As Integer
        Dim VisitorHighAssistsPlayer As Integer
        Dim VisitorHighAssists As Integer
        Dim VisitorHighReboundsPlayer As Integer
        Dim VisitorHighRebounds As Integer

        'Computer Box
        Dim HomeH1 As Integer
        Dim HomeH2 As Integer
        Dim HomeOT As Integer
        Dim VisitorH1 As Integer
        Dim VisitorH2 As Integer
        Dim VisitorOT As Integer

        Dim HomeInc() As Integer
        Dim VisitorInc() As Integer

        Dim LeadChanges As Integer
        Dim Ties As Integer
        Dim HomePointsInPaint As Integer
        Dim HomeSecondChancePoints As Integer
        Dim HomeFastBreakPoints As Integer
        Dim HomeBiggestLead As Integer

        Dim VisitorPointsInPaint As Integer
        Dim VisitorSecondChancePoints As Integer
        Dim VisitorFastBreakPoints As Integer
        Dim VisitorBiggestLead As Integer

        Public Sub Initialize()
            HomeInc = New Integer(10) {}
            VisitorInc = New Integer(10) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Raw counts are Integers, but the per-game and percentage fields such as MPG, FGPct and PPG
    ''' are declared As Object. Those fields start as Nothing and can hold a numeric value of any
    ''' type, or a string, once they are assigned.
    ''' </summary>
    Public Structure Stat_Input
        Dim SeasonID As Integer
        Dim Team As String
        Dim TournamentID As Integer

        Dim PlayerID As Integer
        Dim G As Integer
        Dim GS As Integer
        Dim Minutes As Integer
        Dim MPG As Object
        Dim FGA As Integer
        Dim FGM As Integer
        Dim FGPct As Object
        Dim FTA As Integer
        Dim FTM As Integer
        Dim FTPct As Object
        Dim FG3PA As Integer
        Dim FG3PM As Integer
        Dim FG3PPct As Object
        Dim Points As Integer
        Dim PPG As Object
        Dim Assists As Integer
        Dim APG As Object
        Dim ORebs As Integer
        Dim DRebs As Integer
        Dim ORPG As Object
        Dim dRPG As Object
        Dim RPG As Object
        Dim Steals As Integer
        Dim SPG As Object
        Dim Blocks As Integer
        Dim BPG As Object
        Dim Turnovers As Integer
        Dim TOPG As Object
        Dim DQ As Integer 'Done through ejections or fouls
        Dim DoubleDoubles As Integer
        Dim TripleDoubles As Integer
        Dim Ejections As Integer
        Dim Fouls As Integer
        Dim FGLocA() As Integer 'Will go 0-Paint, 1-Inner, 2-Mid, 3-3P FG
        Dim FGLocM() As Integer
        Dim Touches As Integer
        Dim OnFloor As Integer
        Dim OffFloor As Integer
        Dim DrivesFaced As Integer
        Dim DrivesStopped As Integer
        Dim ShotsFaced As Integer
        Dim PointsAllowed As Integer
        Dim TOForced As Integer
        Dim Charges As Integer
        Dim Techs As Integer
        ''' <summary>
        ''' FGLocA and FGLocM each get 17 slots (0 to 16), more than the four location codes listed
        ''' beside FGLocA, so indices above 3 stay zero unless other code writes to them.
        ''' </summary>
        Public Sub Initialize()
            FGLocA = New Integer(16) {}
            FGLocM = New Integer(16) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Holds the identity, recruiting lists, coaching, standings, arena, budget, depth chart,
    ''' tactics, media and colors for one team. Copies of a Team_Input share every array, so storing
    ''' or swapping these values in a list does not duplicate depth charts or recruiting lists.
    ''' </summary>
    Public Structure Team_Input
        'Main Team Information
        Dim TeamID As Integer
        Dim SchoolName As String
        Dim MascotName As String
        Dim CityName As String
        Dim State As String
        Dim TeamAbbrev As String
        Dim NCRival As Integer

        'Prestige Rating
        Dim CurrentPrestige As Integer
        Dim HistoricalPrestige As Integer

        'Previous Season Rankings
        Dim Rank As Integer 'Previous RPI Rank
        Dim RPI As Object 'Previous RPI 
        Dim RPIRank As Integer 'Previous RPI Rank
        Dim ScholarshipsAvail As Integer

        'Recruiting
        Dim TransferContact() As Integer
        Dim CallList() As Integer
        Dim WatchList() As Integer
        Dim GameTapes() As Integer

        Dim ScoutLive() As Integer
        Dim Hosting() As Integer
        Dim Visiting() As Integer 'Next year's incoming recruits
        Dim VisitPitch() As Integer
        Dim QuestionsLeft As Integer

        'Coaching Information
        Dim CoachCalled() As Integer
        Dim NoScholYearsLeft As Integer
        Dim NoTournYearsLeft As Integer
        Dim CoachID() As Integer
        Dim DivisionID As Integer
        Dim ConferenceID As Integer 'Current Conference
        Dim ConfID_Orig As Integer
        'Schedule
        Dim Wins As Integer
        Dim Losses As Integer
        Dim WinPct As Integer
        Dim HomeWins As Integer
        Dim HomeLosses As Integer
        Dim AwayWins As Integer
        Dim AwayLosses As Integer
        ''' <summary>
        ''' vsTeamW and vsTeamL get 364 slots each (0 to 363), the same range used by the large
        ''' arrays in Transfer_Input and Recruit_Input.
        ''' </summary>
        Dim vsTeamW() As Integer
        Dim vsTeamL() As Integer
        Dim ConfWins As Integer
        Dim ConfLosses As Integer

        'Arena
        Dim Arena As String
        Dim Capacity As Integer
        Dim Facilities As Integer
        Dim FacTrainSpend As Integer
        Dim FacAmenitySpend As Integer
        Dim FacWellnessSpend As Integer
        Dim FacTrainRank As Integer
        Dim FacAmenityRank As Integer
        Dim FacWellnessRank As Integer
        Dim Academics As Integer

        ' Budget
        Dim OrigBudget As Integer
        Dim CurrentBudget As Integer

        ''' <summary>
        ''' RecReport has 15 flags (0 to 14) and CampVisit has 10 (0 to 9). A new Boolean array
        ''' starts with every flag False.
        ''' </summary>
        Dim RecReport() As Boolean
        Dim CampVisit() As Boolean

        Dim ScheduleLevel As Integer
        'Player List
        Dim CoachOffering() As Integer
        ''' <summary>
        ''' CoachOffering, CoachOfferSalary and CoachOfferYears are parallel five-slot arrays (0 to
        ''' 4), the same size as CoachID, so one index ties an offered coach to a salary and a
        ''' number of years.
        ''' </summary>
        Dim CoachOfferSalary() As Integer
        Dim CoachOfferYears() As Integer
        Dim NumPlayers As Integer
        Dim NumRedshirt As Integer

        Dim HumanOwned As Boolean 'If any human or racer is on the team, mark as controlled

        'Coaches
        Dim TeamWins As Integer
        Dim TeamLosses As Integer
        Dim TeamConfChamp As Integer

        Dim TeamMainTournAppear As Integer
        Dim TeamSweet16s As Integer
        Dim TeamFinal4s As Integer
        Dim TeamChampionships As Integer

        'Second Tournament
        Dim TeamSecondTournAppear As Integer
        Dim TeamSecondTournChamps As Integer

        'Third Tournament
        Dim TeamThirdTournAppear As Integer
        Dim TeamThirdTournChamps As Integer

        'Fourth Tournament
        Dim TeamFourthTournAppear As Integer
        Dim TeamFourthTournChamps As Integer

        'Depthchart
        Dim DepthChart() As Integer
        ''' <summary>
        ''' DepthChart and CurrentPlayers both get 16 slots (0 to 15).
        ''' </summary>
        Dim CurrentPlayers() As Integer
        ''' <summary>
        ''' SubMatrix and LockedMatrix share the shape 6 by 23 (0 to 5 by 0 to 22), so a cell in one
        ''' matches the same cell in the other. LockedMatrix is an Object array, so its cells start
        ''' as Nothing rather than zero.
        ''' </summary>
        Dim SubMatrix(,) As Integer
        Dim LockedMatrix(,) As Object

        Dim Playbook() As Integer

        Dim PressOpt As Integer
        Dim TransOff As Integer
        Dim NormalOff As Integer

        Dim OffenseSets() As Integer
        Dim DefenseSets() As Integer
        Dim OffFocus As Integer
        Dim OffPace As Integer

        Dim AssignedCoach() As Integer
        Dim PracticeSet() As Integer
        Dim TeamGoals() As Integer
        Dim BracketBuster As Integer ' Special tournament designations
        'New Field and New Team Jerseys

        'Team Media 
        Dim LogoPath As String
        Dim CourtPath As String
        Dim HomeJerseyPath As String
        Dim AwayJerseyPath As String
        Dim AlternateJerseyPath As String

        'Colors
        Dim PrimeColor As Integer
        Dim SecondColor As Integer
        Dim NumberColorHome As Integer
        Dim NumberColorAway As Integer
        Dim NumberColorAlternate As Integer
        Dim OutlineColorHome As Integer
        Dim OutlineColorAway As Integer
        Dim OutlineColorAlternate As Integer
        Dim TeamPassword As String

        ''' <summary>
        ''' Must run before any array field is indexed. It also zeroes the head-to-head arrays, the
        ''' depth chart and the tactics arrays, so calling it on a loaded team wipes them while
        ''' keeping the names, win and loss counts and colors.
        ''' </summary>
        Public Sub Initialize()
            TransferContact = New Integer(40) {}
            CallList = New Integer(50) {}
            WatchList = New Integer(50) {}
            GameTapes = New Integer(10) {}
            ScoutLive = New Integer(3) {}
            Hosting = New Integer(3) {}
            Visiting = New Integer(4) {}
            VisitPitch = New Integer(4) {}
            CoachCalled = New Integer(50) {}
            CoachID = New Integer(4) {}
            vsTeamW = New Integer(363) {}
            vsTeamL = New Integer(363) {}
            RecReport = New Boolean(14) {}
            CampVisit = New Boolean(9) {}
            CoachOffering = New Integer(4) {}
            CoachOfferSalary = New Integer(4) {}
            CoachOfferYears = New Integer(4) {}
            DepthChart = New Integer(15) {}
            CurrentPlayers = New Integer(15) {}
            SubMatrix = New Integer(5, 22) {}
            LockedMatrix = New Object(5, 22) {}
            Playbook = New Integer(10) {}
            OffenseSets = New Integer(10) {}
            DefenseSets = New Integer(10) {}
            AssignedCoach = New Integer(3) {}
            PracticeSet = New Integer(20) {}
            TeamGoals = New Integer(5) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Initialize creates seven parallel arrays of 32 entries (0 to 31), and one index picks a
    ''' single record's value, first and last names, team, year, opponent and venue code together.
    ''' </summary>
    Public Structure TeamRecord_Input
        Dim ID As Integer

        Dim FirstName() As String
        Dim LastName() As String

        Dim dValue() As Double
        Dim iTeam() As Integer 'Team who won record
        Dim iYear() As Integer ' Year Record was acheived

        Dim iOpp() As Integer 'Opponent when record was achieved
        Dim iHome() As Integer ' 0 = Home, 1 = Away, 2 = Neutral

        Public Sub Initialize()
            dValue = New Double(31) {}
            iTeam = New Integer(31) {}
            iYear = New Integer(31) {}
            iOpp = New Integer(31) {}
            iHome = New Integer(31) {}
            FirstName = New String(31) {}
            LastName = New String(31) {}
        End Sub
    End Structure

    Public Structure TeamStat_Input
        Dim TeamID As Integer
        Dim TeamName As String
        Dim TeamG As Integer 'For later
        Dim TeamFGA As Integer
        Dim TeamFGM As Integer
        Dim TeamFTA As Integer
        Dim TeamFTM As Integer
        Dim TeamFG3PA As Integer
        Dim TeamFG3PM As Integer

        'Offense
        Dim TeamPoints As Integer
        Dim TeamAssists As Integer
        Dim TeamDefRebounds As Integer
        Dim TeamOffRebounds As Integer

        'Defensive
        Dim TeamSteals As Integer
        Dim TeamBlocks As Integer
        Dim TeamTurnovers As Integer

        'Opponent Defensive
        Dim OpponentFGA As Integer
        Dim OpponentFGM As Integer
        Dim OpponentFTA As Integer
        Dim OpponentFTM As Integer
        Dim OpponentFG3PA As Integer
        Dim OpponentFG3PM As Integer
        Dim OpponentPoints As Integer
        Dim OpponentAssists As Integer
        Dim OpponentDefRebounds As Integer
        Dim OpponentOffRebounds As Integer
        Dim OpponentSteals As Integer
        Dim OpponentBlocks As Integer
        Dim OpponentTurnovers As Integer

        ''' <summary>
        ''' LineupCombo is 6 by 501 and LineupStat is 23 by 501, and the shared second index lets
        ''' column k of LineupStat hold figures for the lineup stored in column k of LineupCombo.
        ''' Long cells can exceed Integer's limit of about 2.1 billion.
        ''' </summary>
        Dim LineupCombo(,) As Integer
        Dim LineupStat(,) As Long

        ''' <summary>
        ''' Each call allocates 3,006 Integers (6 times 501) and 11,523 Longs (23 times 501),
        ''' roughly 92 KB of Long storage per record.
        ''' </summary>
        Public Sub Initialize()
            LineupCombo = New Integer(5, 500) {}
            LineupStat = New Long(22, 500) {}
        End Sub
    End Structure

    Public Structure Transfer_Input
        Dim PlayerID As Integer
        Dim TransferFrom As Integer
        Dim TopTen() As Integer
        Dim PointsSpent() As Integer

        Dim ScholarshipOffer() As Boolean

        ''' <summary>
        ''' TopTen gets 11 slots (0 to 10), while PointsSpent and ScholarshipOffer get 364 (0 to
        ''' 363), the same range as Team_Input.vsTeamW.
        ''' </summary>
        Public Sub Initialize()
            TopTen = New Integer(10) {}
            PointsSpent = New Integer(363) {}
            ScholarshipOffer = New Boolean(363) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Initialize gives a recruit's skill arrays only three slots (0 to 2), against five in
    ''' Player_Input, so code that copies ratings from a recruit must not read index 3 or 4.
    ''' OffenseAware and DefenseAware have eleven slots in both types.
    ''' </summary>
    Public Structure Recruit_Input
        Dim RecruitID As Integer
        Dim FirstName As String
        Dim LastName As String
        Dim Photo As String
        Dim ModelNumber As Integer

        'Recruiting Information
        Dim Position As Integer 'List position
        Dim Age As Integer
        Dim Year As Integer

        Dim Height As Integer
        Dim Weight As Integer
        Dim DisplayHeight As String
        Dim HighSchool As String
        Dim HomeTown As String
        Dim HomeState As String
        Dim Country As Integer
        Dim WillDeclare As Boolean
        Dim SAT As Integer
        Dim GPA As Double

        Dim Personality As Integer 'Mental Toughness
        Dim Consistency As Integer
        Dim Durability As Integer
        Dim WorkEthic As Integer
        Dim Popularity As Integer

        'Player Preference
        Dim PrefDunk As Integer
        Dim PrefPost As Integer
        Dim PrefDrive As Integer
        Dim PrefJumper As Integer
        Dim PrefPerim As Integer

        'Offensive Skills
        Dim FGD() As Integer
        Dim FGI() As Integer
        Dim FGJ() As Integer
        Dim FT() As Integer
        Dim FG3() As Integer
        Dim Scoring() As Integer
        Dim Passing() As Integer
        Dim Handling() As Integer

        Dim OReb() As Integer
        Dim DReb() As Integer
        Dim Block() As Integer
        Dim Steal() As Integer
        Dim Defender() As Integer
        Dim Discipline() As Integer
        Dim DrawFoul() As Integer
        Dim BballIQ() As Integer
        Dim Athletic() As Integer
        Dim OffenseAware() As Integer
        Dim DefenseAware() As Integer
        Dim Endurance As Integer

        Dim Credits As Integer
        Dim CreditsPot As Integer

        Dim PPG As Double
        Dim RPG As Double
        Dim APG As Double
        Dim SPG As Double
        Dim BPG As Double
        Dim TOPG As Double
        Dim MPG As Double
        Dim FGAPG As Double
        Dim FG3APG As Double
        Dim FGPercent As Double
        Dim FG3Percent As Double
        Dim FTPercent As Double
        Dim FPG As Double

        ''' <summary>
        ''' PointsSpent, Interest, ScoutedCredits, Bribes, ScholarshipOffer and Visited each get 364
        ''' slots (0 to 363), so a recruit keeps a separate value at every index in that range
        ''' across all six arrays.
        ''' </summary>
        Dim PointsSpent() As Integer
        Dim Interest() As Integer
        Dim ScoutedCredits() As Integer
        Dim Bribes() As Integer
        Dim ScholarshipOffer() As Boolean
        Dim Visited() As Boolean

        Dim Verbal As Boolean
        Dim Signed As Boolean
        Dim Qualified As Boolean
        Dim CommittedTeam As Integer

        'Rankings
        Dim WSSNRank() As Integer
        ''' <summary>
        ''' WSSNRank and WSSNRankLast get five slots (0 to 4), while NationalRank, RegionRank and
        ''' their Last counterparts get three (0 to 2).
        ''' </summary>
        Dim WSSNRankLast() As Integer
        Dim NationalRank() As Integer
        Dim NationalRankLast() As Integer
        Dim RegionRank() As Integer
        Dim RegionRankLast() As Integer
        'Views

        Dim ParentsTop() As Integer
        ''' <summary>
        ''' ParentsTop has six slots (0 to 5) and PlayerTop has eleven (0 to 10). ParentWants and
        ''' PlayerWants both have eight (0 to 7), and ParentsSchools has three.
        ''' </summary>
        Dim PlayerTop() As Integer
        Dim ParentWants() As Integer
        Dim ParentInfluence As Integer
        Dim PlayerWants() As Integer

        'Camp Stats
        Dim CampAttend As Integer
        Dim NumParents As Integer
        Dim ParentsWealth As Integer
        Dim ParentsSchools() As Integer
        ''' <summary>
        ''' Each call replaces every array with a zeroed one, clearing ratings, interest, points
        ''' spent, offers, visits and rankings for the recruit, while the scalar fields keep their
        ''' values.
        ''' </summary>
        Public Sub Initialize()
            FGD = New Integer(2) {}
            FGI = New Integer(2) {}
            FGJ = New Integer(2) {}
            FT = New Integer(2) {}
            FG3 = New Integer(2) {}
            Scoring = New Integer(2) {}
            Passing = New Integer(2) {}
            Handling = New Integer(2) {}

            OReb = New Integer(2) {}
            DReb = New Integer(2) {}
            Block = New Integer(2) {}
            Steal = New Integer(2) {}
            Defender = New Integer(2) {}
            Discipline = New Integer(2) {}
            DrawFoul = New Integer(2) {}
            BballIQ = New Integer(2) {}
            Athletic = New Integer(2) {}
            OffenseAware = New Integer(10) {}
            DefenseAware = New Integer(10) {}

            PointsSpent = New Integer(363) {}
            Interest = New Integer(363) {}
            ScoutedCredits = New Integer(363) {}
            Bribes = New Integer(363) {}
            ScholarshipOffer = New Boolean(363) {}
            Visited = New Boolean(363) {}

            WSSNRank = New Integer(4) {}
            WSSNRankLast = New Integer(4) {}
            NationalRank = New Integer(2) {}
            NationalRankLast = New Integer(2) {}
            RegionRank = New Integer(2) {}
            RegionRankLast = New Integer(2) {}
            ParentsTop = New Integer(5) {}
            PlayerTop = New Integer(10) {}
            ParentWants = New Integer(7) {}
            PlayerWants = New Integer(7) {}
            ParentsSchools = New Integer(2) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Location is 6 by 11 (0 to 5 by 0 to 10), and Action and Target have 11 slots each, matching
    ''' Location's second dimension, so one stage index can address all three.
    ''' </summary>
    Public Structure Play_Input
        Dim PlayID As Integer
        Dim PlayName As String
        Dim TotalStages As Integer

        Dim Location(,) As Integer
        Dim Action() As Integer
        Dim Target() As Integer

        Public Sub Initialize()
            Location = New Integer(5, 10) {}
            Action = New Integer(10) {}
            Target = New Integer(10) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Contains no arrays, so it needs no Initialize. Its strings stay Nothing until they are
    ''' assigned.
    ''' </summary>
    Public Structure Award_Input
        Dim PlayerID As Integer
        Dim Season As Integer
        Dim GameMonth As Integer
        Dim Week As Integer
        Dim ConfID As Integer
        Dim PlayerName As String
        Dim TeamName As String
        Dim Award As String
    End Structure

    ''' <summary>
    ''' Contains only Integer fields, so every count is 0 on declaration and no setup is needed.
    ''' </summary>
    Public Structure Config_Input
        Dim iAwards As Integer
        Dim iCoaches As Integer
        Dim iConferences As Integer
        Dim iInjuries As Integer
        Dim iPlayers As Integer
        Dim iCurrentStats As Integer
        Dim iTourneyStats As Integer
        Dim iTeams As Integer
        Dim iTransfers As Integer
        Dim iRecruitPool As Integer
        Dim iRecruitReports As Integer
        Dim iPlays As Integer
        Dim iSuggestions As Integer
    End Structure

    Public Structure GameLog_Input
        Dim Home As Integer
        Dim Visitor As Integer
        Dim GameKey As Integer
        Dim GameType As Integer
    End Structure

    ''' <summary>
    ''' Unlike Stat_Input, this has no Object or array fields, so a newly declared value is ready to
    ''' fill.
    ''' </summary>
    Public Structure GameStat_Input
        Dim GameDate As Integer
        Dim Team As String 'Extra Field
        Dim Opponent As String

        Dim GameID As String
        Dim PlayerID As Integer
        Dim TeamID As Integer
        Dim OpponentID As Integer
        Dim HomeID As Integer
        Dim VisitorID As Integer
        Dim Minutes As Integer
        Dim FGA As Integer
        Dim FGM As Integer
        Dim FTA As Integer
        Dim FTM As Integer
        Dim FG3PA As Integer
        Dim FG3PM As Integer
        Dim Points As Integer
        Dim Assists As Integer
        Dim ORebs As Integer
        Dim DRebs As Integer
        Dim Steals As Integer
        Dim Blocks As Integer
        Dim Turnovers As Integer
        Dim Fouls As Integer
        Dim PlusMinus As Integer
        Dim Position As Integer 'Position player played in this game
        Dim Starter As Boolean
        Dim Rookie As Boolean
        Dim StartingPosition As Integer
    End Structure

    Public Structure Injury_Input
        Dim InjuryID As Integer
        Dim InjuryName As String
        Dim InjuryCode As Integer

        'Time
        Dim MaxTime As Integer
        'Minor Scale
        Dim EffScoring As Integer
        Dim EffHandling As Integer
        Dim EffPassing As Integer
        Dim EffRebounding As Integer
        Dim EffDefense As Integer
        'Major scale
        Dim EffShooting As Integer
        Dim EffBlocking As Integer
        Dim EffStealing As Integer
        Dim EffEndurance As Integer
    End Structure

    ''' <summary>
    ''' Pairs an integer ID with a Double key, so an array of these can be ordered on dValue while
    ''' lID still shows which item each value belongs to.
    ''' </summary>
    Public Structure Sort_Type
        Dim lID As Integer
        Dim dValue As Double
    End Structure

    Public Structure Suggestion_Input
        Dim SuggestionID As Integer
        Dim TeamID As Integer
        Dim SuggestedBy As Integer
        Dim SuggestedTo As Integer
        Dim Player As Integer
        Dim Length As Integer
        Dim TimeExpired As Integer
        Dim OldRating As Integer
        Dim OldRating2 As Integer
    End Structure


#End Region
End Module
