''' <summary>
''' Keeps clsStat entries in a Collection keyed by PlayerID text, so adding a second entry for the
''' same player raises; Item returns Nothing for an unknown key or position.
''' </summary>
Public Class clsStatsList
    Private mcolStats As New Collection
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsStat
        Get
        On Error GoTo ItemErr
        Item = mcolStats.Item(Index)
        Exit Property
ItemErr:
        Item = Nothing
        End Get
    End Property
	Public Sub Add(ByVal oStat As clsStat)
        mcolStats.Add(oStat, CStr(oStat.PlayerID))
	End Sub
	Public Function Count() As Integer
		Count = mcolStats.Count
	End Function
	Public Sub Delete(ByVal Index As Object)
		mcolStats.Remove(Index)
	End Sub
End Class
