' Builds a season's game schedule from a SQLite template database. InitializeSchedule opens
' schedule.db, resets per-team tracking arrays, randomly gives computer-run teams a ScheduleLevel
' based on prestige, and gives each conference a rotating day pattern. It then calls tournament
' and non-conference setup, sends each conference to the Setup routine for its type, calls
' CompleteSchedule, and releases the database. Each Setup routine shuffles the conference's teams
' into numbered slots and reads a template table of slot pairings. It turns every row into a
' locked game filed under its day. The routines share g_miscDB, iDaySetup, iTotalCount and lst, so
' the database must be open and the counter reset before any of them runs.
Imports ElectricUI.Au.DataAccess

Partial Public Class CSchedule
    ''' <summary>
    ''' Day pattern per conference, indexed by conference number and holding 1, 2 or 3. The Setup
    ''' routines use it to choose the weekday offsets for a week's games. Conference numbers above
    ''' 50 would overflow it.
    ''' </summary>
    Dim iDaySetup(50) As Integer
    ''' <summary>
    ''' Running game number shared by every Setup routine. It is reset once per InitializeSchedule,
    ''' so GameNo values are unique across the conferences built in one pass.
    ''' </summary>
    Dim iTotalCount As Integer
    ''' <summary>
    ''' The per-team arrays below are indexed by team number from 1. The reset loops run to
    ''' TeamList.Count, which must therefore not exceed 363.
    ''' </summary>
    Dim bInTourn(363) As Boolean
    Dim bInSecondTournament(363) As Boolean
    Dim bAutoBid(363) As Boolean
    Dim bPlaced(363) As Boolean
    ''' <summary>
    ''' Eight availability flags per team. The reset loop sets all three arrays to True for slots 1
    ''' to 8.
    ''' </summary>
    Dim bAvail1(363, 8) As Boolean
    Dim bAvail2(363, 8) As Boolean
    Dim bAvail3(363, 8) As Boolean
    Dim iGamesNeeded(363) As Integer
    Dim iTournTeams(19, 16) As Integer
    ''' <summary>
    ''' Twenty counters per team, zeroed for slots 1 to 20 during initialization.
    ''' </summary>
    Dim iGamesScheduled(363, 20) As Integer
    ''' <summary>
    ''' Reused by every Setup routine. Each query replaces its contents, so it only holds the most
    ''' recent template table.
    ''' </summary>
    Dim lst As New List(Of Dictionary(Of String, Object))

    ''' <summary>
    ''' Entry point for building a schedule; the order of steps below matters because later steps
    ''' read state set by earlier ones.
    ''' </summary>
    Public Sub InitializeSchedule()

        g_miscDB = Nothing

        ' The database opens before any Setup routine runs, because each of them queries g_miscDB
        ' for its template table.
        Dim path = My.Application.Info.DirectoryPath + "/app/data/schedule.db"
        g_miscDB = New SQLite(path, True, False)

        ' Clears tournament flags, availability and game counters for teams 1 to TeamList.Count.
        ' Index 0 of each array is not touched.
        For iTeam2 = 1 To TeamList.Count
            bInTourn(iTeam2) = False

            For i = 1 To 8
                bAvail1(iTeam2, i) = True
                bAvail2(iTeam2, i) = True
                bAvail3(iTeam2, i) = True
            Next

            iGamesNeeded(iTeam2) = 0
            For i = 1 To 20
                iGamesScheduled(iTeam2, i) = 0
            Next
        Next iTeam2

        Dim oTeam As clsTeam
        Dim iNum As Integer
        For iTeam2 = 1 To TeamList.Count
            oTeam = TeamList(iTeam2)
            ' Only teams that are not human-owned, or whose first coach is not human, get a random
            ' level; other teams keep their current ScheduleLevel. Or evaluates both sides, so
            ' CoachList(oTeam.GetCoachID(1)) is read for every team and must be a valid lookup.
            If oTeam.HumanOwned = False Or Not CoachList(oTeam.GetCoachID(1)).IsHuman Then
                ' Low combined prestige (under 30): draws 1 to 25 give level 2, 26 to 75 give
                ' level 4, and 76 to 100 give level 3. For example, a draw of 60 sets level 4.
                If oTeam.CurrentPrestige + oTeam.HistoricalPrestige < 30 Then
                    iNum = RandomRange(1, 100)
                    If iNum <= 25 Then
                        oTeam.ScheduleLevel = 2
                    ElseIf iNum <= 75 Then
                        oTeam.ScheduleLevel = 4
                    Else
                        oTeam.ScheduleLevel = 3
                    End If
                ElseIf oTeam.CurrentPrestige + oTeam.HistoricalPrestige > 70 Then
                    iNum = RandomRange(1, 100)
                    If iNum <= 15 Then
                        oTeam.ScheduleLevel = 5
                    ElseIf iNum <= 75 Then
                        oTeam.ScheduleLevel = 1
                    Else
                        oTeam.ScheduleLevel = 3
                    End If
                Else
                    oTeam.ScheduleLevel = 3
                End If
            End If
            oTeam = Nothing
        Next iTeam2

        ' Reset before any game is created, so the first game numbered in this pass gets GameNo 1.
        iTotalCount = 0

        ' The pattern starts at a random value and then cycles 1, 2, 3. For example, a start of 2
        ' gives conferences 1 to 4 the patterns 2, 3, 1, 2. Neighbouring conferences therefore get
        ' different weekday offsets.
        Dim iRand As Integer = RandomRange(1, 3)
        For iConf = 1 To ConferenceList.Count
            iDaySetup(iConf) = iRand

            If iRand = 3 Then
                iRand = 1
            Else
                iRand = iRand + 1
            End If
        Next iConf

        SetupTournaments()
        SetupNonConference()

        ' Dispatches on the conference type string; the leading number matches the count of team
        ' slots the chosen routine shuffles, for example "8a" uses eight. A type not listed here
        ' gets no conference games from this loop.
        For iConf = 1 To ConferenceList.Count
            If ConferenceList(iConf).GetConfType = "8a" Then
                Setup8a(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "9a" Then
                Setup9a(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "10a" Then
                Setup10a(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "10b" Then
                Setup10b(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "11a" Then
                Setup11a(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "11b" Then
                Setup11b(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "11c" Then
                Setup11c(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "11d" Then
                Setup11d(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "12a" Then
                Setup12a(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "12b" Then
                Setup12b(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "12c" Then
                Setup12c(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "12d" Then
                Setup12d(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "12e" Then
                Setup12e(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "12f" Then
                Setup12f(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "12g" Then
                Setup12g(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "13a" Then
                Setup13a(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "13b" Then
                Setup13b(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "13c" Then
                Setup13c(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "14a" Then
                Setup14a(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "14b" Then
                Setup14b(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "14c" Then
                Setup14c(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "14d" Then
                Setup14d(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "15a" Then
                Setup15a(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "15b" Then
                Setup15b(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "16a" Then
                Setup16a(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "16b" Then
                Setup16b(iConf)
            ElseIf ConferenceList(iConf).GetConfType = "18a" Then
                Setup18a(iConf)
            End If
        Next iConf

        ' Runs only after every conference's games have been added to ScheduleList.
        CompleteSchedule()

        ' Drops the database reference once scheduling is finished; the Setup routines cannot be
        ' called on their own after this point.
        g_miscDB = Nothing
    End Sub

    ''' <summary>
    ''' Creates the conference games for an eight-team conference from the Sched8a template table.
    ''' </summary>
    Private Sub Setup8a(iConf As Integer)
        Dim iArray(8) As Integer
        Dim iTeams(8) As Integer
        Dim iNum2 As Integer
        Dim bGood As Boolean
        Dim i2 As Integer
        Dim iCount As Integer
        Dim iArray2(2) As Integer
        Dim oGame As clsSchedule
        Dim iGameDay As Integer

        ' Gathers the TeamIDs of teams in this conference in TeamList order. The routine expects
        ' exactly eight; a ninth would overflow iTeams, and fewer would leave zero IDs in the
        ' unused slots.
        iCount = 0
        For i2 = 1 To TeamList.Count
            If TeamList.Item(i2).ConferenceID = iConf Then
                iCount = iCount + 1
                iTeams(iCount) = TeamList.Item(i2).TeamID
            End If
        Next i2

        ' Builds a random permutation of 1 to 8 by rejection. It redraws until it finds a number
        ' not already in iArray. Unfilled entries are 0 and never match a draw, so scanning all
        ' eight entries is harmless. The last slot may take several redraws before it hits the one
        ' remaining number.
        i2 = 1
        Do While i2 <= 8
            bGood = False

            Do While bGood = False
                bGood = True
                iNum2 = RandomRange(1, 8)

                For i3 As Integer = 1 To 8

                    If iArray(i3) = iNum2 Then
                        bGood = False
                    End If

                Next i3

                If bGood = True Then
                    iArray(i2) = iNum2
                End If
            Loop

            i2 = i2 + 1
        Loop

        ' Replaces each slot's permutation number with a TeamID. For example, if iArray(1) is 5,
        ' slot 1 becomes the fifth team found above.
        For i2 = 1 To 8
            iArray(i2) = iTeams(iArray(i2))
        Next i2

        ' Pattern 1 plays on offsets 44 and 47, pattern 2 on 45 and 48, and pattern 3 on 46 and
        ' 49. The two games of a week are always three days apart.
        If iDaySetup(iConf) = 1 Then
            iArray2(1) = 44
            iArray2(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iArray2(1) = 45
            iArray2(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iArray2(1) = 46
            iArray2(2) = 49
        End If

        ' Each template row gives WeekNumber, GameNumber, and Home and Away slot numbers from 1 to
        ' 8, which index the shuffled iArray.
        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched8a")
        For Each ls As Dictionary(Of String, Object) In lst
            oGame = New clsSchedule

            ' Day equals (WeekNumber − 1) × 7 plus the offset for that game. For example, week 3,
            ' game 2 with pattern 2 gives 14 + 48 = 62. A GameNumber other than 1 or 2 reuses the
            ' previous row's day.
            If ls.Item("GameNumber") = 1 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(1)
            ElseIf ls.Item("GameNumber") = 2 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(2)
            End If

            oGame.GameDate = iGameDay
            oGame.Home = iArray(ls.Item("Home"))
            oGame.HomeSeed = 0
            oGame.Locked = True
            oGame.Tournament = False
            oGame.Visitor = iArray(ls.Item("Away"))
            oGame.VisitorSeed = 0
            ' Incremented before it is assigned, so each game gets the next unused number.
            iTotalCount += 1
            oGame.GameNo = iTotalCount

            ' ScheduleList is indexed by day number, so every computed day must be a valid index
            ' in it.
            ScheduleList(iGameDay).Add(oGame)

        Next ls

    End Sub

    ''' <summary>
    ''' Same procedure as Setup8a, with nine shuffled slots and the Sched9a table. It uses the same
    ''' two-offset weekday patterns.
    ''' </summary>
    Private Sub Setup9a(iConf As Integer)
        Dim iArray(9) As Integer
        Dim iTeams(9) As Integer
        Dim iNum2 As Integer
        Dim bGood As Boolean
        Dim i2 As Integer
        Dim iCount As Integer
        Dim iArray2(2) As Integer
        Dim oGame As clsSchedule
        Dim iGameDay As Integer

        ' Expects exactly nine conference members; a tenth would overflow iTeams.
        iCount = 0
        For i2 = 1 To TeamList.Count
            If TeamList.Item(i2).ConferenceID = iConf Then
                iCount = iCount + 1
                iTeams(iCount) = TeamList.Item(i2).TeamID
            End If
        Next i2

        ' Rejection shuffle of 1 to 9, so each slot maps to a distinct team.
        i2 = 1
        Do While i2 <= 9
            bGood = False

            Do While bGood = False
                bGood = True
                iNum2 = RandomRange(1, 9)

                For i3 As Integer = 1 To 9

                    If iArray(i3) = iNum2 Then
                        bGood = False
                    End If

                Next i3

                If bGood = True Then
                    iArray(i2) = iNum2
                End If
            Loop

            i2 = i2 + 1
        Loop

        For i2 = 1 To 9
            iArray(i2) = iTeams(iArray(i2))
        Next i2

        If iDaySetup(iConf) = 1 Then
            iArray2(1) = 44
            iArray2(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iArray2(1) = 45
            iArray2(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iArray2(1) = 46
            iArray2(2) = 49
        End If

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched9a")
        For Each ls As Dictionary(Of String, Object) In lst
            oGame = New clsSchedule

            ' Example: week 5, game 1 with pattern 3 gives 28 + 46 = 74.
            If ls.Item("GameNumber") = 1 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(1)
            ElseIf ls.Item("GameNumber") = 2 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(2)
            End If

            oGame.GameDate = iGameDay
            oGame.Home = iArray(ls.Item("Home"))
            oGame.HomeSeed = 0
            oGame.Locked = True
            oGame.Tournament = False
            oGame.Visitor = iArray(ls.Item("Away"))
            oGame.VisitorSeed = 0
            iTotalCount += 1
            oGame.GameNo = iTotalCount

            ScheduleList(iGameDay).Add(oGame)

        Next ls
    End Sub

    ''' <summary>
    ''' Same procedure as Setup8a, with ten slots and the Sched10a table.
    ''' </summary>
    Private Sub Setup10a(iConf As Integer)
        Dim iArray(10) As Integer
        Dim iTeams(10) As Integer
        Dim iNum2 As Integer
        Dim bGood As Boolean
        Dim i2 As Integer
        Dim iCount As Integer
        Dim iArray2(2) As Integer
        Dim oGame As clsSchedule
        Dim iGameDay As Integer

        ' Expects exactly ten conference members.
        iCount = 0
        For i2 = 1 To TeamList.Count
            If TeamList.Item(i2).ConferenceID = iConf Then
                iCount = iCount + 1
                iTeams(iCount) = TeamList.Item(i2).TeamID
            End If
        Next i2

        ' Rejection shuffle of 1 to 10 into iArray.
        i2 = 1
        Do While i2 <= 10
            bGood = False

            Do While bGood = False
                bGood = True
                iNum2 = RandomRange(1, 10)

                For i3 As Integer = 1 To 10

                    If iArray(i3) = iNum2 Then
                        bGood = False
                    End If

                Next i3

                If bGood = True Then
                    iArray(i2) = iNum2
                End If
            Loop

            i2 = i2 + 1
        Loop

        For i2 = 1 To 10
            iArray(i2) = iTeams(iArray(i2))
        Next i2

        If iDaySetup(iConf) = 1 Then
            iArray2(1) = 44
            iArray2(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iArray2(1) = 45
            iArray2(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iArray2(1) = 46
            iArray2(2) = 49
        End If

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched10a")
        For Each ls As Dictionary(Of String, Object) In lst
            oGame = New clsSchedule

            ' Day equals (week − 1) × 7 plus offset; for example, week 1, game 1 with pattern 1
            ' gives 44.
            If ls.Item("GameNumber") = 1 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(1)
            ElseIf ls.Item("GameNumber") = 2 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(2)
            End If

            oGame.GameDate = iGameDay
            oGame.Home = iArray(ls.Item("Home"))
            oGame.HomeSeed = 0
            oGame.Locked = True
            oGame.Tournament = False
            oGame.Visitor = iArray(ls.Item("Away"))
            oGame.VisitorSeed = 0
            iTotalCount += 1
            oGame.GameNo = iTotalCount

            ScheduleList(iGameDay).Add(oGame)

        Next ls
    End Sub

    ''' <summary>
    ''' Identical to Setup10a except that pairings come from the Sched10b table.
    ''' </summary>
    Private Sub Setup10b(iConf As Integer)
        Dim iArray(10) As Integer
        Dim iTeams(10) As Integer
        Dim iNum2 As Integer
        Dim bGood As Boolean
        Dim i2 As Integer
        Dim iCount As Integer
        Dim iArray2(2) As Integer
        Dim oGame As clsSchedule
        Dim iGameDay As Integer

        ' Expects exactly ten conference members.
        iCount = 0
        For i2 = 1 To TeamList.Count
            If TeamList.Item(i2).ConferenceID = iConf Then
                iCount = iCount + 1
                iTeams(iCount) = TeamList.Item(i2).TeamID
            End If
        Next i2

        ' Rejection shuffle of 1 to 10 into iArray.
        i2 = 1
        Do While i2 <= 10
            bGood = False

            Do While bGood = False
                bGood = True
                iNum2 = RandomRange(1, 10)

                For i3 As Integer = 1 To 10

                    If iArray(i3) = iNum2 Then
                        bGood = False
                    End If

                Next i3

                If bGood = True Then
                    iArray(i2) = iNum2
                End If
            Loop

            i2 = i2 + 1
        Loop

        For i2 = 1 To 10
            iArray(i2) = iTeams(iArray(i2))
        Next i2

        If iDaySetup(iConf) = 1 Then
            iArray2(1) = 44
            iArray2(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iArray2(1) = 45
            iArray2(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iArray2(1) = 46
            iArray2(2) = 49
        End If

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched10b")
        For Each ls As Dictionary(Of String, Object) In lst
            oGame = New clsSchedule

            ' Example: week 2, game 2 with pattern 1 gives 7 + 47 = 54.
            If ls.Item("GameNumber") = 1 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(1)
            ElseIf ls.Item("GameNumber") = 2 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(2)
            End If

            oGame.GameDate = iGameDay
            oGame.Home = iArray(ls.Item("Home"))
            oGame.HomeSeed = 0
            oGame.Locked = True
            oGame.Tournament = False
            oGame.Visitor = iArray(ls.Item("Away"))
            oGame.VisitorSeed = 0
            iTotalCount += 1
            oGame.GameNo = iTotalCount

            ScheduleList(iGameDay).Add(oGame)

        Next ls
    End Sub

    ''' <summary>
    ''' Same procedure as Setup8a, with eleven slots and the Sched11a table.
    ''' </summary>
    Private Sub Setup11a(iConf As Integer)
        Dim iArray(11) As Integer
        Dim iTeams(11) As Integer
        Dim iNum2 As Integer
        Dim bGood As Boolean
        Dim i2 As Integer
        Dim iCount As Integer
        Dim iArray2(2) As Integer
        Dim oGame As clsSchedule
        Dim iGameDay As Integer

        ' Expects exactly eleven conference members.
        iCount = 0
        For i2 = 1 To TeamList.Count
            If TeamList.Item(i2).ConferenceID = iConf Then
                iCount = iCount + 1
                iTeams(iCount) = TeamList.Item(i2).TeamID
            End If
        Next i2

        ' Rejection shuffle of 1 to 11 into iArray.
        i2 = 1
        Do While i2 <= 11
            bGood = False

            Do While bGood = False
                bGood = True
                iNum2 = RandomRange(1, 11)

                For i3 As Integer = 1 To 11

                    If iArray(i3) = iNum2 Then
                        bGood = False
                    End If

                Next i3

                If bGood = True Then
                    iArray(i2) = iNum2
                End If
            Loop

            i2 = i2 + 1
        Loop

        For i2 = 1 To 11
            iArray(i2) = iTeams(iArray(i2))
        Next i2

        If iDaySetup(iConf) = 1 Then
            iArray2(1) = 44
            iArray2(2) = 47
        ElseIf iDaySetup(iConf) = 2 Then
            iArray2(1) = 45
            iArray2(2) = 48
        ElseIf iDaySetup(iConf) = 3 Then
            iArray2(1) = 46
            iArray2(2) = 49
        End If

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched11a")
        For Each ls As Dictionary(Of String, Object) In lst
            oGame = New clsSchedule

            ' Example: week 4, game 1 with pattern 2 gives 21 + 45 = 66.
            If ls.Item("GameNumber") = 1 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(1)
            ElseIf ls.Item("GameNumber") = 2 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(2)
            End If

            oGame.GameDate = iGameDay
            oGame.Home = iArray(ls.Item("Home"))
            oGame.HomeSeed = 0
            oGame.Locked = True
            oGame.Tournament = False
            oGame.Visitor = iArray(ls.Item("Away"))
            oGame.VisitorSeed = 0
            iTotalCount += 1
            oGame.GameNo = iTotalCount

            ScheduleList(iGameDay).Add(oGame)

        Next ls
    End Sub

    ''' <summary>
    ''' Eleven-team variant with three games per template week; it ignores iDaySetup and always uses
    ''' the same offsets.
    ''' </summary>
    Private Sub Setup11b(iConf As Integer)
        Dim iArray(11) As Integer
        Dim iTeams(11) As Integer
        Dim iNum2 As Integer
        Dim bGood As Boolean
        Dim i2 As Integer
        Dim iCount As Integer
        Dim iArray2(3) As Integer
        Dim oGame As clsSchedule
        Dim iGameDay As Integer

        ' Expects exactly eleven conference members.
        iCount = 0
        For i2 = 1 To TeamList.Count
            If TeamList.Item(i2).ConferenceID = iConf Then
                iCount = iCount + 1
                iTeams(iCount) = TeamList.Item(i2).TeamID
            End If
        Next i2

        ' Rejection shuffle of 1 to 11 into iArray.
        i2 = 1
        Do While i2 <= 11
            bGood = False

            Do While bGood = False
                bGood = True
                iNum2 = RandomRange(1, 11)

                For i3 As Integer = 1 To 11

                    If iArray(i3) = iNum2 Then
                        bGood = False
                    End If

                Next i3

                If bGood = True Then
                    iArray(i2) = iNum2
                End If
            Loop

            i2 = i2 + 1
        Loop

        For i2 = 1 To 11
            iArray(i2) = iTeams(iArray(i2))
        Next i2

        ' Fixed offsets 44, 46 and 48 put the three games of a week two days apart, whatever
        ' pattern the conference was given.
        iArray2(1) = 44
        iArray2(2) = 46
        iArray2(3) = 48

        lst = g_miscDB.loadDataListSQL("SELECT * FROM Sched11b")
        For Each ls As Dictionary(Of String, Object) In lst
            oGame = New clsSchedule

            ' Example: week 2, game 3 gives 7 + 48 = 55. A GameNumber outside 1 to 3 reuses the
            ' previous row's day.
            If ls.Item("GameNumber") = 1 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(1)
            ElseIf ls.Item("GameNumber") = 2 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(2)
            ElseIf ls.Item("GameNumber") = 3 Then
                iGameDay = ((ls.Item("WeekNumber") - 1) * 7) + iArray2(3)
            End If

            oGame.GameDate = iGameDay
            oGame.Home = iArray(ls.Item("Home"))
            oGame.HomeSeed = 0
            oGame.Locked = True
            oGame.Tournament = False
            oGame.Visitor = iArray(ls.Item("Away"))
            oGame.VisitorSeed = 0
            ' Shares the same counter as the other routines, so numbering continues from the games
            ' already created.
            iTotalCount += 1
            oGame.GameNo = iTotalCount

            ScheduleList(iGameDay).Add(oGame)

        Next ls
    End Sub

End Class
