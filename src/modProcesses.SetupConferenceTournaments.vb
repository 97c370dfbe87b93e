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
    ''' Board(TeamID).brq request, written by CreateBoardBinary; a human team that sent no file gets the
    ''' default request 2 (budget), as yearendtasks and AdvanceClick use. Each owner's Tasks(TeamID).tsk
    ''' pitches are settled too, all before any board decision. BoardActions then decides every team's
    ''' board request with those requests, mails each human coach the answer naming that team's own
    ''' request, and runs recruiting, which moves the date on to 365.
    ''' </summary>
    Sub MPBoardRun()
        Dim X As Integer, iNum As Integer
        Dim sFile As String
        Dim oBoard As Board_Type
        Dim oPitch As Pitch_Type
        Dim iTeamRequest(TeamList.Count) As Integer

        For X = 1 To TeamList.Count
            If TeamList.Item(X).HumanOwned And CoachList.Item(TeamList.Item(X).GetCoachID(1)).IsHuman Then
                iTeamRequest(X) = 2
                sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Board" & TeamList.Item(X).TeamID & ".brq"
                If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Normal) <> "" Then
                    FileOpen(7, sFile, OpenMode.Binary, OpenAccess.Read)
                    FileGet(7, oBoard)
                    If TeamList.Item(X).TeamID = oBoard.TeamID Then iTeamRequest(X) = oBoard.Request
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
        Next X
        '
        BoardActions(2, iTeamRequest)
    End Sub
End Module
