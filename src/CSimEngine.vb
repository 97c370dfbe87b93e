' Holds the game state of a basketball simulation, shared by the members of this partial class. It
' keeps separate home and visitor stat counters and timeout timers. Its arrays hold two teams, and
' their first index picks the side.
Imports System.Windows.Forms
Imports ElectricUI.UIMessageBox
Imports System.Data.SqlClient
Imports System.Data.SQLite
Partial Public Class CSimEngine
    Private sGamePBP As String
    Private intDefender As Integer
    Private intDefender2 As Integer
    Private intBack As Integer
    ''' <summary>
    ''' VB array bounds are inclusive, so (1, 5) gives two teams by six slots each; mInGame and
    ''' mInGameStats have the same shape.
    ''' </summary>
    Private intLineup(1, 5) As Integer 'This is used to track who is on the floor.
    Private intTechPossession As Integer 'Tracks whether technical possession has been used in the case of a transition game.
    Private sMoveType As String
    Private bDefReady As Boolean
    Private bAutoStop As Boolean
    'newstuff
    Private sShotResult As String
    Private iTechShots As Integer
    Private bPutback As Boolean
    Private bBlowoutOn As Boolean

    ''' <summary>
    ''' These are the home team's box score totals; the visitor block below mirrors them field for
    ''' field in the same order.
    ''' </summary>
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

    Private intHTimeSinceTO As Integer
    Private intVTimeSinceTO As Integer

    Private mInGame(1, 5) As typPlayer
    Private mInGameStats(1, 5) As typStats
    Private mTeam(1) As typTeam
    ''' <summary>
    ''' mPlayers and mStats are 2 by 16 (indices 0 to 15), so each team has room for a larger group
    ''' than the six-slot on-floor arrays.
    ''' </summary>
    Private mPlayers(1, 15) As typPlayer
    Private mCoach(1) As typCoach
    Private mRef As typRef
    Private mWorking As typGame
    Private mStats(1, 15) As typStats
    Private mPossession As typPossession

    ''' <summary>
    ''' VB applies the As Integer clause to every name before it in the list, so HomeID through
    ''' VisitorControl are all Integer.
    ''' </summary>
    Public HomeID, VisitorID, HomeJersey, VisitorJersey, RefID, HomeControl, VisitorControl As Integer, Tournament As Boolean, TournamentNumber As Integer, TournamentRegion As Integer, TeamSelected As Integer
    Public ShootingTeam As Integer, ShootingPlayer As Integer, TimeOutFlag As Boolean, TimeOutTeam As Integer, TimeOutLength As Integer, IsPaused As Boolean, GameType As Integer, GameSpeed As Integer
End Class
