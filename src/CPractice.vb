Public Class CPractice

    ''' <summary>
    ''' Runs one week of practice for every team. Each team's practice plan gives minutes (out of 100)
    ''' to sets: PracticeSet 1 to 10 are the offensive sets and 11 to 20 the defensive sets, the same
    ''' mapping create3.SetupTeams uses (defensive set n is practice slot n + 10). Every rostered player
    ''' gains awareness in each practiced set: a roll from 0 to (minutes × head coach skill / 100 + IQ
    ''' modifier) / 5, using the head coach's offensive or defensive skill and the +2 to -5 basketball
    ''' IQ modifier from create3.GetPlayIQ, as in SetupTeams. A set with no minutes gains nothing, and
    ''' awareness is capped at 100 after the write. Preseason practice weeks (days up to 190, from
    ''' AdvanceClick) then run the week's recruiting, which also moves the date 7 days. In season
    ''' WeeklyActivity runs recruiting itself, so nothing else happens here.
    ''' </summary>
    Public Sub InitializePractice()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim intPlayIQ As Integer
        Dim objplayer As clsPlayer
        Dim CR As New CRecruiting

        For j = 1 To TeamList.Count
            For i = 1 To TeamList.Item(j).NumPlayers
                objplayer = PlayerList.Item(TeamList.Item(j).GetCurrentPlayers(i))
                intPlayIQ = create3.GetPlayIQ(objplayer)

                ' RandomRange collapses a negative upper bound to 0, so practice never lowers
                ' awareness.
                For k = 1 To 10
                    objplayer.SetOffenseAware(objplayer.GetOffenseAware(k) + RandomRange(0, Int((TeamList.Item(j).GetPracticeSet(k) * CoachList.Item(TeamList.Item(j).GetCoachID(1)).GetOffSkill(1) / 100 + intPlayIQ) / 5)), k)
                    If objplayer.GetOffenseAware(k) > 100 Then objplayer.SetOffenseAware(100, k)
                    objplayer.SetDefenseAware(objplayer.GetDefenseAware(k) + RandomRange(0, Int((TeamList.Item(j).GetPracticeSet(k + 10) * CoachList.Item(TeamList.Item(j).GetCoachID(1)).GetDefSkill(1) / 100 + intPlayIQ) / 5)), k)
                    If objplayer.GetDefenseAware(k) > 100 Then objplayer.SetDefenseAware(100, k)
                Next k
                objplayer = Nothing
            Next i
        Next j

        'recruiting goes on during the preseason practice weeks
        If League.GameDate <= 190 Then
            CR.InitializeRecruiting(True)
        End If
    End Sub

End Class
