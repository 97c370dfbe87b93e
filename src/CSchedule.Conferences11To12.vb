' Builds conference game lists for conferences of 11 or 12 teams from stored template tables whose
' rows use slot numbers in place of teams. Each method gathers the conference's team IDs from
' TeamList and assigns them to slots, either by a random permutation or by a fixed one. It turns
' each template row's WeekNumber and GameNumber into a day index and appends a clsSchedule to that
' day's list in ScheduleList. Every method advances the shared iTotalCount, so the order of calls
' decides game numbers. ScheduleList must already hold a list for every day a template can reach.
Partial Public Class CSchedule

    Private Sub Setup11c(ByVal iConf As Integer)
        ' x maps a template slot number (1 to 11, index 0 unused) to a position and later to a
        ' team ID. It starts all zero, and the draw loop below relies on that.
        Dim x(11) As Integer
        Dim ActualTeamID(11) As Integer
        Dim z As Integer
        Dim found As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim iTeamCount As Integer
        Dim iWeekday(2) As Integer

        Dim cSched As clsSchedule
        Dim iDay As Integer

        'put teams in array
        iTeamCount = 0
        ' Team IDs are gathered in TeamList order. The template expects exactly 11 teams: a
        ' twelfth team overruns ActualTeamID and throws, and fewer teams leave zero entries that
        ' end up as team ID 0 in games.
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf Then
                iTeamCount = iTeamCount + 1
                ActualTeamID(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' Builds a random permutation of 1 to 11 by redrawing until the value is unused. Empty
        ' slots are still zero and z is at least 1, so only values already placed force a redraw.
        ' The loop ends only if RandomRange(1, 11) can return every value from 1 to 11.
        For i = 1 To 11
            found = False
            Do While found = False
                found = True
                z = RandomRange(1, 11)
                For j = 1 To 11
                    If x(j) = z Then found = False
                Next j
                If found = True Then
                    x(i) = z
                End If
            Loop
        Next i

        ' Replaces each position with a real team ID. For example, if x(3) = 7, x(3) becomes the
        ' seventh conference team found. After this, template slot numbers index x directly.
        For i = 1 To 11
            x(i) = ActualTeamID(x(i))
        Next i

        ' iDaySetup picks a pair of day offsets three apart, and setups 2 and 3 shift both offsets
        ' by one or two days. Any other value leaves both at zero, so the day becomes just
        ' (WeekNumber - 1) * 7.
        If iDaySetup(iConf) = 1 Then
            iWeekday(1) = 44
            iWeekday(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iWeekday(1) = 45
            iWeekday(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iWeekday(1) = 46
            iWeekday(2) = 49
        End If

        ' lst is not declared in this method, so the row list lives outside it and each call
        ' replaces it. Rows supply WeekNumber, GameNumber, Home and Away.
        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched11c")

        'point to schedule list using teamid
        For Each dr In lst
            cSched = New clsSchedule
            If dr("GameNumber") = 1 Then
                ' Worked example: WeekNumber 3, GameNumber 1, iDaySetup 2 gives (3 - 1) * 7 + 45 =
                ' 59. A GameNumber other than 1 or 2 leaves iDay at the previous row's value, or 0
                ' on the first row.
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(1)
            ElseIf dr("GameNumber") = 2 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(2)
            End If

            cSched.GameDate = iDay
            ' Home and Away hold slot numbers, so they must lie in 1 to 11. A value outside that
            ' range throws, and 0 yields an unassigned entry.
            cSched.Home = x(dr("Home"))
            cSched.HomeSeed = 0
            cSched.Locked = True
            cSched.Tournament = False
            cSched.Visitor = x(dr("Away"))
            cSched.VisitorSeed = 0

            ' iTotalCount is shared with the other setup calls, so GameNo continues from games
            ' added earlier rather than starting at 1.
            iTotalCount = iTotalCount + 1
            cSched.GameNo = iTotalCount
            ' The game goes into the list for its day index. ScheduleList(iDay) must already exist
            ' for every day the template can produce.
            ScheduleList(iDay).Add(cSched)
        Next dr
    End Sub

    ''' <summary>
    ''' Works like Setup11c but with three games per week at fixed offsets. It ignores iDaySetup and
    ''' reads the Sched11d template.
    ''' </summary>
    Private Sub Setup11d(ByVal iConf As Integer)
        Dim x(11) As Integer
        Dim ActualTeamID(11) As Integer
        Dim z As Integer
        Dim found As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim iTeamCount As Integer
        Dim iWeekday(3) As Integer

        Dim cSched As clsSchedule
        Dim iDay As Integer

        'put teams in array
        iTeamCount = 0
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf Then
                iTeamCount = iTeamCount + 1
                ActualTeamID(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' Uses the same random permutation of slots 1 to 11 as Setup11c, with the same reliance on
        ' zero-filled x.
        For i = 1 To 11
            found = False
            Do While found = False
                found = True
                z = RandomRange(1, 11)
                For j = 1 To 11
                    If x(j) = z Then found = False
                Next j
                If found = True Then
                    x(i) = z
                End If
            Loop
        Next i

        For i = 1 To 11
            x(i) = ActualTeamID(x(i))
        Next i

        ' The three offsets are two days apart. For example, WeekNumber 2 and GameNumber 3 give 7
        ' + 48 = 55.
        iWeekday(1) = 44
        iWeekday(2) = 46
        iWeekday(3) = 48

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched11d")

        'point to schedule list using teamid
        For Each dr In lst
            cSched = New clsSchedule
            ' A GameNumber outside 1 to 3 keeps the previous row's iDay.
            If dr("GameNumber") = 1 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(1)
            ElseIf dr("GameNumber") = 2 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(2)
            ElseIf dr("GameNumber") = 3 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(3)
            End If

            cSched.GameDate = iDay
            cSched.Home = x(dr("Home"))
            cSched.HomeSeed = 0
            cSched.Locked = True
            cSched.Tournament = False
            cSched.Visitor = x(dr("Away"))
            cSched.VisitorSeed = 0

            ' Game numbers continue the shared counter across every setup call.
            iTotalCount = iTotalCount + 1
            cSched.GameNo = iTotalCount
            ScheduleList(iDay).Add(cSched)
        Next dr
    End Sub

    ''' <summary>
    ''' Uses a fixed slot order instead of a random one, so the same TeamList order gives the same
    ''' pairings every season. Only home and away are flipped by season parity.
    ''' </summary>
    Private Sub Setup12a(ByVal iConf As Integer)
        Dim x(12) As Integer
        Dim ActualTeamID(12) As Integer
        Dim i As Integer
        Dim iTeamCount As Integer
        Dim iWeekday(2) As Integer

        Dim cSched As clsSchedule
        Dim iDay As Integer
        'put teams in array
        iTeamCount = 0
        ' Expects exactly 12 conference teams. More overruns ActualTeamID, and fewer leave zero
        ' team IDs in the slots.
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf Then
                iTeamCount = iTeamCount + 1
                ActualTeamID(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' Fixed permutation: each index 1 to 12 of ActualTeamID is used once, so every team gets
        ' exactly one slot. For example, slot 2 takes the twelfth team found and slot 10 the
        ' second.
        x(1) = ActualTeamID(1)
        x(2) = ActualTeamID(12)
        x(3) = ActualTeamID(6)
        x(4) = ActualTeamID(7)
        x(5) = ActualTeamID(4)
        x(6) = ActualTeamID(11)
        x(7) = ActualTeamID(8)
        x(8) = ActualTeamID(3)
        x(9) = ActualTeamID(5)
        x(10) = ActualTeamID(2)
        x(11) = ActualTeamID(9)
        x(12) = ActualTeamID(10)

        ' Same three offset pairs as the 11-team setup. An unmatched iDaySetup leaves the offsets
        ' at zero.
        If iDaySetup(iConf) = 1 Then
            iWeekday(1) = 44
            iWeekday(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iWeekday(1) = 45
            iWeekday(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iWeekday(1) = 46
            iWeekday(2) = 49
        End If

        ' Rows are read from the Sched12a template into the shared lst.
        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched12a")

        'point to schedule list using teamid
        For Each dr In lst
            cSched = New clsSchedule
            If dr("GameNumber") = 1 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(1)
            ElseIf dr("GameNumber") = 2 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(2)
            End If
            cSched.GameDate = iDay
            cSched.HomeSeed = 0
            cSched.Locked = True
            cSched.Tournament = False
            cSched.VisitorSeed = 0

            iTotalCount = iTotalCount + 1
            cSched.GameNo = iTotalCount
            ' On an odd SeasonID the template's home and away are kept, and on an even one they
            ' are swapped. For example, a row with Home 3 and Away 8 has x(3) hosting in season 5
            ' and x(8) hosting in season 6.
            If League.SeasonID Mod 2 > 0 Then
                cSched.Home = x(dr("Home"))
                cSched.Visitor = x(dr("Away"))
            Else
                cSched.Home = x(dr("Away"))
                cSched.Visitor = x(dr("Home"))
            End If
            ScheduleList(iDay).Add(cSched)
        Next dr
    End Sub

    ''' <summary>
    ''' Same as Setup12a except for the slot order and the Sched12b template.
    ''' </summary>
    Private Sub Setup12b(ByVal iConf As Integer)
        Dim x(12) As Integer
        Dim ActualTeamID(12) As Integer
        Dim i As Integer
        Dim iTeamCount As Integer
        Dim iWeekday(2) As Integer

        Dim cSched As clsSchedule
        Dim iDay As Integer
        'put teams in array
        iTeamCount = 0
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf Then
                iTeamCount = iTeamCount + 1
                ActualTeamID(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' Slot 1 keeps the first team found, slots 2 to 6 take teams 8 to 12, and slots 7 to 12
        ' take teams 2 to 7.
        x(1) = ActualTeamID(1)
        x(2) = ActualTeamID(8)
        x(3) = ActualTeamID(9)
        x(4) = ActualTeamID(10)
        x(5) = ActualTeamID(11)
        x(6) = ActualTeamID(12)
        x(7) = ActualTeamID(2)
        x(8) = ActualTeamID(3)
        x(9) = ActualTeamID(4)
        x(10) = ActualTeamID(5)
        x(11) = ActualTeamID(6)
        x(12) = ActualTeamID(7)

        If iDaySetup(iConf) = 1 Then
            iWeekday(1) = 44
            iWeekday(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iWeekday(1) = 45
            iWeekday(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iWeekday(1) = 46
            iWeekday(2) = 49
        End If

        ' Setup12e also reads this Sched12b template, but fills its slots randomly.
        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched12b")

        'point to schedule list using teamid
        For Each dr In lst
            cSched = New clsSchedule
            If dr("GameNumber") = 1 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(1)
            ElseIf dr("GameNumber") = 2 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(2)
            End If
            cSched.GameDate = iDay
            cSched.HomeSeed = 0
            cSched.Locked = True
            cSched.Tournament = False
            cSched.VisitorSeed = 0

            iTotalCount = iTotalCount + 1
            cSched.GameNo = iTotalCount
            ' Season parity decides whether the stored home team hosts, so home sites alternate
            ' from year to year.
            If League.SeasonID Mod 2 > 0 Then
                cSched.Home = x(dr("Home"))
                cSched.Visitor = x(dr("Away"))
            Else
                cSched.Home = x(dr("Away"))
                cSched.Visitor = x(dr("Home"))
            End If
            ScheduleList(iDay).Add(cSched)
        Next dr
    End Sub

    ''' <summary>
    ''' Same pattern as Setup12a, with its own slot order and the Sched12c template.
    ''' </summary>
    Private Sub Setup12c(ByVal iConf As Integer)
        Dim x(12) As Integer
        Dim ActualTeamID(12) As Integer
        Dim i As Integer
        Dim iTeamCount As Integer
        Dim iWeekday(2) As Integer

        Dim cSched As clsSchedule
        Dim iDay As Integer
        'put teams in array
        iTeamCount = 0
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf Then
                iTeamCount = iTeamCount + 1
                ActualTeamID(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' Slots 1 to 3, 11 and 12 keep teams in found order. The middle slots are reordered, for
        ' example slot 4 takes the fifth team and slot 7 the fourth.
        x(1) = ActualTeamID(1)
        x(2) = ActualTeamID(2)
        x(3) = ActualTeamID(3)
        x(4) = ActualTeamID(5)
        x(5) = ActualTeamID(8)
        x(6) = ActualTeamID(10)
        x(7) = ActualTeamID(4)
        x(8) = ActualTeamID(6)
        x(9) = ActualTeamID(7)
        x(10) = ActualTeamID(9)
        x(11) = ActualTeamID(11)
        x(12) = ActualTeamID(12)

        If iDaySetup(iConf) = 1 Then
            iWeekday(1) = 44
            iWeekday(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iWeekday(1) = 45
            iWeekday(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iWeekday(1) = 46
            iWeekday(2) = 49
        End If

        ' Rows come from the Sched12c template.
        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched12c")

        'point to schedule list using teamid
        For Each dr In lst
            cSched = New clsSchedule
            If dr("GameNumber") = 1 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(1)
            ElseIf dr("GameNumber") = 2 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(2)
            End If
            cSched.GameDate = iDay
            cSched.HomeSeed = 0
            cSched.Locked = True
            cSched.Tournament = False
            cSched.VisitorSeed = 0

            iTotalCount = iTotalCount + 1
            cSched.GameNo = iTotalCount
            ' Even seasons swap the stored home and away teams.
            If League.SeasonID Mod 2 > 0 Then
                cSched.Home = x(dr("Home"))
                cSched.Visitor = x(dr("Away"))
            Else
                cSched.Home = x(dr("Away"))
                cSched.Visitor = x(dr("Home"))
            End If
            ScheduleList(iDay).Add(cSched)
        Next dr
    End Sub

    ''' <summary>
    ''' Same pattern as Setup12a, with its own slot order and the Sched12d template.
    ''' </summary>
    Private Sub Setup12d(ByVal iConf As Integer)
        Dim x(12) As Integer
        Dim ActualTeamID(12) As Integer
        Dim i As Integer
        Dim iTeamCount As Integer
        Dim iWeekday(2) As Integer

        Dim cSched As clsSchedule
        Dim iDay As Integer
        'put teams in array
        iTeamCount = 0
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf Then
                iTeamCount = iTeamCount + 1
                ActualTeamID(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' Each ActualTeamID index appears once, so the mapping is a permutation. For example, slot
        ' 6 takes the twelfth team and slot 8 the second.
        x(1) = ActualTeamID(1)
        x(2) = ActualTeamID(3)
        x(3) = ActualTeamID(6)
        x(4) = ActualTeamID(7)
        x(5) = ActualTeamID(5)
        x(6) = ActualTeamID(12)
        x(7) = ActualTeamID(8)
        x(8) = ActualTeamID(2)
        x(9) = ActualTeamID(4)
        x(10) = ActualTeamID(11)
        x(11) = ActualTeamID(9)
        x(12) = ActualTeamID(10)

        If iDaySetup(iConf) = 1 Then
            iWeekday(1) = 44
            iWeekday(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iWeekday(1) = 45
            iWeekday(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iWeekday(1) = 46
            iWeekday(2) = 49
        End If

        ' Rows come from the Sched12d template.
        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched12d")

        'point to schedule list using teamid
        For Each dr In lst
            cSched = New clsSchedule
            If dr("GameNumber") = 1 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(1)
            ElseIf dr("GameNumber") = 2 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(2)
            End If
            cSched.GameDate = iDay
            cSched.HomeSeed = 0
            cSched.Locked = True
            cSched.Tournament = False
            cSched.VisitorSeed = 0

            iTotalCount = iTotalCount + 1
            cSched.GameNo = iTotalCount
            ' An odd SeasonID keeps the template orientation, and an even one reverses it.
            If League.SeasonID Mod 2 > 0 Then
                cSched.Home = x(dr("Home"))
                cSched.Visitor = x(dr("Away"))
            Else
                cSched.Home = x(dr("Away"))
                cSched.Visitor = x(dr("Home"))
            End If
            ScheduleList(iDay).Add(cSched)
        Next dr
    End Sub

    ''' <summary>
    ''' Places teams randomly but keeps divisions apart. Division 1 teams fill slots 1 to 6 and
    ''' division 2 teams fill slots 7 to 12 of the Sched12b template.
    ''' </summary>
    Private Sub Setup12e(ByVal iConf As Integer)
        Dim x(12) As Integer
        Dim ActualTeamID(12) As Integer
        Dim z As Integer
        Dim found As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim iTeamCount As Integer
        Dim iWeekday(2) As Integer

        Dim cSched As clsSchedule
        Dim iDay As Integer
        'put teams in array
        iTeamCount = 0
        ' Two passes put every division 1 team ahead of every division 2 team. With six teams in
        ' each division, ActualTeamID(1 to 6) is division 1. Any other split moves the boundary,
        ' and the halves below then mix divisions.
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf And TeamList(i).DivisionID = 1 Then
                iTeamCount = iTeamCount + 1
                ActualTeamID(iTeamCount) = TeamList(i).TeamID
            End If
        Next i
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf And TeamList(i).DivisionID = 2 Then
                iTeamCount = iTeamCount + 1
                ActualTeamID(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' Shuffles only slots 1 to 6. The check covers only j = 1 to 6 because slots 7 to 12 are
        ' still zero.
        For i = 1 To 6
            found = False
            Do While found = False
                found = True
                z = RandomRange(1, 6)
                For j = 1 To 6
                    If x(j) = z Then found = False
                Next j
                If found = True Then
                    x(i) = z
                End If
            Loop
        Next i

        ' The second half draws from 7 to 12 and checks only its own slots, since those values
        ' cannot clash with the 1 to 6 already placed.
        For i = 7 To 12
            found = False
            Do While found = False
                found = True
                z = RandomRange(7, 12)
                For j = 7 To 12
                    If x(j) = z Then found = False
                Next j
                If found = True Then
                    x(i) = z
                End If
            Loop
        Next i

        ' After mapping, slots 1 to 6 hold the first six teams gathered and slots 7 to 12 the
        ' rest. Within each half the order is random.
        For i = 1 To 12
            x(i) = ActualTeamID(x(i))
        Next i

        If iDaySetup(iConf) = 1 Then
            iWeekday(1) = 44
            iWeekday(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iWeekday(1) = 45
            iWeekday(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iWeekday(1) = 46
            iWeekday(2) = 49
        End If

        ' Reads the same template as Setup12b, so pairings follow Sched12b's slot layout.
        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched12b")

        'point to schedule list using teamid
        For Each dr In lst
            cSched = New clsSchedule
            If dr("GameNumber") = 1 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(1)
            ElseIf dr("GameNumber") = 2 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(2)
            End If

            cSched.GameDate = iDay
            cSched.HomeSeed = 0
            cSched.Locked = True
            cSched.Tournament = False
            cSched.VisitorSeed = 0

            iTotalCount = iTotalCount + 1
            cSched.GameNo = iTotalCount
            ' Season parity flips home and away as in the fixed-order setups.
            If League.SeasonID Mod 2 > 0 Then
                cSched.Home = x(dr("Home"))
                cSched.Visitor = x(dr("Away"))
            Else
                cSched.Home = x(dr("Away"))
                cSched.Visitor = x(dr("Home"))
            End If
            ScheduleList(iDay).Add(cSched)
        Next dr
    End Sub
    ''' <summary>
    ''' Same as Setup12e, with division-split random slots, except that it reads the Sched12f
    ''' template.
    ''' </summary>
    Private Sub Setup12f(ByVal iConf As Integer)
        Dim x(12) As Integer
        Dim ActualTeamID(12) As Integer
        Dim z As Integer
        Dim found As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim iTeamCount As Integer
        Dim iWeekday(2) As Integer

        Dim cSched As clsSchedule
        Dim iDay As Integer
        'put teams in array
        iTeamCount = 0
        ' Gathering division 1 first and then division 2 makes the two halves below line up with
        ' divisions when each division has six teams.
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf And TeamList(i).DivisionID = 1 Then
                iTeamCount = iTeamCount + 1
                ActualTeamID(iTeamCount) = TeamList(i).TeamID
            End If
        Next i
        For i = 1 To TeamList.Count
            If TeamList(i).ConferenceID = iConf And TeamList(i).DivisionID = 2 Then
                iTeamCount = iTeamCount + 1
                ActualTeamID(iTeamCount) = TeamList(i).TeamID
            End If
        Next i

        ' Random permutation of slots 1 to 6 only.
        For i = 1 To 6
            found = False
            Do While found = False
                found = True
                z = RandomRange(1, 6)
                For j = 1 To 6
                    If x(j) = z Then found = False
                Next j
                If found = True Then
                    x(i) = z
                End If
            Loop
        Next i

        ' Random permutation of slots 7 to 12, drawn and checked separately from the first half.
        For i = 7 To 12
            found = False
            Do While found = False
                found = True
                z = RandomRange(7, 12)
                For j = 7 To 12
                    If x(j) = z Then found = False
                Next j
                If found = True Then
                    x(i) = z
                End If
            Loop
        Next i

        For i = 1 To 12
            x(i) = ActualTeamID(x(i))
        Next i

        If iDaySetup(iConf) = 1 Then
            iWeekday(1) = 44
            iWeekday(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iWeekday(1) = 45
            iWeekday(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iWeekday(1) = 46
            iWeekday(2) = 49
        End If

        ' Rows come from the Sched12f template.
        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched12f")

        'point to schedule list using teamid
        For Each dr In lst
            cSched = New clsSchedule
            If dr("GameNumber") = 1 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(1)
            ElseIf dr("GameNumber") = 2 Then
                iDay = (dr("WeekNumber") - 1) * 7 + iWeekday(2)
            End If

            cSched.GameDate = iDay
            cSched.HomeSeed = 0
            cSched.Locked = True
            cSched.Tournament = False
            cSched.VisitorSeed = 0

            ' The shared counter keeps GameNo unique across all setup calls made on this object.
            iTotalCount = iTotalCount + 1
            cSched.GameNo = iTotalCount
            ' Odd seasons use the stored home and away, and even seasons reverse them.
            If League.SeasonID Mod 2 > 0 Then
                cSched.Home = x(dr("Home"))
                cSched.Visitor = x(dr("Away"))
            Else
                cSched.Home = x(dr("Away"))
                cSched.Visitor = x(dr("Home"))
            End If
            ScheduleList(iDay).Add(cSched)
        Next dr
    End Sub
End Class
