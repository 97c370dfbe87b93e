' Keeps the latest 20 gamecast entries, newest first, in four parallel arrays indexed from 1, and
' rebuilds the whole table markup for "#gamecastgrid" on each new entry.
Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

#Region "Gamecast"

    Private Sub DisplayGC(sTime As String, sTeam As String, sPlay As String, sScore As String)
        Dim i As Integer

        ' The count stops at 20, so once the arrays are full the shift below drops the entry in
        ' slot 20.
        GCcount = GCcount + 1
        If GCcount > 20 Then GCcount = 20

        If GCcount >= 2 Then
            ' Copying from the top down keeps every older entry intact; with GCcount 3, slot 3
            ' takes 2, then 2 takes 1.
            For i = GCcount To 2 Step -1
                GCtime(i) = GCtime(i - 1)
                GCteam(i) = GCteam(i - 1)
                GCplay(i) = GCplay(i - 1)
                GCscore(i) = GCscore(i - 1)
            Next
        End If

        GCtime(1) = sTime
        GCteam(1) = sTeam
        GCplay(1) = sPlay
        GCscore(1) = sScore

        Dim tmps As String = "<thead><tr><th>Time</th><th>Team</th><th>Play</th><th>Score</th></tr></thead>"
        tmps = tmps & "<tbody>"
        For i = 1 To GCcount
            tmps = tmps & "<tr>" &
                   "<td>" & GCtime(i) & "</td>" &
                   "<td>" & GCteam(i) & "</td>" &
                   "<td style='width:260px'>" & GCplay(i) & "</td>" &
                   "<td>" & GCscore(i) & "</td>" &
                   "</tr>"
        Next
        tmps = tmps & "</tbody>"

        g_webUI.html("#gamecastgrid", If(tmps, ""), False)
    End Sub
#End Region

End Class
