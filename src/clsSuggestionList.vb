''' <summary>
''' Collection of clsSuggestion entries whose Item lookup returns Nothing on any miss.
''' </summary>
Public Class clsSuggestionList
    Private mcolSuggestions As New Collection
    Default Public ReadOnly Property Item(ByVal Index As Object) As clsSuggestion
        Get
        On Error GoTo ItemErr
        Item = mcolSuggestions.Item(Index)
        Exit Property
ItemErr:
        Item = Nothing
        End Get
    End Property
    Public Sub Add(ByVal oSuggestion As clsSuggestion)
        ' The key is SuggestionList's Count plus one rather than this collection's own count, e.g.
        ' a count of 4 gives key "5"; a key already in use makes Add raise.
        mcolSuggestions.Add(oSuggestion, CStr(SuggestionList.Count + 1))
    End Sub
    Public Function Count() As Integer
        Count = mcolSuggestions.Count
    End Function
    Public Sub Delete(ByVal Index As Object)
        mcolSuggestions.Remove(Index)
    End Sub
End Class
