Imports System.Diagnostics.Eventing.Reader
Imports ElectricUI
Imports System.Net.WebRequestMethods
Imports System.Reflection.Emit
Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Timers.Timer raises Elapsed on a thread-pool thread unless a SynchronizingObject is set, so
    ''' any handler that touches page state runs off the UI thread.
    ''' </summary>
    Private HalftimeTimer As Timers.Timer
    Private ContinueOn As Boolean
    Private LocationBall_L As Integer
    Private LocationBall_T As Integer
    ''' <summary>
    ''' A VB array bound is the highest index, not the count, so each position array here holds six
    ''' entries, indices 0 through 5.
    ''' </summary>
    Private LocationHome_L(5) As Integer
    Private LocationHome_T(5) As Integer
    Private LocationAway_L(5) As Integer
    Private LocationAway_T(5) As Integer
    Private iOrigLeftCoord As Integer
    Private iOrigTopCoord As Integer
    Private sGamePBP As String
    Private intDefender As Integer
    Private intDefender2 As Integer
    Private intBack As Integer
    ''' <summary>
    ''' Two rows, 0 and 1, matching the two entries of mTeam, each with six slots, 0 through 5.
    ''' </summary>
    Private intLineup(1, 5) As Integer
    Private intTechPossession As Integer
    Private sMoveType As String
    Private bDefReady As Boolean
    Private bAutoStop As Boolean
    Private sShotResult As String
    Private iTechShots As Integer
    Private bPutback As Boolean
    Private bBlowoutOn As Boolean
    Private iHalftime As Integer
    Private bFlipPlay As Boolean
    Private bAutoWinChoice As Boolean
    Private sModelSource As String 'holds model name (e.g. "boston")
    ''' <summary>
    ''' Same six-entry shape as the Location arrays, indexed 0 through 5.
    ''' </summary>
    Private iHeaveHT(5) As Integer
    Private iHeaveHL(5) As Integer
    Private iHeaveAT(5) As Integer
    Private iHeaveAL(5) As Integer
    Private bHeldBall As Boolean
    Private intCount As Integer
    Private bDunkMade As Boolean
    Private bLayupMade As Boolean
    Private GCcount As Integer
    ''' <summary>
    ''' GCtime, GCteam, GCplay and GCscore all share the upper bound 20, which gives 21 entries
    ''' each. Resizing one without the others breaks any index used across all four.
    ''' </summary>
    Private GCtime(20) As String
    Private GCteam(20) As String
    Private GCplay(20) As String
    Private GCscore(20) As String
    Private TableBoardSeconds As Integer 'number of seconds to sleep Table Sub to animate the book
    Private BoardNumber As Integer 'number of the board which is currently open
    Private BoardVersion As Integer 'Version of the board which needs updated in DDSCB2018.db3; Column = 'BoardVersion'
    Private MaxBoards As Integer 'Max number between 0 and how many boards are being retrieved; count from DDSCB2018.db3; 
    Private iGameAttend As Integer 'attendance of game

    'STAT SCREEN
    Private ShowingStatPopup As Boolean
    'game stats for box score screen
    'Home Team
    Private intHPoints As Integer
    Private intHFGM As Integer
    Private intHFGA As Integer
    Private intHFTM As Integer
    Private intHFTA As Integer
    Private intH3PM As Integer
    Private intH3PA As Integer
    Private intHAssists As Integer
    Private intHORebs As Integer
    Private intHDRebs As Integer
    Private intHSteals As Integer
    Private intHBlocks As Integer
    Private intHTurnovers As Integer
    Private intHFouls As Integer

    'away team
    Private intVPoints As Integer
    Private intVFGM As Integer
    Private intVFGA As Integer
    Private intVFTM As Integer
    Private intVFTA As Integer
    Private intV3PM As Integer
    Private intV3PA As Integer
    Private intVAssists As Integer
    Private intVORebs As Integer
    Private intVDRebs As Integer
    Private intVSteals As Integer
    Private intVBlocks As Integer
    Private intVTurnovers As Integer
    Private intVFouls As Integer

    'time formatting
    Private intHTimeSinceTO As Integer 'store home time for who had the longest stretch without a TO
    Private intVTimeSinceTO As Integer 'store away time for who had the longest stretch without a TO

    'VARIABLES FOR BOX SCORES - instantiated from gameplay.vb but aren't positioned as such
    Private mInGame(1, 5) As typPlayer
    ''' <summary>
    ''' Same 2 by 6 shape as mInGame, so one pair of indices addresses both a player and that
    ''' player's stats.
    ''' </summary>
    Private mInGameStats(1, 5) As typStats
    Private mTeam(1) As typTeam
    ''' <summary>
    ''' Two rows of sixteen slots each, 0 through 15. mStats uses the same shape.
    ''' </summary>
    Private mPlayers(1, 15) As typPlayer
    Private mCoach(1) As typCoach
    Private mRef As typRef
    Private mWorking As typGame
    Private mStats(1, 15) As typStats
    Private mPossession As typPossession


    Public HomeID As Integer
    Public VisitorID As Integer
    Public HomeJersey As Integer 'used in halftime; which players course is based on jersey number, not player ID
    Public VisitorJersey As Integer 'used in halftime; which players course is based on jersey number, not player ID
    Public RefID As Integer 'referee code
    Public HomeControl As Integer '1 if user console and players on home team; otherwise 0
    Public VisitorControl As Integer '1 if user console and players on visitor team; otherwise 0
    Public Tournament As Boolean 'variable set when game is to be a tournament game
    Public TournamentNumber As Integer
    Public TournamentRegion As Integer

    Public TeamSelected As Integer
    Public ShootingTeam As Integer
    Public ShootingPlayer As Integer
    Public TimeOutFlag As Boolean
    Public TimeOutTeam As Integer
    Public TimeOutLength As Integer 'time of timeout in seconds

    Public IsPaused As Boolean


    ' INSERTED AUG. 17, 2011

    Private HomePlayers1_Array As New ArrayList

    Private HomePlayers2_Array As New ArrayList
    Private AwayPlayers1_Array As New ArrayList
    Private AwayPlayers2_Array As New ArrayList
    Private HomeDefenders_Array As New ArrayList
    Private AwayDefenders_Array As New ArrayList
    Private HomeTarget_Array As New ArrayList
    Private AwayTarget_Array As New ArrayList
    Private iJerseyL(5) As Integer 'jersey left coordinate
    Private iJerseyT(5) As Integer 'jersey top coordinate

    'Sept 2009
    Public IsAnimating As Boolean

    ''' <summary>
    ''' Card ordering is switched off when the page starts to load, so it is already off while the
    ''' rest of the page builds.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        UseCardOrder = False

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub

End Class
