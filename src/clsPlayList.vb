''' <summary>
''' Keeps clsPlay objects in a Collection keyed by PlayID as text; Item returns Nothing on a bad key
''' or position, while Add and Delete raise errors.
''' </summary>
Public Class clsPlayList
    Private mcolPlays As Collection
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsPlay
        Get
        On Error GoTo wse
        Item = mcolPlays.Item(Index)
        Exit Property
wse:
        End Get
    End Property
    Public Sub Add(ByVal oPlay As clsPlay)
        mcolPlays.Add(oPlay, CStr(oPlay.PlayID))

    End Sub
    Public Function Count() As Integer
        Count = mcolPlays.Count()
    End Function
    Public Sub Delete(ByVal Index As Object)
        mcolPlays.Remove(Index)
    End Sub
    Public Sub New()
        MyBase.New()
        mcolPlays = New Collection
    End Sub
End Class
