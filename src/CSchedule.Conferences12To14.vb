' Builds the conference games for 12-, 13- and 14-team conferences from fixed templates read from
' the Sched12g, Sched13a to Sched13c and Sched14a to Sched14d tables. Each Setup routine collects
' the conference's team IDs from TeamList and shuffles them into template slots 1 to N. It then
' turns each template row's slot numbers, week and game number into a clsSchedule game placed on
' an absolute day. Games are appended to ScheduleList by day and numbered from the class-level
' iTotalCount, so numbering runs on across every conference set up and depends on the order of
' calls. Each call overwrites the class-level list lst.
Option Strict Off
Option Explicit On
Partial Public Class CSchedule
    ''' <summary>
    ''' Schedules a 12-team conference from the Sched12g template with up to three games a week, and
    ''' swaps home and away by season parity. It expects exactly 12 teams whose ConferenceID equals
    ''' iConf.
    ''' </summary>
    Private Sub Setup12g(ByVal iConf As Integer)
        Dim iTeams(12) As Integer
        Dim teamID(12) As Integer
        Dim i, j, cnt, iRandom As Integer
        Dim iD(3) As Integer
        Dim found As Boolean
        Dim game As clsSchedule
        Dim iDay As Integer

        'get all the teams
        cnt = 0
        ' Collects IDs in TeamList order into teamID(1..cnt), leaving index 0 unused. A thirteenth
        ' match would index past the array and throw, and with fewer than 12 matches the remaining
        ' slots stay 0.
        For i = 1 To TeamList.Count
            If (TeamList(i).ConferenceID = iConf) Then
                cnt = cnt + 1
                teamID(cnt) = TeamList(i).TeamID
            End If
        Next i

        ' Rejection-sampling shuffle: iTeams starts all zero, and a draw is kept only if no slot
        ' holds it yet, so afterwards iTeams(1..12) is a permutation of 1..12. Each Do loop
        ' repeats until an unused value comes up, so the later slots take more draws.
        For i = 1 To 12
            'create a random schedule for the conf. teams
            found = False
            Do While found = False
                found = True
                iRandom = RandomRange(1, 12)
                For j = 1 To 12
                    If iTeams(j) = iRandom Then
                        found = False
                    End If
                Next j
                If found = True Then
                    iTeams(i) = iRandom
                End If
            Loop
        Next i

        'swap in the proper team id's
        For i = 1 To 12
            ' Turns each shuffled slot number into a real team ID, so if iTeams(1) is 5 it becomes
            ' the ID of the fifth team collected above.
            iTeams(i) = teamID(iTeams(i))
        Next i

        ' Day offsets for game numbers 1, 2 and 3 in week 1; each later week adds 7.
        iD(1) = 44
        iD(2) = 47
        iD(3) = 49

        ' lst is a class-level field replaced here, and the rows are handled in whatever order the
        ' query returns them.
        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched12g")
        For Each row As Dictionary(Of String, Object) In lst
            game = New clsSchedule
            ' Option Strict Off lets these Object fields be compared and used in arithmetic and as
            ' indexes without casts. For example, WeekNumber 3 with GameNumber 2 gives (3-1)*7+47
            ' = 61.
            If row("GameNumber") = 1 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(1)
            ElseIf row("GameNumber") = 2 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(2)
            ElseIf row("GameNumber") = 3 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(3)
            End If

            With game
                .GameDate = iDay
                .HomeSeed = 0
                .Locked = True
                .Tournament = False
                .VisitorSeed = 0
                ' iTotalCount is shared by the class, so GameNo keeps rising across all
                ' conferences scheduled through it.
                iTotalCount = iTotalCount + 1
                .GameNo = iTotalCount

                ' An odd SeasonID keeps the template's Home and Away as stored, and an even one
                ' swaps them, so consecutive SeasonIDs give each template pairing opposite home
                ' sides.
                If League.SeasonID Mod 2 > 0 Then
                    .Home = iTeams(row("Home"))
                    .Visitor = iTeams(row("Away"))
                Else
                    .Home = iTeams(row("Away"))
                    .Visitor = iTeams(row("Home"))
                End If
            End With
            ' ScheduleList must already hold a list at index iDay, and the game is appended
            ' alongside any games already on that day.
            ScheduleList(iDay).Add(game)
        Next
    End Sub
    ''' <summary>
    ''' Schedules a 13-team conference from the two-games-a-week Sched13a template. Unlike Setup12g
    ''' it keeps Home and Away as stored every season, and its game days depend on iDaySetup(iConf).
    ''' </summary>
    Private Sub Setup13a(ByVal iConf As Integer)
        Dim iTeams(13) As Integer
        Dim teamID(13) As Integer
        Dim i, j, cnt, iRandom As Integer
        Dim iD(2) As Integer
        Dim found As Boolean
        Dim game As clsSchedule
        Dim iDay As Integer

        'get all the teams
        cnt = 0
        ' Same collection as in Setup12g, sized for 13 teams in the conference.
        For i = 1 To TeamList.Count
            If (TeamList(i).ConferenceID = iConf) Then
                cnt = cnt + 1
                teamID(cnt) = TeamList(i).TeamID
            End If
        Next i

        ' Draws until unused to build a random ordering of slots 1..13.
        For i = 1 To 13
            'create a random schedule for the conf. teams
            found = False
            Do While found = False
                found = True
                iRandom = RandomRange(1, 13)
                For j = 1 To 13
                    If iTeams(j) = iRandom Then
                        found = False
                    End If
                Next j
                If found = True Then
                    iTeams(i) = iRandom
                End If
            Loop
        Next i

        'swap in the proper team id's
        For i = 1 To 13
            iTeams(i) = teamID(iTeams(i))
        Next i

        ' Each setting moves both offsets one day later: 1 gives 44/47, 2 gives 45/48 and 3 gives
        ' 46/49. Any other value leaves both at 0, so games would land on day (week-1)*7.
        If iDaySetup(iConf) = 1 Then
            iD(1) = 44
            iD(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iD(1) = 45
            iD(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iD(1) = 46
            iD(2) = 49
        End If

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched13a")
        For Each row As Dictionary(Of String, Object) In lst
            game = New clsSchedule
            If row("GameNumber") = 1 Then
                ' Example: with setting 2, week 4, game 1 lands on (4-1)*7+45 = 66.
                iDay = (row("WeekNumber") - 1) * 7 + iD(1)
            ElseIf row("GameNumber") = 2 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(2)
            End If

            With game
                .GameDate = iDay
                ' Template slot numbers index the shuffled IDs directly, with no SeasonID-based
                ' swap.
                .Home = iTeams(row("Home"))
                .HomeSeed = 0
                .Locked = True
                .Tournament = False
                .Visitor = iTeams(row("Away"))
                .VisitorSeed = 0
                iTotalCount = iTotalCount + 1
                .GameNo = iTotalCount
            End With
            ScheduleList(iDay).Add(game)
        Next
    End Sub
    ''' <summary>
    ''' Schedules a 13-team conference from the three-games-a-week Sched13b template, using fixed
    ''' offsets 44, 47 and 49 and no seasonal home/away swap.
    ''' </summary>
    Private Sub Setup13b(ByVal iConf As Integer)
        Dim iTeams(13) As Integer
        Dim teamID(13) As Integer
        Dim i, j, cnt, iRandom As Integer
        Dim iD(3) As Integer
        Dim found As Boolean
        Dim game As clsSchedule
        Dim iDay As Integer

        'get all the teams
        cnt = 0
        For i = 1 To TeamList.Count
            If (TeamList(i).ConferenceID = iConf) Then
                cnt = cnt + 1
                teamID(cnt) = TeamList(i).TeamID
            End If
        Next i

        ' Random permutation of 1..13 into iTeams, kept only for values not yet placed.
        For i = 1 To 13
            'create a random schedule for the conf. teams
            found = False
            Do While found = False
                found = True
                iRandom = RandomRange(1, 13)
                For j = 1 To 13
                    If iTeams(j) = iRandom Then
                        found = False
                    End If
                Next j
                If found = True Then
                    iTeams(i) = iRandom
                End If
            Loop
        Next i

        'swap in the proper team id's
        For i = 1 To 13
            iTeams(i) = teamID(iTeams(i))
        Next i

        ' Fixed offsets, so iDaySetup has no effect on this template.
        iD(1) = 44
        iD(2) = 47
        iD(3) = 49

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched13b")
        For Each row As Dictionary(Of String, Object) In lst
            game = New clsSchedule
            If row("GameNumber") = 1 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(1)
            ElseIf row("GameNumber") = 2 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(2)
            ElseIf row("GameNumber") = 3 Then
                ' Week 2, game 3 here falls on 7+49 = 56.
                iDay = (row("WeekNumber") - 1) * 7 + iD(3)
            End If

            With game
                .GameDate = iDay
                .Home = iTeams(row("Home"))
                .HomeSeed = 0
                .Locked = True
                .Tournament = False
                .Visitor = iTeams(row("Away"))
                .VisitorSeed = 0
                iTotalCount = iTotalCount + 1
                .GameNo = iTotalCount
            End With
            ScheduleList(iDay).Add(game)
        Next
    End Sub
    ''' <summary>
    ''' Schedules a 13-team conference from the three-games-a-week Sched13c template, with game days
    ''' spaced two apart and no seasonal swap.
    ''' </summary>
    Private Sub Setup13c(ByVal iConf As Integer)
        Dim iTeams(13) As Integer
        Dim teamID(13) As Integer
        Dim i, j, cnt, iRandom As Integer
        Dim iD(3) As Integer
        Dim found As Boolean
        Dim game As clsSchedule
        Dim iDay As Integer

        'get all the teams
        cnt = 0
        For i = 1 To TeamList.Count
            If (TeamList(i).ConferenceID = iConf) Then
                cnt = cnt + 1
                teamID(cnt) = TeamList(i).TeamID
            End If
        Next i

        ' Same draw-and-reject shuffle over slots 1..13.
        For i = 1 To 13
            'create a random schedule for the conf. teams
            found = False
            Do While found = False
                found = True
                iRandom = RandomRange(1, 13)
                For j = 1 To 13
                    If iTeams(j) = iRandom Then
                        found = False
                    End If
                Next j
                If found = True Then
                    iTeams(i) = iRandom
                End If
            Loop
        Next i

        'swap in the proper team id's
        For i = 1 To 13
            iTeams(i) = teamID(iTeams(i))
        Next i

        ' Offsets 44, 46 and 48; for example, week 2, game 3 lands on 7+48 = 55.
        iD(1) = 44
        iD(2) = 46
        iD(3) = 48

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched13c")
        For Each row As Dictionary(Of String, Object) In lst
            game = New clsSchedule
            If row("GameNumber") = 1 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(1)
            ElseIf row("GameNumber") = 2 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(2)
            ElseIf row("GameNumber") = 3 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(3)
            End If

            With game
                .GameDate = iDay
                .Home = iTeams(row("Home"))
                .HomeSeed = 0
                .Locked = True
                .Tournament = False
                .Visitor = iTeams(row("Away"))
                .VisitorSeed = 0
                iTotalCount = iTotalCount + 1
                .GameNo = iTotalCount
            End With
            ScheduleList(iDay).Add(game)
        Next
    End Sub
    ''' <summary>
    ''' Schedules a 14-team conference from the two-games-a-week Sched14a template, combining the
    ''' iDaySetup offsets with the odd/even SeasonID home swap.
    ''' </summary>
    Private Sub Setup14a(ByVal iConf As Integer)
        Dim iTeams(14) As Integer
        Dim teamID(14) As Integer
        Dim i, j, cnt, iRandom As Integer
        Dim iD(2) As Integer
        Dim found As Boolean
        Dim game As clsSchedule
        Dim iDay As Integer

        'get all the teams
        cnt = 0
        ' More than 14 matching teams would overflow teamID(14).
        For i = 1 To TeamList.Count
            If (TeamList(i).ConferenceID = iConf) Then
                cnt = cnt + 1
                teamID(cnt) = TeamList(i).TeamID
            End If
        Next i

        ' Shuffles slots 1..14; every value is placed exactly once before the loop ends.
        For i = 1 To 14
            'create a random schedule for the conf. teams
            found = False
            Do While found = False
                found = True
                iRandom = RandomRange(1, 14)
                For j = 1 To 14
                    If iTeams(j) = iRandom Then
                        found = False
                    End If
                Next j
                If found = True Then
                    iTeams(i) = iRandom
                End If
            Loop
        Next i

        'swap in the proper team id's
        For i = 1 To 14
            iTeams(i) = teamID(iTeams(i))
        Next i

        ' Same one-day shift per setting as in Setup13a; a setting outside 1 to 3 leaves both
        ' offsets 0.
        If iDaySetup(iConf) = 1 Then
            iD(1) = 44
            iD(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iD(1) = 45
            iD(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iD(1) = 46
            iD(2) = 49
        End If

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched14a")
        For Each row As Dictionary(Of String, Object) In lst
            game = New clsSchedule
            If row("GameNumber") = 1 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(1)
            ElseIf row("GameNumber") = 2 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(2)
            End If

            With game
                .GameDate = iDay
                .HomeSeed = 0
                .Locked = True
                .Tournament = False
                .VisitorSeed = 0
                iTotalCount = iTotalCount + 1
                .GameNo = iTotalCount

                ' Even seasons reverse the template's home and away sides.
                If League.SeasonID Mod 2 > 0 Then
                    .Home = iTeams(row("Home"))
                    .Visitor = iTeams(row("Away"))
                Else
                    .Home = iTeams(row("Away"))
                    .Visitor = iTeams(row("Home"))
                End If
            End With
            ScheduleList(iDay).Add(game)
        Next
    End Sub
    ''' <summary>
    ''' Identical in steps to Setup14a; only the template table, Sched14b, differs, so the same
    ''' offsets and seasonal swap apply to a different pairing layout.
    ''' </summary>
    Private Sub Setup14b(ByVal iConf As Integer)
        Dim iTeams(14) As Integer
        Dim teamID(14) As Integer
        Dim i, j, cnt, iRandom As Integer
        Dim iD(2) As Integer
        Dim found As Boolean
        Dim game As clsSchedule
        Dim iDay As Integer

        'get all the teams
        cnt = 0
        For i = 1 To TeamList.Count
            If (TeamList(i).ConferenceID = iConf) Then
                cnt = cnt + 1
                teamID(cnt) = TeamList(i).TeamID
            End If
        Next i

        ' Random slot order for the 14 teams, built by redrawing duplicates.
        For i = 1 To 14
            'create a random schedule for the conf. teams
            found = False
            Do While found = False
                found = True
                iRandom = RandomRange(1, 14)
                For j = 1 To 14
                    If iTeams(j) = iRandom Then
                        found = False
                    End If
                Next j
                If found = True Then
                    iTeams(i) = iRandom
                End If
            Loop
        Next i

        'swap in the proper team id's
        For i = 1 To 14
            iTeams(i) = teamID(iTeams(i))
        Next i

        ' Setting 3 with week 5, game 2 gives (5-1)*7+49 = 77.
        If iDaySetup(iConf) = 1 Then
            iD(1) = 44
            iD(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iD(1) = 45
            iD(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iD(1) = 46
            iD(2) = 49
        End If

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched14b")
        For Each row As Dictionary(Of String, Object) In lst
            game = New clsSchedule
            If row("GameNumber") = 1 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(1)
            ElseIf row("GameNumber") = 2 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(2)
            End If

            With game
                .GameDate = iDay
                .HomeSeed = 0
                .Locked = True
                .Tournament = False
                .VisitorSeed = 0
                iTotalCount = iTotalCount + 1
                .GameNo = iTotalCount

                ' Parity of SeasonID decides which template column supplies the home team.
                If League.SeasonID Mod 2 > 0 Then
                    .Home = iTeams(row("Home"))
                    .Visitor = iTeams(row("Away"))
                Else
                    .Home = iTeams(row("Away"))
                    .Visitor = iTeams(row("Home"))
                End If
            End With
            ScheduleList(iDay).Add(game)
        Next
    End Sub
    ''' <summary>
    ''' Schedules a 14-team conference from the three-games-a-week Sched14c template, with fixed
    ''' offsets 44, 46 and 48 and the seasonal home swap.
    ''' </summary>
    Private Sub Setup14c(ByVal iConf As Integer)
        Dim iTeams(14) As Integer
        Dim teamID(14) As Integer
        Dim i, j, cnt, iRandom As Integer
        Dim iD(3) As Integer
        Dim found As Boolean
        Dim game As clsSchedule
        Dim iDay As Integer

        'get all the teams
        cnt = 0
        For i = 1 To TeamList.Count
            If (TeamList(i).ConferenceID = iConf) Then
                cnt = cnt + 1
                teamID(cnt) = TeamList(i).TeamID
            End If
        Next i

        ' Builds the permutation of 1..14 used to map template slots to teams.
        For i = 1 To 14
            'create a random schedule for the conf. teams
            found = False
            Do While found = False
                found = True
                iRandom = RandomRange(1, 14)
                For j = 1 To 14
                    If iTeams(j) = iRandom Then
                        found = False
                    End If
                Next j
                If found = True Then
                    iTeams(i) = iRandom
                End If
            Loop
        Next i

        'swap in the proper team id's
        For i = 1 To 14
            iTeams(i) = teamID(iTeams(i))
        Next i

        ' Two-day spacing, independent of iDaySetup.
        iD(1) = 44
        iD(2) = 46
        iD(3) = 48

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched14c")
        For Each row As Dictionary(Of String, Object) In lst
            game = New clsSchedule
            If row("GameNumber") = 1 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(1)
            ElseIf row("GameNumber") = 2 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(2)
            ElseIf row("GameNumber") = 3 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(3)
            End If

            With game
                .GameDate = iDay
                .HomeSeed = 0
                .Locked = True
                .Tournament = False
                .VisitorSeed = 0
                iTotalCount = iTotalCount + 1
                .GameNo = iTotalCount

                ' Odd seasons use the stored sides and even seasons swap them.
                If League.SeasonID Mod 2 > 0 Then
                    .Home = iTeams(row("Home"))
                    .Visitor = iTeams(row("Away"))
                Else
                    .Home = iTeams(row("Away"))
                    .Visitor = iTeams(row("Home"))
                End If
            End With
            ScheduleList(iDay).Add(game)
        Next
    End Sub
    ''' <summary>
    ''' Schedules a two-division 14-team conference from the Sched14d template. It keeps each
    ''' division's teams in their own half of the slots so that template slot numbers map to
    ''' divisions.
    ''' </summary>
    Private Sub Setup14d(ByVal iConf As Integer)
        Dim iTeams(14) As Integer
        Dim teamID(14) As Integer
        Dim i, j, cnt, iRandom As Integer
        Dim iD(2) As Integer
        Dim found As Boolean
        Dim game As clsSchedule
        Dim iDay As Integer

        'get all the teams
        cnt = 0
        For i = 1 To TeamList.Count
            ' Division 1 teams fill teamID from 1 and division 2 teams continue after them. Slots
            ' 1 to 7 and 8 to 14 line up with the divisions only when each division has exactly
            ' seven teams.
            If (TeamList(i).ConferenceID = iConf And TeamList(i).DivisionID = 1) Then
                cnt = cnt + 1
                teamID(cnt) = TeamList(i).TeamID
            End If
        Next i
        For i = 1 To TeamList.Count
            If (TeamList(i).ConferenceID = iConf And TeamList(i).DivisionID = 2) Then
                cnt = cnt + 1
                teamID(cnt) = TeamList(i).TeamID
            End If
        Next i

        ' Shuffles within the first half only, so template numbers 1 to 7 always resolve to
        ' division 1 teams.
        For i = 1 To 7
            'create a random schedule for the conf. teams
            found = False
            Do While found = False
                found = True
                iRandom = RandomRange(1, 7)
                For j = 1 To 7
                    If iTeams(j) = iRandom Then
                        found = False
                    End If
                Next j
                If found = True Then
                    iTeams(i) = iRandom
                End If
            Loop
        Next i

        ' The second half draws from 8..14 and checks only slots 8 to 14. That is enough, because
        ' slots 1 to 7 can only hold 1..7.
        For i = 8 To 14
            'create a random schedule for the conf. teams
            found = False
            Do While found = False
                found = True
                iRandom = RandomRange(8, 14)
                For j = 8 To 14
                    If iTeams(j) = iRandom Then
                        found = False
                    End If
                Next j
                If found = True Then
                    iTeams(i) = iRandom
                End If
            Loop
        Next i

        'swap in the proper team id's
        For i = 1 To 14
            ' Slot k now maps to a team in division 1 when k is 7 or less, otherwise to a team in
            ' division 2.
            iTeams(i) = teamID(iTeams(i))
        Next i

        ' Offsets follow iDaySetup exactly as in Setup14a.
        If iDaySetup(iConf) = 1 Then
            iD(1) = 44
            iD(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iD(1) = 45
            iD(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iD(1) = 46
            iD(2) = 49
        End If

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched14d")
        For Each row As Dictionary(Of String, Object) In lst
            game = New clsSchedule
            If row("GameNumber") = 1 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(1)
            ElseIf row("GameNumber") = 2 Then
                iDay = (row("WeekNumber") - 1) * 7 + iD(2)
            End If

            With game
                .GameDate = iDay
                .HomeSeed = 0
                .Locked = True
                .Tournament = False
                .VisitorSeed = 0
                iTotalCount = iTotalCount + 1
                .GameNo = iTotalCount

                ' The same SeasonID parity swap as the other 14-team templates.
                If League.SeasonID Mod 2 > 0 Then
                    .Home = iTeams(row("Home"))
                    .Visitor = iTeams(row("Away"))
                Else
                    .Home = iTeams(row("Away"))
                    .Visitor = iTeams(row("Home"))
                End If
            End With
            ' Appends to the day's list, which must already exist for every day the template
            ' reaches.
            ScheduleList(iDay).Add(game)
        Next
    End Sub
End Class
