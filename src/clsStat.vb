''' <summary>
''' Holds one player's statistics line as public integer counters for games, shooting, rebounds and
''' defence, plus Object-typed per-game and percentage fields that nothing here computes, so they
''' hold whatever a caller assigns. The team name and the two shot-location arrays stay private and
''' are reached only through the paired Get and Set methods.
''' </summary>
Public Class clsStat
	Public SeasonID As Integer
    Private Team As String
    Public TournamentID As Integer
    Public PlayerID As Integer
	Public G As Integer
	Public GS As Integer
	Public Minutes As Integer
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
    ''' Attempts and makes per shot location, each array sized 17 with indexes 0 to 16; any other
    ''' index raises IndexOutOfRangeException in the accessors below.
    ''' </summary>
    Private FGLocA(16) As Integer
    Private FGLocM(16) As Integer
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
    Public Function GetTeam() As String
        ' Trimmed on read but stored untrimmed by SetTeam, so an unset team reads back as an empty
        ' string.
        GetTeam = Trim(Me.Team)
    End Function
    Public Sub SetTeam(ByVal sTeam As String)
        Me.Team = sTeam
    End Sub
    Public Function GetFGLocA(ByVal iIndex As Integer) As Integer
        GetFGLocA = Me.FGLocA(iIndex)
    End Function
    Public Sub SetFGLocA(ByVal iFGLocA As Integer, ByVal iIndex As Integer)
        Me.FGLocA(iIndex) = iFGLocA
    End Sub
    Public Function GetFGLocM(ByVal iIndex As Integer) As Integer
        GetFGLocM = Me.FGLocM(iIndex)
    End Function
    Public Sub SetFGLocM(ByVal iFGLocM As Integer, ByVal iIndex As Integer)
        Me.FGLocM(iIndex) = iFGLocM
    End Sub
End Class
