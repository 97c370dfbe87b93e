''' <summary>
''' Keeps clsGameStat objects in a Collection keyed by each one's GetGameID value; Add silently
''' ignores failures such as a duplicate game, Item returns Nothing on a bad key, and Delete raises
''' errors.
''' </summary>
Public Class clsPlayerGameStats
    Private mcolPGameStats As Collection
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsGameStat
        Get
        On Error GoTo wse
        Item = mcolPGameStats.Item(Index)
Exit Property
wse:
        End Get
    End Property
    Public Sub Add(ByVal oGameStat As clsGameStat)
        On Error GoTo wse
            mcolPGameStats.Add(oGameStat, oGameStat.GetGameID)
Exit Sub
wse:
End Sub
    Public Function Count() As Integer
        Count = mcolPGameStats.Count()
    End Function
    Public Sub Delete(ByVal Index As Object)
        mcolPGameStats.Remove(Index)
    End Sub
    Public Sub New()
        MyBase.New()
        mcolPGameStats = New Collection
    End Sub
End Class
