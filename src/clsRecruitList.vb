''' <summary>
''' Keeps clsRecruit objects in a VB Collection keyed by RecruitID; the indexer returns Nothing
''' instead of raising when a lookup fails.
''' </summary>
Public Class clsRecruitList
    Private mcolRecruits As New Collection

    Default Public ReadOnly Property Item(Index) As clsRecruit
        Get
        On Error GoTo Err_Renamed
        ' A numeric Index is read as a 1-based position, while a String Index is matched against
        ' the RecruitID key.
        Item = mcolRecruits.Item(Index)
Exit_Err:
        Exit Property
Err_Renamed:
        Item = Nothing
        GoTo Exit_Err
        End Get
    End Property

    Public Sub Add(oRecruit As clsRecruit)
        mcolRecruits.Add(oRecruit, oRecruit.RecruitID)
    End Sub

    Public Function Count() As Integer
        Count = mcolRecruits.Count()
    End Function

    Public Sub Delete(Index)
        mcolRecruits.Remove(Index)
    End Sub

End Class
