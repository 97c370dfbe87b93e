''' <summary>
''' Keeps clsRecruitReport objects in a VB Collection keyed by ReportID; the indexer hides a failed
''' lookup by returning Nothing.
''' </summary>
Public Class clsRecruitReportList
    Private mcolRecruitReport As New Collection

    Default Public ReadOnly Property Item(Index) As clsRecruitReport
        Get
        On Error GoTo Err_Renamed
        Item = mcolRecruitReport.Item(Index)
Exit_Err:
        Exit Property
Err_Renamed:
        Item = Nothing
        GoTo Exit_Err
        End Get
    End Property

    Public Sub Add(oRecruitReport As clsRecruitReport)
        ' A second report with the same ReportID makes Collection.Add raise.
        mcolRecruitReport.Add(oRecruitReport, oRecruitReport.ReportID)
    End Sub

    Public Function Count() As Integer
        Count = mcolRecruitReport.Count()
    End Function

    Public Sub Delete(Index)
        ' Delete has no error trap, so a missing key or out-of-range position raises to the
        ' caller.
        mcolRecruitReport.Remove(Index)
    End Sub
End Class
