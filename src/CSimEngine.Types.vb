' Declares the private value types nested in CSimEngine that hold game state: fixed team data with
' running team totals, per-player box-score and defensive counters, coach tendencies, the state of
' a single possession, and referee tendencies. Because these are Structures, assigning one copies
' its scalar fields, while array fields in the copy still point to the same arrays as the
' original. The two types with array fields expose Initialize, which must run before any array is
' indexed, since those fields start as Nothing.
Imports System.Math
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports EVVITO.CConstants
Imports EVVITO.CGlobals
Imports Steamworks

Partial Public Class CSimEngine

#Region "Structures"
    ''' <summary>
    ''' The inline labels group fields into constant team data and adjusting variables, and the two
    ''' groups alternate down the structure. Integer fields start at 0 and String fields start at
    ''' Nothing until they are assigned.
    ''' </summary>
    Private Structure typTeam
        'Constant
        Public TeamID As Integer
        Public Rank As Integer
        Public SchoolName As String
        Public MascotName As String
        Public TeamAbbrev As String
        Public Arena As String
        Public Capacity As Long
        Public Facilities As Integer
        Public TeamWins As Integer
        Public TeamLosses As Integer
        Public NumPlayers As Integer
        Public GameBonus As Integer
        Public IntFoul As Integer
        Public ShootThrees As Integer
        Public LastShot As Integer
        Public TwoForOne As Integer

        'Adjusting Variables
        Public PlayerCalled() As Integer
        Public PlayCalled As Integer
        Public NumPlays As Integer
        Public PlayIDs() As Integer
        Public PlaybookUse() As Integer
        Public MotivatesUsed() As Integer
        Public Depth_C1 As Integer
        Public Depth_PF1 As Integer
        Public Depth_SF1 As Integer
        Public Depth_SG1 As Integer
        Public Depth_PG1 As Integer
        Public Depth_Bench() As Integer
        Public PressOpt As Integer
        Public TransOff As Integer
        Public NormalOff As Integer
        Public OffensiveSets() As Integer
        Public DefensiveSets() As Integer
        Public OffFocus As Integer
        Public OffPace As Integer
        Public LastDefense As Integer

        'Constant
        Public PrimeColor As String
        Public SecondColor As String
        Public LogoPath As String
        Public JerseyPath As String
        Public NumberColor As String

        'Adjusting Variables
        Public SubMatrix(,) As Integer
        Public TeamDefense As Integer
        Public TeamOffense As Integer
        Public PointsInPaint As Integer
        Public SecondChancePoints As Integer
        Public FastBreakPoints As Integer
        Public BiggestLead As Integer
        Public LineupCombo(,) As Integer
        Public LineupStat(,) As Integer

        ''' <summary>
        ''' In Visual Basic, the single As Integer clause applies to every name in this list, so all
        ''' nine fields are Integer.
        ''' </summary>
        Public LastTmOrb, LastTmTo, LastTmFGA, LastTmFGM, LastTmFTA, LastTmFTM, LastTm3PA, LastTm3PM, LastTmDrb As Integer

        Public Sub Initialize()
            ' ReDim takes upper bounds, so each dimension gets one more slot than the number
            ' shown. For example, PlayerCalled has indexes 0 to 2, SubMatrix is 6 by 23, and
            ' LineupStat is 23 by 501. Preserve is not used, so calling Initialize again replaces
            ' every array with a new zero-filled one and discards the old contents.
            ReDim PlayerCalled(2), PlayIDs(10), PlaybookUse(10), MotivatesUsed(3), Depth_Bench(10), OffensiveSets(10), DefensiveSets(10), SubMatrix(5, 22), LineupCombo(5, 500), LineupStat(22, 500)
        End Sub
    End Structure

    Private Structure typStats
        Public PlayerID As Long
        Public PlayerName As String
        Public SeasonID As Integer
        Public GamesPlayedIn As Integer
        Public GamesStarted As Integer
        Public StartingPosition As Integer
        Public SecondsPlayed As Integer
        Public FGA As Integer
        Public FGM As Integer
        Public FTA As Integer
        Public FTM As Integer
        Public FGA3 As Integer
        Public FGM3 As Integer
        Public Points As Integer
        Public Fouls As Integer
        Public Assists As Integer
        Public ORebs As Integer
        Public DRebs As Integer
        Public Steals As Integer
        Public Blocks As Integer
        Public Turnovers As Integer
        ''' <summary>
        ''' These arrays stay Nothing until Initialize runs, so indexing them on a fresh typStats
        ''' throws.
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

        Public Sub Initialize()
            ' Both location arrays get indexes 0 to 16. Because they are sized identically, any
            ' index that is valid in one is valid in the other.
            ReDim FGLocA(16), FGLocM(16)
        End Sub
    End Structure

    ''' <summary>
    ''' Has only scalar and String fields, so it needs no Initialize. Because strings are immutable,
    ''' a copy behaves independently of its source.
    ''' </summary>
    Private Structure typCoach
        Public TeamID As Integer
        Public CoachName As String
        Public OffSkill As Integer
        Public DefSkill As Integer
        Public Temper As Integer
        Public CoachPhoto As String
        Public DefIntensity As Integer
        Public CrashDefReb As Integer
        Public CrashOffReb As Integer
    End Structure

    ''' <summary>
    ''' A new typPossession starts with every Integer at 0, every Boolean False and every String
    ''' Nothing. Code that reads PlayerDecision, DesiredLocation or PlayResult before assigning them
    ''' gets Nothing.
    ''' </summary>
    Private Structure typPossession
        Public DefenseSet As Integer
        Public DefensePressure As Integer
        Public OffensePace As Integer
        Public OffenseSet As Integer
        Public SpecificPlay As Boolean
        Public MatchedPlay As Boolean
        Public PlayStage As Integer
        Public PlayVersion As Integer
        Public PressStage As Integer
        Public PlayerDecision As String
        Public DesiredLocation As String
        Public PlayResult As String
        Public PassTarget As Integer
        Public IsShootingFoul As Boolean
        Public FoulShotsLeft As Integer
        Public PassesNeeded As Integer
        Public PlayFlag As String
        Public NewPlayStarted, PassedOffDrive, PassedOffDouble, MadeRightPass, SecondChance As Boolean
    End Structure

    ''' <summary>
    ''' Home and visitor values are kept as separate pairs, so favor, times worked and technicals
    ''' are tracked for each side independently.
    ''' </summary>
    Private Structure typRef
        Public RefID As Integer
        Public RefName As String
        Public HomeFavor As Integer
        Public VisitorFavor As Integer
        Public Tolerance As Integer
        Public FoulRate As Integer
        Public HomeTimesWorked As Integer
        Public VisitorTimesWorked As Integer
        Public HomeTechs As Integer
        Public VisitorTechs As Integer
    End Structure
#End Region

End Class
