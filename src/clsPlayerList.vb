''' <summary>
''' Keeps clsPlayer objects in a Collection keyed by PlayerID as text; pass a string to look up by
''' ID, since an integer is taken as a 1-based position. Item returns Nothing on a miss.
''' </summary>
Public Class clsPlayerList
    Private mcolPlayers As Collection
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsPlayer
        Get
        On Error GoTo wse
        Item = mcolPlayers.Item(Index)
        Exit Property
wse:
        End Get
    End Property
    Public Sub Add(ByVal oPlayer As clsPlayer)
        mcolPlayers.Add(oPlayer, CStr(oPlayer.PlayerID))
    End Sub
    Public Function Count() As Integer
        Count = mcolPlayers.Count()
    End Function
    Public Sub Delete(ByVal Index As Object)
        mcolPlayers.Remove(Index)
    End Sub
    Public Sub New()
        MyBase.New()
        mcolPlayers = New Collection
    End Sub
End Class
