''' <summary>
''' Holds one award entry: public fields for the player id, season, game month, week and conference
''' id, plus a private award text, player name and team name that are read and written only through
''' Get and Set methods, which store and return the value as given.
''' </summary>
Public Class clsAward

    Public PlayerID As Integer
    Private PlayerName As String
    Private TeamName As String
    Public Season As Integer
    Private Award As String
    Public GameMonth As Integer
    Public Week As Integer
    Public ConfID As Integer


    Public Function GetAward() As String
        GetAward = Award
    End Function

    Public Sub SetAward(ByVal sAward As String)
        Award = sAward
    End Sub

    Public Function GetPlayerName() As String
        GetPlayerName = PlayerName
    End Function

    Public Sub SetPlayerName(ByVal sPlayerName As String)
        PlayerName = sPlayerName
    End Sub

    Public Function GetTeamName() As String
        GetTeamName = TeamName
    End Function

    Public Sub SetTeamName(ByVal sTeamName As String)
        TeamName = sTeamName
    End Sub

End Class
