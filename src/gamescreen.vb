' Per-instance state for a page handler that also supplies its own page background, plus handlers
' for two ElectricUI page lifecycle events. When the page starts loading, it first clears the
' shared ModGlobals.UseCardOrder flag. The JavaScript-context handler does nothing. Many fields
' come in pairs or have a leading dimension of two entries (index 0 or 1), with a second index for
' slots.
Imports ElectricUI
Partial Public Class gamescreen : Inherits BasePageHandler : Implements ICustomPageBackground

#Region "VARIABLES"
    ''' <summary>
    ''' Declared without New, so it stays Nothing until something assigns a timer.
    ''' </summary>
    Dim HalftimeTimer As Timers.Timer
    Dim ContinueOn As Boolean


    Dim LocationBall_L As Integer
    Dim LocationBall_T As Integer
    ''' <summary>
    ''' VB array sizes give the upper bound, so (5) makes six slots, 0 through 5. Every other (5)
    ''' array in this class follows the same rule.
    ''' </summary>
    Dim LocationHome_L(5) As Integer
    Dim LocationHome_T(5) As Integer
    Dim LocationAway_L(5) As Integer
    Dim LocationAway_T(5) As Integer

    Dim sGamePBP As String

    Dim intDefender As Integer
    Dim intDefender2 As Integer
    Dim intBack As Integer
    ''' <summary>
    ''' Two rows of six (0..1 by 0..5), the same shape as mInGame and mInGameStats.
    ''' </summary>
    Dim intLineup(1, 5) As Integer

    Dim intTechPossession As Integer
    Dim sMoveType As String
    Dim bDefReady As Boolean
    Dim bAutoStop As Boolean
    Dim sShotResult As String
    Dim iTechShots As Integer
    Dim bPutback As Boolean
    Dim bBlowoutOn As Boolean
    Dim iHalftime As Integer
    Dim bFlipPlay As Boolean
    Dim iHeaveHT(5) As Integer
    Dim iHeaveHL(5) As Integer
    Dim iHeaveAT(5) As Integer
    Dim iHeaveAL(5) As Integer
    Dim bHeldBall As Boolean

    Dim intCount As Integer
    Dim bDunkMade As Boolean
    Dim bLayupMade As Boolean

    Dim GCcount As Integer
    ''' <summary>
    ''' All four GC arrays are sized alike, 21 entries each (0 to 20), so one index can address them
    ''' in step.
    ''' </summary>
    Dim GCtime(20) As String
    Dim GCteam(20) As String
    Dim GCplay(20) As String
    Dim GCscore(20) As String

    Dim ShowingHomePopup As Boolean
    Dim ShowingAwayPopup As Boolean

    Dim intHPoints As Integer
    Dim intHFGM As Integer
    Dim intHFGA As Integer
    Dim intHFTM As Integer
    Dim intHFTA As Integer
    Dim intH3PM As Integer
    Dim intH3PA As Integer
    Dim intHAssists As Integer
    Dim intHORebs As Integer
    Dim intHDRebs As Integer
    Dim intHSteals As Integer
    Dim intHBlocks As Integer
    Dim intHTurnovers As Integer
    Dim intHFouls As Integer

    Dim intVPoints As Integer
    Dim intVFGM As Integer
    Dim intVFGA As Integer
    Dim intVFTM As Integer
    Dim intVFTA As Integer
    Dim intV3PM As Integer
    Dim intV3PA As Integer
    Dim intVAssists As Integer
    Dim intVORebs As Integer
    Dim intVDRebs As Integer
    Dim intVSteals As Integer
    Dim intVBlocks As Integer
    Dim intVTurnovers As Integer
    Dim intVFouls As Integer

    Dim intHTimeSinceTO As Integer
    Dim intVTimeSinceTO As Integer

    Dim mInGame(1, 5) As typPlayer
    Dim mInGameStats(1, 5) As typStats
    Dim mTeam(1) As typTeam
    ''' <summary>
    ''' Sixteen slots per row (0 to 15), the same shape as mStats.
    ''' </summary>
    Dim mPlayers(1, 15) As typPlayer
    Dim mCoach(1) As typCoach
    Dim mRef As typRef
    Dim mWorking As typGame
    Dim mStats(1, 15) As typStats
    Dim mPossession As typPossession

    Public HomeID As Integer
    Public VisitorID As Integer
    Public HomeJersey As Integer
    Public VisitorJersey As Integer
    Public RefID As Integer
    Public HomeControl As Integer
    Public VisitorControl As Integer

    Public Tournament As Boolean
    Public TournamentNumber As Integer
    Public TournamentRegion As Integer

    Public TeamSelected As Integer
    Public ShootingTeam As Integer
    Public ShootingPlayer As Integer

    Public TimeOutFlag As Boolean
    Public TimeOutTeam As Integer
    Public TimeOutLength As Integer

    Public IsPaused As Boolean

    ''' <summary>
    ''' These lists are created with the instance, so they start empty rather than Nothing, unlike
    ''' HalftimeTimer.
    ''' </summary>
    Dim HomePlayers1_Array As New System.Collections.ArrayList
    Dim HomePlayers2_Array As New System.Collections.ArrayList
    Dim AwayPlayers1_Array As New System.Collections.ArrayList
    Dim AwayPlayers2_Array As New System.Collections.ArrayList


    Dim HomeDefenders_Array As New System.Collections.ArrayList
    Dim AwayDefenders_Array As New System.Collections.ArrayList

    Dim HomeTarget_Array As New System.Collections.ArrayList
    Dim AwayTarget_Array As New System.Collections.ArrayList

    Dim iJerseyL(5) As Integer
    Dim iJerseyT(5) As Integer
#End Region

#Region "MAIN"
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        ' Set at the start of every load of this page, so a value left in the shared module flag
        ' by earlier code does not carry over.
        ModGlobals.UseCardOrder = False

    End Sub

    ''' <summary>
    ''' Has no body, so nothing is added when the JavaScript context is created.
    ''' </summary>
    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub
#End Region

End Class
