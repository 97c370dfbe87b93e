' Keeps a rolling play-by-play list of at most 20 entries, newest first, in parallel arrays shared
' across calls, and rebuilds the whole gamecast table from them each time a play arrives.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    '********************************************************************************
    '*
    '* Game Screen Handlers
    '*
    '********************************************************************************


    '********************************************************************************
    '*
    '* Gamecast Screen
    '*
    '********************************************************************************

    Private Sub DisplayGC(ByVal sTime As String, ByVal sTeam As String, ByVal sPlay As String, ByVal sScore As String)
        Dim i As Integer
        Dim sHTML As String

        GCcount += 1

        ' The count grows once per call but stops at 20, so when the list is full the entry in
        ' slot 20 is simply overwritten by the shift below.
        If GCcount > 20 Then GCcount = 20

        If GCcount >= 2 Then
            ' Shifting from the bottom up copies each slot before it is overwritten; with a count
            ' of 3, slot 3 takes slot 2, then slot 2 takes slot 1.
            For i = GCcount To 2 Step -1
                GCtime(i) = GCtime(i - 1)
                GCteam(i) = GCteam(i - 1)
                GCplay(i) = GCplay(i - 1)
                GCscore(i) = GCscore(i - 1)
            Next
        End If

        ' Slot 1 always holds the newest play, and slot 0 is never used.
        GCtime(1) = sTime
        GCteam(1) = sTeam
        GCplay(1) = sPlay
        GCscore(1) = sScore

        sHTML = "<thead><tr><th>Time</th><th>Team</th><th>Play</th><th>Score</th></tr></thead>"

        sHTML = sHTML & "<tbody>"
        ' Rows are written in slot order, so the newest play appears at the top of the table.
        For i = 1 To GCcount
            sHTML = sHTML & "<tr><td>" & GCtime(i) & "</td><td>" & GCteam(i) & "</td><td style='width:260px'>" & GCplay(i) & "</td><td>" & GCscore(i) & "</td></tr>"
        Next
        sHTML = sHTML & "</tbody>"
        g_webUI.html("#gamecastgrid", sHTML, False)
    End Sub

End Class
