''' <summary>
''' Keeps clsTeam entries in a Collection keyed by TeamID text, so a duplicate TeamID raises on Add;
''' Item returns Nothing for an unknown key or out-of-range position.
''' </summary>
Public Class clsTeamList
    Private mcolTeams As New Collection
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsTeam
        Get
        On Error GoTo ItemErr
        Item = mcolTeams.Item(Index)
        Exit Property
ItemErr:
        Item = Nothing
        End Get
    End Property
    Public Sub Add(ByVal oTeam As clsTeam)
        mcolTeams.Add(oTeam, CStr(oTeam.TeamID))
    End Sub
    Public Function Count() As Integer
        Count = mcolTeams.Count
    End Function
    Public Sub Delete(ByVal Index As Object)
        mcolTeams.Remove(Index)
    End Sub
End Class
