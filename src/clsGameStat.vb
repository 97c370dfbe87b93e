''' <summary>
''' Records one player's line from one game: box-score counts, minutes, plus-minus, position and
''' start flags, with team, opponent and game ID kept as private strings. These string getters
''' return values untrimmed. clsGameStatsList keys lines by PlayerID and exposes Item as a plain
''' function, not a default property, so callers must write .Item(...).
''' </summary>
Public Class clsGameStat
    Public GameDate As Integer
    Private Team As String
    Private Opponent As String
    Private GameID As String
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

    Public Function GetTeam() As String
        GetTeam = Team
    End Function
    Public Sub SetTeam(ByVal sTeam As String)
        Team = sTeam
    End Sub
    Public Function GetOpponent() As String
        GetOpponent = Opponent
    End Function
    Public Sub SetOpponent(ByVal sOpponent As String)
        Opponent = sOpponent
    End Sub
    Public Function GetGameID() As String
        GetGameID = GameID
    End Function
    Public Sub SetGameID(ByVal sGameID As String)
        GameID = sGameID
    End Sub
End Class
Public Class clsGameStatsList
    Private mcolGameStats As New Collection
    Public Function Item(Index As Object) As clsGameStat
        On Error GoTo UhOh
        Item = mcolGameStats.Item(Index)
        Exit Function
UhOh:
        Item = Nothing
    End Function
    Public Sub Add(ByVal oGameStat As clsGameStat)
        ' Keying by PlayerID allows one line per player in a list; adding another with the same
        ' PlayerID raises.
        mcolGameStats.Add(oGameStat, oGameStat.PlayerID)
    End Sub
    Public Function Count() As Integer
        Count = mcolGameStats.Count
    End Function
    Public Sub Delete(Index As Object)
        mcolGameStats.Remove(Index)
    End Sub
End Class
