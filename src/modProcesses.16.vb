Imports ElectricUI.Au.DataAccess

Partial Module modProcesses
    ''' <summary>
    ''' Builds every conference tournament on GameDate 309, the day after conference play ends. The
    ''' first round is today's list (GameDate - 196, list 113) and each later round is the next day,
    ''' because UpdateConferenceTournaments fills a round from the day before. Teams are seeded by
    ''' ConfWins with CSchedule.SortConferenceByConfWins, the sort InitializePostSeasonSchedules
    ''' ranks conferences with. Games carry TournamentNumber = ConferenceID + 19. A game keyed by
    ''' its home seed ("3-0") has its home team set and its visitor left for the updater; "0-0" is a
    ''' placeholder the updater fills whole. Within a day the games go in the order the bracket pages
    ''' number them.
    ''' </summary>
    Sub SetupConferenceTournaments()
        Dim i As Integer
        Dim j As Integer
        Dim d As Integer
        Dim g As Integer
        Dim vGameNo As Integer
        Dim vHolder(0 To 18) As Integer, vHold2(0 To 18) As Integer
        Dim sBracket As String
        Dim sDays() As String
        Dim sGames() As String
        Dim sSeeds() As String
        Dim Q2 As clsSchedule

        ' New games are numbered on from the highest GameNo, as in InitializePostSeasonSchedules.
        vGameNo = CSchedule.HighestGameNo()

        For i = 1 To ConferenceList.Count
            If ConferenceList.Item(i).ConfTourn = True Then
                CSchedule.SortConferenceByConfWins(i, vHolder, vHold2)

                ' Days are split by "|", games by "," and home-visitor seeds by "-".
                Select Case ConferenceList.Item(i).GetTournType
                    Case "4a"
                        sBracket = "1-4,2-3|0-0"
                    Case "6a"
                        sBracket = "3-6,4-5|1-0,2-0|0-0"
                    Case "7a"
                        sBracket = "2-7,3-6,4-5|1-0,0-0|0-0"
                    Case "8a"
                        sBracket = "1-8,2-7,3-6,4-5|0-0,0-0|0-0"
                    Case "8b", "8c"
                        sBracket = "5-8,6-7|3-0,4-0|1-0,2-0|0-0"
                    Case "9a"
                        sBracket = "8-9|1-0,2-7,3-6,4-5|0-0,0-0|0-0"
                    Case "9b"
                        sBracket = "4-9,5-8,6-7|3-0,0-0|1-0,2-0|0-0"
                    Case "10a"
                        sBracket = "5-10,6-9,7-8|2-0,3-0,4-0|1-0,0-0|0-0"
                    Case "10b"
                        sBracket = "7-10,8-9|1-0,2-0,3-6,4-5|0-0,0-0|0-0"
                    Case "11a", "11b"
                        sBracket = "6-11,7-10,8-9|1-0,2-0,3-0,4-5|0-0,0-0|0-0"
                    Case "12a", "12b"
                        sBracket = "5-12,6-11,7-10,8-9|1-0,2-0,3-0,4-0|0-0,0-0|0-0"
                    Case "13a", "13b"
                        sBracket = "4-13,5-12,6-11,7-10,8-9|1-0,2-0,3-0,0-0|0-0,0-0|0-0"
                    Case "14a", "14b"
                        sBracket = "11-14,12-13|5-0,6-0,7-10,8-9|1-0,2-0,3-0,4-0|0-0,0-0|0-0"
                    Case "15a"
                        sBracket = "10-15,11-14,12-13|5-0,6-0,7-0,8-9|1-0,2-0,3-0,4-0|0-0,0-0|0-0"
                    Case Else
                        ' UpdateConferenceTournaments plays no other format.
                        sBracket = ""
                End Select

                If sBracket <> "" Then
                    sDays = Split(sBracket, "|")
                    For d = 0 To UBound(sDays)
                        sGames = Split(sDays(d), ",")
                        For g = 0 To UBound(sGames)
                            sSeeds = Split(sGames(g), "-")
                            Q2 = New clsSchedule
                            Q2.GameDate = League.GameDate - 196 + d
                            ' vHolder(0) is always 0, so seed 0 leaves the side empty.
                            Q2.Home = vHolder(CInt(sSeeds(0)))
                            Q2.HomeSeed = CInt(sSeeds(0))
                            Q2.Locked = True
                            Q2.Tournament = True
                            Q2.TournamentNumber = ConferenceList.Item(i).ConferenceID + 19
                            Q2.Visitor = vHolder(CInt(sSeeds(1)))
                            Q2.VisitorSeed = CInt(sSeeds(1))
                            vGameNo = vGameNo + 1
                            Q2.GameNo = vGameNo
                            ScheduleList(Q2.GameDate).Add(Q2)
                        Next g
                    Next d
                End If
            End If
        Next i

        'Update Progress
        g_iProgress = 1
    End Sub

    ''' <summary>
    ''' The commissioner's board run for a multiplayer league (day 358). It reads each owner's
    ''' Board(TeamID).brq request, written by CreateBoardBinary, and then decides every team's board
    ''' request the way BoardActions does in single player. A human team that sent no file gets the
    ''' default request 2 (budget), as yearendtasks and AdvanceClick use. The email names each team's
    ''' own request. Each owner's Tasks(TeamID).tsk pitches are settled too. Recruiting is then run, which moves the date on to 365.
    ''' </summary>
    Sub MPBoardRun()
        Dim X As Integer, iRequest As Integer, iChance As Integer, iNum As Integer
        Dim iHistoPres As Integer, iBudget As Integer, iTBudget As Integer
        Dim SuccessCheck As Boolean, BudgetCheck As Boolean
        Dim sFile As String, sRequest As String, sReason As String
        Dim emailMsg As String, sSQLEmail As String
        Dim oBoard As Board_Type
        Dim oPitch As Pitch_Type
        Dim insertParams As List(Of insertParameterSQLite)
        Dim CR As New CRecruiting

        sReason = ""
        For X = 1 To TeamList.Count
            SuccessCheck = False
            If Not TeamList.Item(X).HumanOwned Or Not CoachList.Item(TeamList.Item(X).GetCoachID(1)).IsHuman Then
                iChance = RandomRange(1, 10)
                If iChance <= 5 Then
                    iRequest = 1
                ElseIf iChance <= 9 Then
                    iRequest = 2
                Else
                    iRequest = 3
                End If
            Else
                iRequest = 2
                sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Board" & TeamList.Item(X).TeamID & ".brq"
                If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Normal) <> "" Then
                    FileOpen(7, sFile, OpenMode.Binary, OpenAccess.Read)
                    FileGet(7, oBoard)
                    If TeamList.Item(X).TeamID = oBoard.TeamID Then iRequest = oBoard.Request
                    FileClose(7)
                    Kill(sFile)
                End If
                ' The owner's Tasks(TeamID).tsk, written by CreateEndTasksBinary, is settled as yearendtasks
                ' settles the pitches in single player, for the team's coach.
                sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Tasks" & TeamList.Item(X).TeamID & ".tsk"
                If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Normal) <> "" Then
                    oPitch.Initialize()
                    FileOpen(7, sFile, OpenMode.Binary, OpenAccess.Read)
                    FileGet(7, oPitch)
                    FileClose(7)
                    Kill(sFile)
                    For iNum = 1 To 15
                        TaskPlayer(iNum) = oPitch.MPTaskPlayer(iNum)
                        TaskID(iNum) = oPitch.MPTaskID(iNum)
                    Next iNum
                    UserLoaded = TeamList.Item(X).GetCoachID(1)
                    Call New yearendtasks().EvaluatePitches()
                    UserLoaded = 0
                End If
            End If
            If iRequest = 1 Then
                sRequest = "facility upgrades"
            ElseIf iRequest = 2 Then
                sRequest = "a budget increase"
            Else
                sRequest = "a little more time to meet the team's goals"
            End If
            '
            'Board facility reduction
            iChance = RandomRange(1, 100)
            If TeamList.Item(X).Facilities >= 12 Then
                If iChance <= 10 Then
                    TeamList.Item(X).Facilities = TeamList.Item(X).Facilities - 1
                End If
            Else
                If iChance <= 20 And TeamList.Item(X).Facilities > 1 Then
                    TeamList.Item(X).Facilities = TeamList.Item(X).Facilities - 1
                End If
            End If

            If iRequest = 1 Then
                'facility upgrade request
                If TeamList.Item(X).WinPct >= 500 And TeamList.Item(X).Facilities < 12 Then
                    If TeamList.Item(X).Facilities <= 3 Then
                        iChance = Int(30 + TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige)
                        iNum = RandomRange(1, 100)
                        If iNum <= iChance Then
                            TeamList.Item(X).Facilities = TeamList.Item(X).Facilities + 3
                            SuccessCheck = True
                        End If
                    ElseIf TeamList.Item(X).Facilities <= 6 Then
                        iChance = Int((20 + TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige) / 2)
                        iNum = RandomRange(1, 100)
                        If iNum <= iChance Then
                            TeamList.Item(X).Facilities = TeamList.Item(X).Facilities + 3
                            SuccessCheck = True
                        End If
                    ElseIf TeamList.Item(X).Facilities <= 9 Then
                        iChance = Int((10 + TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige) / 4)
                        iNum = RandomRange(1, 100)
                        If iNum <= iChance Then
                            TeamList.Item(X).Facilities = TeamList.Item(X).Facilities + 2
                            SuccessCheck = True
                        End If
                    Else
                        iChance = Int((TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige) / 4)
                        iNum = RandomRange(1, 100)
                        If iNum <= iChance Then
                            TeamList.Item(X).Facilities = TeamList.Item(X).Facilities + 1
                            SuccessCheck = True
                        End If
                    End If
                    If Not SuccessCheck Then
                        sReason = "We think the facilities are appropriate for this program. If you grow the prestige of the program we may reconsider."
                    End If
                Else
                    If TeamList.Item(X).WinPct < 500 Then
                        sReason = "We are not putting that kind of money into a losing program."
                    Else
                        sReason = "We think the facilities are in great shape already and don't see the reason to upgrade them further."
                    End If
                End If
            ElseIf iRequest = 2 Then
                'budget increase request
                BudgetCheck = False
                If TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige >= 40 Then
                    If TeamList.Item(X).WinPct >= 500 Then
                        BudgetCheck = True
                    End If
                Else
                    If TeamList.Item(X).WinPct >= 400 Then
                        BudgetCheck = True
                    End If
                End If
                iTBudget = TeamList.Item(X).OrigBudget

                If (TeamList.Item(X).CurrentBudget / TeamList.Item(X).OrigBudget < 0.1) And BudgetCheck Then
                    iChance = RandomRange(1, 100)
                    If iChance <= 35 Then
                        iHistoPres = TeamList.Item(X).HistoricalPrestige
                        If iHistoPres < 15 And iHistoPres >= 0 Then
                            iBudget = CInt(iHistoPres * 2000 + 125000)
                        ElseIf iHistoPres < 0 Then
                            iBudget = CInt((11 - ((iHistoPres) * -1)) * 7500 + 50000)
                        ElseIf iHistoPres < 50 Then
                            iBudget = CInt(((iHistoPres - 15) * 2250) + 155000)
                        ElseIf iHistoPres < 70 Then
                            iBudget = CInt(((iHistoPres - 50) * 5000) + 231000)
                        Else
                            iBudget = CInt(((iHistoPres - 70) * 10000) + 400000)
                        End If
                        If iBudget > TeamList.Item(X).OrigBudget Then
                            TeamList.Item(X).OrigBudget = iBudget
                            SuccessCheck = True
                        Else
                            TeamList.Item(X).OrigBudget = Int(TeamList.Item(X).OrigBudget * 1.05)
                            SuccessCheck = True
                        End If
                    Else
                        sReason = "We think you're doing just fine with the budget you already have."
                    End If
                Else
                    If Not BudgetCheck Then
                        sReason = "We see no reason to increase the budget with the kind of results you are getting."
                    Else
                        sReason = "We don't see the need to increase the budget when you didn't even use most of what you already have."
                    End If
                End If
            ElseIf iRequest = 3 Then
                'extra time
                If CoachList.Item(TeamList.Item(X).GetCoachID(1)).FireRating <= 6 Then
                    iChance = Int(TeamList.Item(X).WinPct / 100)
                    iNum = RandomRange(1, 10)
                    If iNum <= iChance Then
                        CoachList.Item(TeamList.Item(X).GetCoachID(1)).FireRating = CoachList.Item(TeamList.Item(X).GetCoachID(1)).FireRating + 1
                        SuccessCheck = True
                    Else
                        sReason = "We don't see the reason to give you any extra considerations. We will judge you based on what was expected of you."
                    End If
                Else
                    sReason = "We already have all the confidence in the world in you. Keep up the good work."
                End If
            End If
            '
            'email coach with the board's answer
            If CoachList.Item(TeamList.Item(X).GetCoachID(1)).IsHuman Then
                insertParams = New List(Of insertParameterSQLite)()
                insertParams.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                If SuccessCheck Then
                    insertParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Request Approved"})
                    If iRequest = 2 Then
                        emailMsg = "Coach - the school's board of directors has approved your request for " & sRequest & ". The budget will increase from $" & Format(iTBudget, "0,000") & " to $" & (Format(TeamList.Item(X).OrigBudget, "0,000") & ". Congratulations and good luck next season!<br><br><br>Athletic Director<br>" & TeamList.Item(X).GetSchoolName)
                    Else
                        emailMsg = "Coach - the school's board of directors has approved your request for " & sRequest & ". Congratulations and good luck next season!<br><br><br>Athletic Director<br>" & TeamList.Item(X).GetSchoolName
                    End If
                    insertParams.Add(New insertParameterSQLite With {.name = "@Type", .value = ("requestapproved")})
                Else
                    insertParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Request Denied"})
                    emailMsg = "Coach - the school's board of directors has denied your request for " & sRequest & ". The following is the reason they gave for denying the request.<br><br>" & sReason & "<br><br><br>Athletic Director<br>" & TeamList.Item(X).GetSchoolName
                    insertParams.Add(New insertParameterSQLite With {.name = "@Type", .value = ("requestdenied")})
                End If
                insertParams.Add(New insertParameterSQLite With {.name = "@Message", .value = (emailMsg)})
                insertParams.Add(New insertParameterSQLite With {.name = "@Day", .value = (364)})
                insertParams.Add(New insertParameterSQLite With {.name = "@CoachID", .value = (CoachList.Item(TeamList.Item(X).GetCoachID(1)).CoachID)})
                insertParams.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@Read", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@Player", .value = (0)})
                insertParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = (CoachList.Item(TeamList.Item(X).GetCoachID(1)).TeamID)})

                sSQLEmail = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList.Item(TeamList.Item(X).GetCoachID(1)).CoachID).preparedInsert(sSQLEmail, insertParams, Nothing)
            End If
        Next X
        '
        CR.InitializeRecruiting(True)
    End Sub
End Module
