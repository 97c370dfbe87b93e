''' <summary>
''' Describes one injury type by name, code, maximum time and nine integer Eff fields, and
''' clsinjuryList holds these keyed by InjuryID. The name is returned as stored, without trimming.
''' </summary>
Public Class clsInjury
    Public InjuryID As Integer
    Private InjuryName As String
    Public InjuryCode As Integer
    Public MaxTime As Integer
    Public EffScoring As Integer
    Public EffHandling As Integer
    Public EffPassing As Integer
    Public EffRebounding As Integer
    Public EffDefense As Integer
    Public EffShooting As Integer
    Public EffBlocking As Integer
    Public EffStealing As Integer
    Public EffEndurance As Integer

    Public Function GetInjuryName() As String
        GetInjuryName = InjuryName
    End Function
    Public Sub SetInjuryName(ByVal sInjuryName As String)
        InjuryName = sInjuryName
    End Sub
End Class
Public Class clsinjuryList
    Private mcolInjuries As New Collection
    Default Public ReadOnly Property Item(Index As Object) As clsInjury
        Get
        On Error GoTo UhOh
        ' A missing key or an out-of-range 1-based position lands here and returns Nothing instead
        ' of raising.
        Item = mcolInjuries.Item(Index)
        Exit Property
UhOh:
        Item = Nothing
        End Get
    End Property
    Public Sub Add(ByVal oInjury As clsInjury)
        mcolInjuries.Add(oInjury, oInjury.InjuryID)
    End Sub
    Public Function Count() As Integer
        Count = mcolInjuries.Count
    End Function
    Public Sub Delete(Index As Object)
        mcolInjuries.Remove(Index)
    End Sub
End Class
