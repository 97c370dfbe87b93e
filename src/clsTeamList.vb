Public Class clsTeamList
    Private mcolTeams As New Collection
    Public Function Item(ByVal Index As Object) As clsTeam
        On Error GoTo ItemErr
        Item = mcolTeams.Item(Index)
        Exit Function
ItemErr:
        Item = Nothing
    End Function
    Public Sub Add(ByVal oTeam As clsTeam)
        ' Keyed by CStr(TeamID), so Item("12") finds team 12 while Item(12) is the twelfth entry.
        ' A duplicate TeamID makes Add throw.
        mcolTeams.Add(oTeam, CStr(oTeam.TeamID))
    End Sub
    Public Function Count() As Integer
        Count = mcolTeams.Count
    End Function
    Public Sub Delete(ByVal Index As Object)
        mcolTeams.Remove(Index)
    End Sub
End Class
