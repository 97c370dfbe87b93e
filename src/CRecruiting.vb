' Advances the recruiting and season calendar by one processing step. CPU recruiting decisions are
' generated and applied, verbal commitments or signings are checked in their windows, and each
' team's per-step recruiting allowances are reset. The date may then move forward, after which a
' chain of fixed-day branches sends in-game emails, builds the Norton candidate list, creates
' schedules or starts practice. Each email goes into the database that g_ownerDB returns for each
' human coach, and on most of those days one copy goes into g_commishDB with CoachID and TeamID 0.
' Recruit reports, autosaves and the final page change in the web UI all test League.GameDate as
' it stands after any advance.
Imports Microsoft.VisualBasic.ApplicationServices
Imports ElectricUI.Au.DataAccess

Partial Public Class CRecruiting

    ''' <summary>
    ''' Runs one recruiting step for the league's current date. The order is fixed: CPU reevaluation
    ''' when the date allows it, CPU verbals and decisions, applying them, verbal or signing checks,
    ''' then the per-team reset of recruiting actions. Only after all of that can the date move,
    ''' seven days when bRecWeek is True. The fixed-day branches therefore react to the moved date,
    ''' not the date the call began on.
    ''' </summary>
    Public Sub InitializeRecruiting(bRecWeek As Boolean)

        ' i, j and x are loop counters shared by every block below; inside the Norton ranking, j
        ' is also forced to 50 to end its inner loop early.
        Dim i, j, x As Integer
        ' Both helpers are created on every call, but tSchedule is used only on day 141, and
        ' tRecruitReports only in the day-64 branch and on the report days near the end.
        Dim tSchedule As New CSchedule
        Dim tRecruitReports As New CRecruitReports
        ' Parallel arrays for the Norton ranking. Index 0 is never used, slots 1 to 50 hold player
        ' IDs and their credits in descending credit order, and a slot left at 0 holds no player.
        Dim TopIDs(50) As Integer
        Dim TopCredits(50) As Integer
        Dim iCredits As Integer
        Dim sMessage As String
        ' Rebuilt with New before each email, so every insert receives only its own eleven
        ' parameters and nothing left over from the previous message.
        Dim params As New List(Of insertParameterSQLite)
        Dim sql As String
        Dim sBody As String
        ' Set when at least one human-owned team qualifies for an early CPU reevaluation during
        ' days 57 to 91.
        Dim bCPUNL As Boolean

        ' From day 92 on, CPU teams reevaluate on every call. Between days 57 and 91 they do so
        ' only when the scan below finds a qualifying human team, and before day 57 they never do.
        If League.GameDate >= 92 Then
            'CPU National signings
            CPUReevaluate()
        ElseIf League.GameDate >= 57 Then
            bCPUNL = False

            ' Scans team indices 1 to 363 and flags any human-owned team whose first watch-list
            ' entry is 0 while AutoOffseason is on. If AutoOffseason is off, the flag stays False
            ' whatever the teams hold. The loop keeps going after a match, which changes nothing
            ' because the flag is only ever set to True.
            For i = 1 To 363
                If TeamList.Item(i).HumanOwned And TeamList.Item(i).GetWatchList(1) = 0 And League.AutoOffseason Then
                    bCPUNL = True
                End If
            Next i

            If bCPUNL Then
                CPUReevaluate()
            End If
        End If

        'Generate List of CPU Verbals and decisions
        CPURecruiting()

        'apply any verbals/decisions that should be effective today
        ApplyRecruiting()

        'Check for transfer days
        If (League.GameDate >= 197 And League.GameDate <= 203) Or League.GameDate >= 344 Then
            ' Signing checks run on days 197 through 203 and on day 344 or later. That test comes
            ' first, so those days never reach CheckVerbals. Any other day from 124 on gets
            ' CheckVerbals, and earlier days get neither. For example, day 200 runs CheckSignings,
            ' day 150 runs CheckVerbals and day 100 runs neither.
            CheckSignings()
        ElseIf League.GameDate >= 124 Then
            CheckVerbals()
        End If

        ' Resets every team's per-step recruiting allowances. Questions go back to 20, and every
        ' slot is set to 0: coach calls 1 to 50, game tapes 1 to 10, live scouting and hosting 1
        ' to 3, visits and visit pitches 1 to 4. This runs after ApplyRecruiting and the checks
        ' above, so those steps still see the values set before this call.
        For i = 1 To TeamList.Count
            With TeamList.Item(i)
                .QuestionsLeft = 20

                For j = 1 To 50
                    .SetCoachCalled(0, j)
                Next j
                For j = 1 To 10
                    .SetGameTapes(0, j)
                Next j
                For j = 1 To 3
                    .SetScoutLive(0, j)
                    .SetHosting(0, j)
                Next j
                For j = 1 To 4
                    .SetVisiting(0, j)
                    .SetVisitPitch(0, j)
                Next j
            End With
        Next i

        ' The date moves here, after all recruiting work and before the day tests below, so every
        ' following branch reads the moved League.GameDate. Outside a recruiting week, days 70,
        ' 77, 91 and 154 are moved on by one. If AdvanceDate(1) adds a single day, day 70 becomes
        ' 71 and 154 becomes 155, which the branches below then handle in this same call.
        If bRecWeek Then
            AdvanceDate(7)
        ElseIf League.GameDate = 70 Or League.GameDate = 77 Or League.GameDate = 91 Or League.GameDate = 154 Then
            AdvanceDate(1)
        End If

        ' At most one of the fixed-day branches below runs per call, picked by the date left by
        ' the advance above. The day-64 branch moves the date once more before writing its camp
        ' emails, and stamps them Day 65.
        If League.GameDate = 64 Then
            AdvanceDate(1)

            ' Each human coach gets a national-camp notice in that coach's own database, looked up
            ' in g_ownerDB by CoachID; CPU coaches get nothing.
            For i = 1 To CoachList.Count
                With CoachList.Item(i)
                    If .IsHuman Then
                        ' Message bodies are stored as HTML fragments. This one has no tags, while
                        ' other branches join their sections with <br>.
                        sBody = "Coach - its time for the summer camps to begin and it kicks off with the four national camps. If your have elected to travel to one of these camps you will see scouted ability grades when looking at the card of a recruit who was at that camp. To run the national camps click the advance button in the left side menu."
                        params = New List(Of insertParameterSQLite)
                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "National Camps"})
                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = 65})
                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(i).TeamID})
                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "camprun"})
                        ' The same eleven-column insert is used for every email in this method.
                        ' From is bracketed because it is an SQL keyword. ActionNeeded,
                        ' ActionTaken, Read and Player are all 0 here, so the message arrives
                        ' unread, with no player attached and no action flagged.
                        sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                        g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(sql, params, Nothing)

                        ' The notification sound plays only for the coach whose session is loaded.
                        ' Other human coaches in a multiplayer league receive the row silently.
                        If .CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                End With
            Next i

            ' The commissioner copy goes to g_commishDB with CoachID and TeamID 0, so it is tied
            ' to no coach or team. It is written even when no coach is human.
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office unless you are not the coach of any team." & "<br><br>" & "To run the national camps click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "National Camps"})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 65})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "camprun"})
            sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

            g_commishDB.preparedInsert(sql, params, Nothing)

            ' Autosave runs only when the league has it switched on and neither TransferSkip nor
            ' SummerSkip is set. The same test guards the saves on days 99 and 155.
            If League.AutoSave And TransferSkip = False And SummerSkip = False Then
                autoSave()
            End If

            ' This branch has already moved the date past 64, so the day-64 reports are made here.
            tRecruitReports.CreateRecruitReports()

            'new scout reports can be done
        ElseIf League.GameDate = 71 Then
            ' Same pattern as the day-64 branch: advance once, notify each human coach, then write
            ' the commissioner copy. This branch neither autosaves nor creates reports.
            AdvanceDate(1)

            For i = 1 To CoachList.Count
                With CoachList.Item(i)
                    If .IsHuman Then
                        sBody = "Coach - the Great Plains regional camp begins today. If your have elected to travel to one of these camps you will see scouted ability grades when looking at the card of a recruit who was at that camp. To run this camp click the advance button in the left side menu."
                        params = New List(Of insertParameterSQLite)
                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Houston Classic"})
                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                        ' Stamped Day 72, one past the day this branch tests, to match the advance
                        ' just made.
                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = 72})
                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(i).TeamID})
                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "camprun"})
                        sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                        g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(sql, params, Nothing)

                        If .CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                End With
            Next i

            ' The commissioner text matches the day-64 one except for its final instruction line,
            ' which refers to a single camp.
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office unless you are not the coach of any team." & "<br><br>" & "To run this camp click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Houston Classic"})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 72})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "camprun"})
            sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

            g_commishDB.preparedInsert(sql, params, Nothing)

        ElseIf League.GameDate = 85 Then
            ' Same shape for the day-85 camp, stamped Day 86. Like day 71, it skips both autosave
            ' and reports.
            AdvanceDate(1)

            For i = 1 To CoachList.Count
                With CoachList.Item(i)
                    If .IsHuman Then
                        sBody = "Coach - the Southeast regional camp begins today. If your have elected to travel to one of these camps you will see scouted ability grades when looking at the card of a recruit who was at that camp. To run this camp click the advance button in the left side menu."
                        params = New List(Of insertParameterSQLite)
                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Memphis Hoop Summit"})
                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = 86})
                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(i).TeamID})
                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "camprun"})
                        sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                        g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(sql, params, Nothing)

                        If .CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                End With
            Next i

            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office unless you are not the coach of any team." & "<br><br>" & "To run this camp click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Memphis Hoop Summit"})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 86})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "camprun"})
            sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

            g_commishDB.preparedInsert(sql, params, Nothing)

        ElseIf League.GameDate = 99 Then
            'norton candidates announced
            For i = 1 To 50
                ' Clears all 50 ranking slots first, so each run starts from an empty list with no
                ' candidates held over.
                TopIDs(i) = 0
                TopCredits(i) = 0
            Next i

            ' Every player in PlayerList is considered once. Each starts at his Credits total and
            ' is knocked out by replacing that total with -1.
            For i = 1 To PlayerList.Count
                iCredits = PlayerList.Item(i).Credits

                'if player has grade point average below 2.5 then ineligible
                'If suspended indefinitely then ineligible
                'if not signed to a team then ineligible
                If PlayerList.Item(i).GPA < 2.5 Or PlayerList.Item(i).Personality < 40 Or PlayerList.Item(i).InjuryID = 56 _
                        Or PlayerList.Item(i).TeamID = 0 Then
                    ' A value of -1 fails the > 0 test below, so the player is never ranked.
                    ' Players with 0 credits are left out by the same test, and empty slots hold
                    ' 0, so any positive total can enter a list that is not yet full.
                    iCredits = -1
                End If

                'get top 50
                If iCredits > 0 Then
                    ' Insertion into a descending top 50: find the first slot whose credits are
                    ' strictly lower, shift that slot and everything below it down one place,
                    ' dropping slot 50, and write the player in. Because the test is strict, a
                    ' player tying an entry already ranked lands after it, so earlier PlayerList
                    ' entries win ties. Example: slots 1 to 3 hold 30, 20 and 10, and a new player
                    ' with 25 gives j = 2, so the slots become 30, 25, 20, 10.
                    For j = 1 To 50
                        If iCredits > TopCredits(j) Then
                            ' Runs from slot 50 upward so each value is copied before it is
                            ' overwritten. When j is 50 the body does not run, and slot 50 is
                            ' simply replaced.
                            For x = 50 To j + 1 Step -1
                                TopIDs(x) = TopIDs(x - 1)
                                TopCredits(x) = TopCredits(x - 1)
                            Next x

                            TopIDs(j) = PlayerList.Item(i).PlayerID
                            TopCredits(j) = iCredits
                            ' Setting j to 50 makes Next j end the loop, so the player is inserted
                            ' once only.
                            j = 50
                        End If
                    Next j
                End If
            Next i

            For i = 1 To 50
                ' Stores the ranking in League slots 1 to 50 in credit order; unfilled slots are
                ' stored as 0.
                League.SetNortonList(TopIDs(i), i)
            Next i

            ' sMessage gathers one HTML line per candidate. It is built once and reused unchanged
            ' in every coach's copy.
            sMessage = ""

            For i = 1 To 50
                With PlayerList.Item(League.GetNortonList(i))
                    ' Each candidate becomes a numbered line. It holds an anchor carrying the
                    ' player's ID and the player-link class, the converted position, the full
                    ' name, and the school name of the player's TeamID.
                    sMessage = sMessage & i & ". " & "<a playerID=" & .PlayerID & " class='player-link'>" & ConvertPosition(.Position) & " " & .GetFirstName & " " & .GetLastName & "</a> (" & TeamList.Item(.TeamID).GetSchoolName & ")<br>"
                End With
            Next i

            ' Every human coach gets the full candidate list, stamped Day 99 with type norton. No
            ' commissioner copy is written on this day.
            For i = 1 To CoachList.Count
                With CoachList.Item(i)
                    If .IsHuman Then
                        sBody = "The Norton Award is the most prestigious award given out each year to the player who best demonstrates excellence on the court, in the classroom" & " And " & "in the community. The Norton Committee has announced the list of its 50 candidates for the award this season." & "<br><br>" & sMessage
                        params = New List(Of insertParameterSQLite)
                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "WSSN"})
                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Norton Candidates Announced"})
                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = 99})
                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(i).TeamID})
                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "norton"})
                        sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                        g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(sql, params, Nothing)

                        If .CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                End With
            Next i

            For i = 1 To 50
                ' The nominee's head coach, taken from coach slot 1 of the player's team, gets a
                ' personal notice when that coach is human. A team with several nominees sends its
                ' coach one email per nominee.
                With CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(i)).TeamID).GetCoachID(1))
                    If TeamList.Item(PlayerList.Item(League.GetNortonList(i)).TeamID).GetCoachID(1) > 0 AndAlso .IsHuman Then
                        sBody = "Congratulations to you and your school, Coach. " & PlayerList.Item(League.GetNortonList(i)).GetFirstName & " " & PlayerList.Item(League.GetNortonList(i)).GetLastName & " has been nominated for the prestigious Norton Award which is given out to the player who exemplifies hard work on the basketball court, in the classroom and in their community. Good luck to your player this season, Coach." & "<br><br><br>" & "Norton Award Committee Director"
                        params = New List(Of insertParameterSQLite)
                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "Norton Award Committee"})
                        ' The subject carries the nominee's full name, so several notices to one
                        ' coach stay distinguishable.
                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(League.GetNortonList(i)).GetFirstName & " " & PlayerList.Item(League.GetNortonList(i)).GetLastName & " has been nominated for the Norton Award"})
                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = 99})
                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(i)).TeamID).GetCoachID(1)).CoachID})
                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(i)).TeamID).GetCoachID(1)).TeamID})
                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "nortonemail"})
                        sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                        ' The target database, the stored CoachID and the sound check each
                        ' re-derive the coach through the same player, team and slot-1 chain, so
                        ' they point at one coach.
                        g_ownerDB(CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(i)).TeamID).GetCoachID(1)).CoachID).preparedInsert(sql, params, Nothing)

                        If CoachList.Item(TeamList.Item(PlayerList.Item(League.GetNortonList(i)).TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                End With
            Next i

            ' This branch does not advance the date, so day 99 also matches the report check at
            ' the end of the method.
            If League.AutoSave And TransferSkip = False And SummerSkip = False Then
                autoSave()
            End If

        ElseIf League.GameDate = 141 Then
            'schedules created
            For i = 1 To TeamList.Count
                ' Only teams whose slot-1 head coach is human get the scheduling notice. The
                ' GetCoachID(1) > 0 test comes first, and AndAlso skips the CoachList lookup when
                ' it fails.
                If TeamList.Item(i).GetCoachID(1) > 0 AndAlso CoachList.Item(TeamList.Item(i).GetCoachID(1)).IsHuman Then
                    sBody = "Coach - the " & League.SeasonID & " schedules have been created. All of your conference games are locked and some of your non-conference games may be as well. Any games that are not locked you can schedule a different opponent from an available list. To finalize your schedule click the advance button in the left side menu." & "<br><br><br>Athletic Director<br>" & TeamList.Item(i).GetSchoolName
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Scheduling For the " & League.SeasonID & " season"})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 141})
                    ' CoachID and TeamID are read back from the CoachList entry rather than from
                    ' the loop's team index.
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(i).GetCoachID(1)).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(i).GetCoachID(1)).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "scheduling"})
                    sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                    g_ownerDB(CoachList.Item(TeamList.Item(i).GetCoachID(1)).CoachID).preparedInsert(sql, params, Nothing)

                    If CoachList.Item(TeamList.Item(i).GetCoachID(1)).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next i

            ' The commissioner copy uses type schedulerun instead of the coaches' scheduling type.
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office unless you are not the coach of any team." & "<br><br>" & "To finalize the schedules click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Scheduling for the " & League.SeasonID & " season"})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 141})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "schedulerun"})
            sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

            g_commishDB.preparedInsert(sql, params, Nothing)

            ' Schedules are built only after every email is written; nothing in the email text
            ' reads the schedule.
            tSchedule.InitializeSchedule()

        ElseIf League.GameDate = 155 Then
            'Start practice week
            SeasonPreview()

            ' SeasonPreview has already run before any email goes out. Each team then notifies its
            ' human head coach. Separately, it notifies whichever coach it assigns to role 3,
            ' found by passing GetAssignedCoach(3) to GetCoachID as a coach slot.
            For i = 1 To TeamList.Count
                If TeamList.Item(i).GetCoachID(1) > 0 Then
                    If CoachList.Item(TeamList.Item(i).GetCoachID(1)).IsHuman Then
                        sBody = "Coach - this is the week when you can officially begin practice. You have six weeks before the season opens up so use your practice time wisely to prepare your team. Practice continues throughout the season so it is important to set your practice schedule for the week on each Saturday throughout the season." & "<br><br>" & "To prepare for practice click the practice icon in the upper menu and click the assign coaches button to make sure you have a coach assigned to running practices. Click the advance button in the left side menu to continue on in the season." & "<br><br><br>Athletic Director<br>" & TeamList.Item(i).GetSchoolName
                        params = New List(Of insertParameterSQLite)
                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Practice Begins"})
                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = 155})
                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(i).GetCoachID(1)).CoachID})
                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(i).GetCoachID(1)).TeamID})
                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "practicenotice"})
                        sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                        g_ownerDB(CoachList.Item(TeamList.Item(i).GetCoachID(1)).CoachID).preparedInsert(sql, params, Nothing)

                        If CoachList.Item(TeamList.Item(i).GetCoachID(1)).CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                End If

                ' A value of 0 from GetAssignedCoach(3) skips this notice. If the assigned slot is
                ' 1, the head coach receives both the general notice and this one.
                If TeamList.Item(i).GetAssignedCoach(3) > 0 Then
                    If CoachList.Item(TeamList.Item(i).GetCoachID(TeamList.Item(i).GetAssignedCoach(3))).IsHuman Then
                        ' This message is signed with the slot-1 head coach's name, while the
                        ' recipient is the role-3 coach.
                        sBody = "Coach - this is the week we can officially begin practice. We have six weeks before the season opens up so we need to use our practice time wisely to prepare the team. Practice continues throughout the season and we set the practice schedule for the week on each Saturday throughout the season." & "<br><br>" & "To set our practice schedule click the practice icon in the upper menu. Make sure you have reviewed our players and our upcoming opponents so that you know what we should be focusing on." & "<br><br><br>" & CoachList.Item(TeamList.Item(i).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(i).GetCoachID(1)).GetLastName & "<br>Head Coach<br>" & TeamList.Item(i).GetSchoolName
                        params = New List(Of insertParameterSQLite)
                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "Head Coach " & CoachList.Item(TeamList.Item(i).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(i).GetCoachID(1)).GetLastName})
                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Your Practice Duties"})
                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = 155})
                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(i).GetCoachID(TeamList.Item(i).GetAssignedCoach(3))).CoachID})
                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(i).GetCoachID(TeamList.Item(i).GetAssignedCoach(3))).TeamID})
                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "practicenotice"})
                        sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                        g_ownerDB(CoachList.Item(TeamList.Item(i).GetCoachID(TeamList.Item(i).GetAssignedCoach(3))).CoachID).preparedInsert(sql, params, Nothing)

                        If CoachList.Item(TeamList.Item(i).GetCoachID(TeamList.Item(i).GetAssignedCoach(3))).CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                End If
            Next i

            ' Commissioner copy for the practice week, typed practicerun.
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office unless you are not the coach of any team." & "<br><br>" & "To advance through this practice week click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Practice Week"})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 155})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "practicerun"})
            sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

            g_commishDB.preparedInsert(sql, params, Nothing)

            ' Day 155 is not advanced here, so it also matches the report check at the end of the
            ' method.
            If League.AutoSave And TransferSkip = False And SummerSkip = False Then
                autoSave()
            End If
        ElseIf League.GameDate = 197 Then
            'season begins
            For i = 1 To CoachList.Count
                ' Every human coach gets the season-start notice. No commissioner copy is written,
                ' and there is no autosave.
                If CoachList.Item(i).IsHuman Then
                    sBody = "Coach - its time to kick off the season! You can play or simulate games by clicking the play/sim button." & "<br><br>" & "From now until the championship is over all advancing through the season takes place by simulating the games of each day. The game weeks run from Sunday-Saturday meaning after each Saturday is simulated your recruiting efforts are run and your practice schedule goes into effect for the upcoming week so be sure those are finalized the way you want them before Saturdays are simmed."
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Season Begins"})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 197})
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(i).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "seasonnotice"})
                    sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                    g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(sql, params, Nothing)

                    ' A coach with TeamID 0 has no team, so the scouting check is skipped before
                    ' any team lookup.
                    If CoachList.Item(i).TeamID > 0 Then
                        ' The scouting notice goes only to the coach in the slot the team assigns
                        ' to role 2. It is signed with the slot-1 head coach's name and shares the
                        ' seasonnotice type.
                        If CoachList.Item(i).CoachID = TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(TeamList.Item(CoachList.Item(i).TeamID).GetAssignedCoach(2)) Then
                            sBody = "Coach - its time for our season to begin and as our coach in charge of scouting you're going to play a big role in that. I receive a copy of the advance scouting work you do prior to games but I expect you to know everything there is to know about our opponents." & "<br><br>" & "In order to complete your task I will be asking you a couple of key questions about our opponents prior to each game. Make sure you know them well because the effectiveness of our gameplans will rely on the accuracy of the info you give me. You must choose to watch the games in 2D mode to do this - if you simulate the games your answers will be simulated as well." & "<br><br><br>" & CoachList.Item(TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1)).GetLastName & "<br>Head Coach<br>" & TeamList.Item(CoachList.Item(i).TeamID).GetSchoolName
                            params = New List(Of insertParameterSQLite)
                            params.Add(New insertParameterSQLite With {.name = "@From", .value = "Head Coach " & CoachList.Item(TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1)).GetLastName})
                            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Your Scouting Duties"})
                            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 197})
                            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(i).TeamID})
                            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "seasonnotice"})
                            sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                            g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(sql, params, Nothing)
                        End If
                    End If

                    ' The sound is checked once per coach, after both possible inserts, so a coach
                    ' who gets two emails hears it once.
                    If CoachList.Item(i).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next i
        ElseIf League.GameDate = 365 Then
            'end of year
            For i = 1 To CoachList.Count
                ' End of year: every human coach and the commissioner get the same closing notice
                ' typed end season. This branch neither advances the date nor autosaves.
                If CoachList.Item(i).IsHuman Then
                    sBody = "Coach - another exciting season has come to an end. To move forward into the next season please click the advance button in the left side menu. After doing so please be patient while a few season ending tasks are performed. Your season will be saved automatically when all tasks are done."
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "End of Season"})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 365})
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(i).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "end season"})
                    sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                    g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(sql, params, Nothing)

                    If CoachList.Item(i).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next i

            ' The commissioner copy drops the leading "Coach -" but otherwise repeats the coaches'
            ' text.
            sBody = "Another exciting season has come to an end. To move forward into the next season please click the advance button in the left side menu. After doing so please be patient while a few season ending tasks are performed. Your season will be saved automatically when all tasks are done."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "End of Season"})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 365})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "end season"})
            sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

            g_commishDB.preparedInsert(sql, params, Nothing)

        End If

        ' Recruit reports are made on these fixed days, tested against the date left after any
        ' advance above. Days 99 and 155 reach this point unchanged from their branches.
        If League.GameDate = 29 Or League.GameDate = 64 Or League.GameDate = 99 Or League.GameDate = 127 Or League.GameDate = 155 Or League.GameDate = 190 Or League.GameDate = 218 Or League.GameDate = 246 Or League.GameDate = 281 Or League.GameDate = 309 Or League.GameDate = 337 Then
            tRecruitReports.CreateRecruitReports()
        End If

        ' Navigation is skipped entirely while SummerSkip is set. Otherwise the recruiting page
        ' reloads when it is the active form. On days 197 to 358 the current page is left as it
        ' is. On other days a loaded coach goes to the dashboard when on a team, or to the office
        ' when not.
        If SummerSkip = False Then
            If sActiveForm = "Recruit" Then
                g_webUI.GoToPage("recruiting.html", True)
            ElseIf League.GameDate >= 197 And League.GameDate <= 358 Then
                'do nothing
            Else
                ' UserLoaded 0 goes to the commissioner office. A negative value matches neither
                ' test and leaves the page unchanged.
                If UserLoaded > 0 Then
                    If CoachList.Item(UserLoaded).TeamID > 0 Then
                        g_webUI.GoToPage("dashboard.html", True)
                    Else
                        g_webUI.GoToPage("office.html", True)
                    End If
                ElseIf UserLoaded = 0 Then
                    g_webUI.GoToPage("commishoffice.html", True)
                End If

            End If
        End If
    End Sub

End Class
