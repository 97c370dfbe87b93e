''' <summary>
''' Wraps a VB Collection of clsAward objects. Add stores each award without a key, so Item finds
''' awards by 1-based position and returns Nothing instead of raising when the lookup fails. Delete
''' passes its index to Remove without that guard.
''' </summary>
Public Class clsAwardList
    Private mcolAwards As Collection

    Public Sub New()
        mcolAwards = New Collection
    End Sub

    Public Function Item(ByVal Index As Object) As clsAward
        On Error GoTo Err_Item
        Item = mcolAwards.Item(Index)
Exit_Item:
        Exit Function
Err_Item:
        Item = Nothing
        GoTo Exit_Item
    End Function

    Public Sub Add(ByVal oAward As clsAward)
        Call mcolAwards.Add(oAward)
    End Sub

    Public Function Count() As Integer
        Count = mcolAwards.Count
    End Function

    Public Sub Delete(ByVal Index As Object)
        Call mcolAwards.Remove(Index)
    End Sub

End Class
