''' <summary>
''' Keeps clsSchedule objects in a VB Collection keyed by GameNo; the indexer returns Nothing when a
''' lookup fails.
''' </summary>
Public Class clsScheduleList
    Private mcolSchedule As New Collection

    Default Public ReadOnly Property Item(Index) As clsSchedule
        Get
        On Error GoTo Err_Renamed
        Item = mcolSchedule.Item(Index)
Exit_Err:
        Exit Property
Err_Renamed:
        Item = Nothing
        GoTo Exit_Err
        End Get
    End Property

    Public Sub Add(oSchedule As clsSchedule)
        ' Collection.Add raises on a duplicate key, so two schedules sharing a GameNo cannot both
        ' be added.
        mcolSchedule.Add(oSchedule, oSchedule.GameNo)
    End Sub

    Public Function Count() As Integer
        Count = mcolSchedule.Count()
    End Function

    Public Sub Delete(Index)
        mcolSchedule.Remove(Index)
    End Sub

End Class
