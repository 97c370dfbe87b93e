' Handles the roster turnover step of end-of-season processing, working on the shared PlayerList,
' TeamList, RecruitList and CurrentStatsList collections. UndeclarePlayers gives some declaring
' players on teams that are not human owned a small chance to withdraw, which costs their team one
' free scholarship. UpdatePlayers ages every player and removes everyone still declaring. Where
' signed recruits would push a roster past 15, it releases non-scholarship players. It then reuses
' the freed PlayerList entries for signed recruits and writes an award row and a
' recruiting-history row for each one to g_gameDB. A withdrawal only keeps a player on his team if
' UndeclarePlayers runs before UpdatePlayers, because UpdatePlayers acts on whatever Declaring
' flags remain.
Imports System.Data.SQLite
Imports ElectricUI

Partial Public Class CEndSeason
    ''' <summary>
    ''' A player is only considered while he is declaring, has Experience below 4, has a team and
    ''' has CreditsPot under 1600. The withdrawal then needs a roll of 5 or less on RandomRange(1,
    ''' 100), a free scholarship on his team and a team that is not human owned. A withdrawn player
    ''' keeps his TeamID, so the later removal pass in UpdatePlayers leaves him on the roster.
    ''' </summary>
    Private Sub UndeclarePlayers()
        Dim i As Integer
        Dim emailCmd As String
        Dim strTemp As String
        Dim params As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        ' PlayerList is walked as a 1-based collection, as in every loop in this class.
        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                ' TeamID > 0 is tested here, one level above the TeamList lookups on the next
                ' line, because And evaluates every operand; players without a team never reach
                ' those lookups.
                If .Declaring And .Experience < 4 And .TeamID > 0 AndAlso .CreditsPot < 1600 Then
                    If RandomRange(1, 100) <= 5 And TeamList.Item(.TeamID).ScholarshipsAvail > 0 And TeamList.Item(.TeamID).HumanOwned = False Then
                        'undeclare player
                        .Declaring = False

                        ' The same condition required ScholarshipsAvail above zero, so taking back
                        ' one scholarship here can never drive the count below zero.
                        TeamList.Item(.TeamID).ScholarshipsAvail -= 1

                        'player informs team he is coming back and taking scholarship
                        'if team is human owned
                        If TeamList.Item(.TeamID).HumanOwned = True Then

                            If CoachList.Item(TeamList.Item(.TeamID).GetCoachID(1)).IsHuman Then
                                strTemp = "Coach - " & .GetFirstName() & " " & .GetLastName() & " has informed the school that he is withdrawing his name from the professional draft and will return to school next season. This means the scholarship freed up for him is now taken." & "<br><br><br>Athletic Director<br>" & TeamList.Item(.TeamID).GetSchoolName

                                'formerly g_gameDB.DBAddEmail
                                params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(i).GetFirstName & " " & PlayerList.Item(i).GetLastName})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = strTemp})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = 365})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).CoachID})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(1)).TeamID})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "return"})

                                emailCmd = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                g_ownerDB(CoachList.Item(TeamList.Item(.TeamID).GetCoachID(1)).CoachID).preparedInsert(emailCmd, params)

                                If CoachList.Item(TeamList.Item(.TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                    PlayNonLoopSound("app\sound\email.wav")
                                End If
                            End If

                            If CoachList.Item(TeamList.Item(.TeamID).GetCoachID(TeamList.Item(.TeamID).GetAssignedCoach(1))).IsHuman Then
                                strTemp = "Coach - " & .GetFirstName() & " " & .GetLastName() & " has informed the school that he is withdrawing his name from the professional draft and will return to school next season. This means the scholarship freed up for him is now taken." & "<br><br><br>Athletic Director<br>" & TeamList.Item(.TeamID).GetSchoolName

                                'formerly g_gameDB.DBAddEmail
                                params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(i).GetFirstName & " " & PlayerList.Item(i).GetLastName})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = strTemp})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = 365})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(TeamList.Item(PlayerList.Item(i).TeamID).GetAssignedCoach(1))).CoachID})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(PlayerList.Item(i).TeamID).GetCoachID(TeamList.Item(PlayerList.Item(i).TeamID).GetAssignedCoach(1))).TeamID})
                                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "return"})

                                emailCmd = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                g_ownerDB(CoachList.Item(TeamList.Item(.TeamID).GetCoachID(TeamList.Item(.TeamID).GetAssignedCoach(1))).CoachID).preparedInsert(emailCmd, params)
                            End If
                        End If
                    End If
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Runs in four passes over shared state: age every player, free the entries of declaring
    ''' players, cut non-scholarship players where incoming recruits would overflow a roster, then
    ''' refill freed entries with signed recruits. ReturnedPlayer is the handoff between the passes.
    ''' CurrentPlayers first counts the freed entries as they are added, then is reset and reused as
    ''' a read cursor while recruits claim them.
    ''' </summary>
    Private Sub UpdatePlayers()
        Dim pd As New CPlayerDev
        Dim i As Integer
        Dim j As Integer
        Dim highCount As Integer
        ' Holds the PlayerList positions freed this season, declared players first and cut players
        ' after them; position 0 is never written, because the counter is incremented before each
        ' store.
        Dim ReturnedPlayer(2500) As Integer
        Dim CurrentPlayers As Integer
        ' Per-team count of signed recruits, indexed by CommittedTeam; the team pass reads it for
        ' every index in TeamList, so TeamList must hold no more than 363 teams.
        Dim Recruits(363) As Integer
        Dim RankCount As Integer
        Dim params As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim cmd As String

        For i = 1 To 1800
            ReturnedPlayer(i) = 0
        Next i

        For i = 1 To 363
            Recruits(i) = 0
        Next i

        CurrentPlayers = 0

        ' Every signed recruit is counted toward his committed team before anyone is removed, so
        ' the cut pass below knows how many roster spots the incoming class needs.
        For i = 1 To RecruitList.Count
            If RecruitList.Item(i).Signed = True Then
                Recruits(RecruitList.Item(i).CommittedTeam) += 1
            End If
        Next i

        ' These three calls run before ages and experience are incremented, so they see each
        ' player's values from the season just finished.
        CheckForRecords()
        pd.InitializeDevelopment()

        CheckGrades()

        ' Increment age and experience
        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                .Age += 1
                ' Experience advances only for a player who was not redshirted and whose InjuryID
                ' is not 56; both redshirt flags are cleared afterwards whatever the outcome.
                If .Redshirt = False And .InjuryID <> 56 Then
                    .Experience += 1
                End If
                .Redshirt = False
                .RedshirtMed = False
                .Rhythm = 0
            End With
        Next i

        ' Have all the players exhaust their eligibility or go pro
        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                If .Declaring = True Then
                    ' Career records are checked while TeamID still names the player's team,
                    ' before it is zeroed at the end of this block.
                    CheckForCareerRecords(.PlayerID, .TeamID)

                    ' The list position i is stored rather than the player, because a recruit will
                    ' later overwrite this same PlayerList entry.
                    CurrentPlayers += 1
                    ReturnedPlayer(CurrentPlayers) = i

                    If .TeamID > 0 Then
                        ' The current-player slots and the depth chart each have 15 positions; the
                        ' loop does not stop at the first match, so every slot holding this
                        ' PlayerID is cleared.
                        For j = 1 To 15

                            If TeamList.Item(.TeamID).GetCurrentPlayers(j) = .PlayerID Then
                                TeamList.Item(.TeamID).SetCurrentPlayers(0, j)
                            End If

                            If TeamList.Item(.TeamID).GetDepthChart(j) = .PlayerID Then
                                TeamList.Item(.TeamID).SetDepthChart(0, j)
                            End If

                        Next j

                        TeamList.Item(.TeamID).NumPlayers -= 1

                        ' Experience was already incremented in the previous loop, so this
                        ' compares the new value: a player who entered the season at 3 is now 4
                        ' and frees his scholarship, while one who was at 4 is now 5 and frees
                        ' none.
                        If .Experience < 5 And .Scholarship = True Then
                            TeamList.Item(.TeamID).ScholarshipsAvail += 1
                        End If
                    End If

                    ' Zeroing TeamID detaches the entry; it stays in PlayerList until a recruit
                    ' reuses it.
                    .TeamID = 0

                End If
            End With
        Next i

        ' The TeamList index i doubles as the team ID used to index Recruits, so both must follow
        ' the same numbering.
        For i = 1 To TeamList.Count

            If Recruits(i) + TeamList.Item(i).NumPlayers > 15 Then

                ' RankCount is the overflow to remove. For example, 14 players on the roster plus
                ' 3 signed recruits gives 17, so up to 2 players are released.
                RankCount = (Recruits(i) + TeamList.Item(i).NumPlayers) - 15

                For j = 1 To RankCount

                    ' Each pass of j scans the depth chart from slot 15 back toward slot 1 and
                    ' releases the first player found without a scholarship. Scholarship players
                    ' are never cut here, and a pass that finds none releases nobody, leaving the
                    ' team above 15.
                    For highCount = 15 To 1 Step -1
                        If TeamList.Item(i).GetDepthChart(highCount) > 0 Then
                            ' The depth-chart value is used directly as a PlayerList index and is
                            ' also stored in ReturnedPlayer, while the declare pass matched slots
                            ' against PlayerID, so the code treats PlayerID and list position as
                            ' the same number.
                            If PlayerList.Item(TeamList.Item(i).GetDepthChart(highCount)).Scholarship = False Then
                                CurrentPlayers += 1
                                ReturnedPlayer(CurrentPlayers) = TeamList.Item(i).GetDepthChart(highCount)

                                PlayerList.Item(TeamList.Item(i).GetDepthChart(highCount)).TeamID = 0

                                'Update current players
                                For k As Integer = 1 To 15
                                    If TeamList.Item(i).GetCurrentPlayers(k) = TeamList.Item(i).GetDepthChart(highCount) Then
                                        TeamList.Item(i).SetCurrentPlayers(0, k)
                                        ' Setting k to 15 ends the loop after this iteration, so
                                        ' only the first matching slot is cleared.
                                        k = 15
                                    End If
                                Next

                                TeamList.Item(i).SetDepthChart(0, highCount)
                                TeamList.Item(i).NumPlayers -= 1
                                ' Setting highCount to 1 makes the Step -1 loop exit after this
                                ' iteration, so each pass of j releases at most one player.
                                highCount = 1
                            End If
                        End If
                    Next highCount

                Next j

            End If

        Next i

        ' The counter now reads ReturnedPlayer from the start, so recruits claim freed entries in
        ' the same order they were freed.
        CurrentPlayers = 0

        For i = 1 To RecruitList.Count
            ' Only signed recruits with a committed team are placed, and they are handled in
            ' RecruitList order.
            If RecruitList.Item(i).CommittedTeam > 0 And RecruitList.Item(i).Signed = True Then


                ' NumPlayers grows as recruits are placed, so once a team reaches 15 its later
                ' recruits are skipped and claim no entry. For example, a team at 13 with three
                ' signed recruits and no one it could cut takes the first two and skips the third.
                If TeamList.Item(RecruitList.Item(i).CommittedTeam).NumPlayers >= 15 Then
                    Continue For
                End If

                CurrentPlayers += 1
                TeamList.Item(RecruitList.Item(i).CommittedTeam).NumPlayers += 1

                For j = 1 To 15
                    ' The recruit goes into the first empty current-player slot, and setting j to
                    ' 15 stops the search so that only one slot is filled.
                    If TeamList.Item(RecruitList.Item(i).CommittedTeam).GetCurrentPlayers(j) = 0 Then
                        TeamList.Item(RecruitList.Item(i).CommittedTeam).SetCurrentPlayers(ReturnedPlayer(CurrentPlayers), j)
                        j = 15
                    End If
                Next j

                ' Every field of the reused entry is set explicitly, because the entry still holds
                ' the departed player's data; any field left out here would carry over from him.
                With PlayerList.Item(ReturnedPlayer(CurrentPlayers))
                    .Age = RecruitList.Item(i).Age
                    ' AttitudeC is 25 plus a RandomRange(0, 9) roll plus a tenth of the recruit's
                    ' interest in his new team, truncated by Int. For example, interest 87 and a
                    ' roll of 4 give 25 + 4 + 8 = 37.
                    .AttitudeC = RandomRange(0, 9) + 25 + Int(RecruitList.Item(i).GetInterest(RecruitList.Item(i).CommittedTeam) * 0.1)
                    If RecruitList.Item(i).Year = 0 Then ' Junior College

                        .AttitudeT = 0
                    Else
                        .AttitudeT = RandomRange(35, 55)
                    End If


                    .Country = RecruitList.Item(i).Country
                    .Consistency = RecruitList.Item(i).Consistency
                    .Credits = RecruitList.Item(i).Credits
                    .CreditsPot = RecruitList.Item(i).CreditsPot
                    .DayInjured = 0
                    .Declaring = False
                    .DepthC = False
                    .DepthPF = False
                    .DepthPG = False
                    .DepthSF = False
                    .DepthSG = False
                    .Destiny = RandomRange(1, 200)
                    .DoubleDoubles = 0
                    .Durability = RecruitList.Item(i).Durability
                    ' Experience is the recruit's Year plus one, so a Year 0 recruit starts at 1
                    ' and a Year 2 recruit starts at 3.
                    .Experience = RecruitList.Item(i).Year + 1

                    .GPA = RecruitList.Item(i).GPA

                    ' Only a Year above 1 marks the player as transferred; Year 0 and Year 1
                    ' recruits are not.
                    If RecruitList.Item(i).Year > 1 Then
                        .HasTransferred = True
                    Else
                        .HasTransferred = False
                    End If
                    .Height = RecruitList.Item(i).Height
                    .HighAssists = 0
                    .HighBlocks = 0
                    .HighPoints = 0
                    .HighRebounds = 0
                    .HighSteals = 0
                    .InjuryID = 0
                    .InjuryLength = 0

                    .JerseyNum = MakeJerseyNumber(RecruitList.Item(i).CommittedTeam, RecruitList.Item(i).Position)

                    .MonthG = 0
                    .MonthScore = 0
                    .Personality = RecruitList.Item(i).Personality
                    .PlayerOfGame = 0
                    .PlayerOfMonth = 0
                    .PlayerOfWeek = 0
                    ' Takes the recruit's fourth want, multiplies it by 10 and subtracts a
                    ' RandomRange(0, 9) roll; a want of 7 and a roll of 3 give 67.
                    .PlayingTime = (RecruitList.Item(i).GetPlayerWants(4) * 10) - RandomRange(0, 9)
                    .Popularity = RecruitList.Item(i).Popularity
                    .Position = RecruitList.Item(i).Position
                    .PrefDrive = RecruitList.Item(i).PrefDrive
                    .PrefDunk = RecruitList.Item(i).PrefDunk
                    .PrefJumper = RecruitList.Item(i).PrefJumper
                    .PrefPerim = RecruitList.Item(i).PrefPerim
                    .PrefPost = RecruitList.Item(i).PrefPost
                    .Redshirt = False
                    .RedshirtMed = False
                    .RedshirtUsed = False
                    .Rhythm = 0
                    .RookieOfMonth = 0
                    .SAT = RecruitList.Item(i).SAT
                    ' Copies the flag from the committed team's scholarship offer; a recruit
                    ' without one joins with Scholarship False and can be released by the cut pass
                    ' in a later season.
                    .Scholarship = RecruitList.Item(i).GetScholarshipOffer(RecruitList.Item(i).CommittedTeam)
                    ' Only rating slots 1 and 2 come from the recruit; the next loop zeroes slots
                    ' 3 and 4 so that the former occupant's values do not survive.
                    For j = 1 To 2
                        .SetAthletic(RecruitList.Item(i).GetAthletic(j), j)
                        .SetBballIQ(RecruitList.Item(i).GetBballIQ(j), j)
                        .SetBlock(RecruitList.Item(i).GetBlock(j), j)
                        .SetDefender(RecruitList.Item(i).GetDefender(j), j)
                        .SetDiscipline(RecruitList.Item(i).GetDiscipline(j), j)
                        .SetDrawFoul(RecruitList.Item(i).GetDrawFoul(j), j)
                        .SetDReb(RecruitList.Item(i).GetDReb(j), j)
                        .SetFG3(RecruitList.Item(i).GetFG3(j), j)
                        .SetFGD(RecruitList.Item(i).GetFGD(j), j)
                        .SetFGI(RecruitList.Item(i).GetFGI(j), j)
                        .SetFGJ(RecruitList.Item(i).GetFGJ(j), j)
                        .SetFT(RecruitList.Item(i).GetFT(j), j)
                        .SetHandling(RecruitList.Item(i).GetHandling(j), j)
                        .SetOReb(RecruitList.Item(i).GetOReb(j), j)
                        .SetPassing(RecruitList.Item(i).GetPassing(j), j)
                        .SetScoring(RecruitList.Item(i).GetScoring(j), j)
                        .SetSteal(RecruitList.Item(i).GetSteal(j), j)

                    Next j

                    For j = 3 To 4
                        .SetAthletic(0, j)
                        .SetBballIQ(0, j)
                        .SetBlock(0, j)
                        .SetDefender(0, j)
                        .SetDiscipline(0, j)
                        .SetDrawFoul(0, j)
                        .SetDReb(0, j)
                        .SetFG3(0, j)
                        .SetFGD(0, j)
                        .SetFGI(0, j)
                        .SetFGJ(0, j)
                        .SetFT(0, j)
                        .SetHandling(0, j)
                        .SetOReb(0, j)
                        .SetPassing(0, j)
                        .SetScoring(0, j)
                        .SetSteal(0, j)

                    Next j

                    .SetDisplayHeight(RecruitList.Item(i).GetDisplayHeight)
                    .SetFirstName(RecruitList.Item(i).GetFirstName)
                    .SetHighSchool(RecruitList.Item(i).GetHighSchool)
                    .SetHomeState(RecruitList.Item(i).GetHomeState)
                    .SetHomeTown(RecruitList.Item(i).GetHomeTown)
                    .SetLastName(RecruitList.Item(i).GetLastName)

                    ' All ten awareness slots are copied from the recruit, overwriting the former
                    ' occupant's values.
                    For j = 1 To 10
                        .SetDefenseAware(RecruitList.Item(i).GetDefenseAware(j), j)
                        .SetOffenseAware(RecruitList.Item(i).GetOffenseAware(j), j)
                    Next j

                    .SetPhoto(RecruitList.Item(i).GetBasePhoto)
                    .ModelNumber = RecruitList.Item(i).ModelNumber

                    ' Clears all four scouting slots for both credits and potential, since they
                    ' still hold results for the departed player.
                    For j = 1 To 4
                        .SetScoutedCredits(0, j)
                        .SetScoutedPotential(0, j)
                    Next j

                    .SubOut = 0

                    ' TeamID is set from the committed team here; both inserts below read it back
                    ' from this entry.
                    .TeamID = RecruitList.Item(i).CommittedTeam


                    .TimeInjured = 0
                    .TripleDoubles = 0
                    .WeekG = 0
                    .WeekScore = 0
                    .Weight = RecruitList.Item(i).Weight
                    .WorkEthic = RecruitList.Item(i).WorkEthic

                    ' Endurance is drawn from a band picked by the first Athletic rating, tested
                    ' from the highest tier down so the first match wins, and Position 3 or lower
                    ' gets the higher band in each tier. For example, Athletic 85 gives
                    ' RandomRange(85, 94) at Position 2 and RandomRange(80, 89) at Position 4.
                    If .GetAthletic(1) >= 90 Then
                        If .Position <= 3 Then
                            .Endurance = RandomRange(90, 99)
                        Else
                            .Endurance = RandomRange(80, 94)
                        End If
                    ElseIf .GetAthletic(1) >= 80 Then
                        If .Position <= 3 Then
                            .Endurance = RandomRange(85, 94)
                        Else
                            .Endurance = RandomRange(80, 89)
                        End If
                    ElseIf .GetAthletic(1) >= 65 Then
                        If .Position <= 3 Then
                            .Endurance = RandomRange(80, 89)
                        Else
                            .Endurance = RandomRange(75, 84)
                        End If
                    ElseIf .GetAthletic(1) >= 50 Then
                        If .Position <= 3 Then
                            .Endurance = RandomRange(75, 84)
                        Else
                            .Endurance = RandomRange(70, 79)
                        End If
                    Else

                        If .Position <= 3 Then
                            .Endurance = RandomRange(70, 79)
                        Else
                            .Endurance = RandomRange(60, 74)
                        End If
                    End If

                    ' TotalPIDs is only incremented after both inserts at the end of this
                    ' recruit's block, so the player and both rows share this ID and the next
                    ' recruit gets the following number.
                    .UniquePID = League.TotalPIDs + 1

                    'add award and history
                    params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(ReturnedPlayer(CurrentPlayers)).UniquePID})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(ReturnedPlayer(CurrentPlayers)).GetFirstName & " " & PlayerList.Item(ReturnedPlayer(CurrentPlayers)).GetLastName})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    ' The award text embeds the recruit's first WSSN rank; a rank of 12 becomes
                    ' "Ranked #12 nationally by WSSN".
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@AwardName", .value = "Ranked #" & RecruitList.Item(i).GetWSSNRank(1) & " nationally by WSSN"})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(ReturnedPlayer(CurrentPlayers)).TeamID})

                    cmd = "INSERT INTO Awards (PlayerID, PlayerName, Season, AwardName, TeamID) VALUES (@PlayerID, @PlayerName, @Season, @AwardName, @TeamID)"
                    g_gameDB.preparedInsert(cmd, params)

                    ' A fresh parameter list is built for this insert, because the previous list
                    ' still carries the award parameters.
                    params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@UniqueID", .value = PlayerList.Item(ReturnedPlayer(CurrentPlayers)).UniquePID})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(ReturnedPlayer(CurrentPlayers)).TeamID})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@FirstName", .value = PlayerList.Item(ReturnedPlayer(CurrentPlayers)).GetFirstName})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@LastName", .value = PlayerList.Item(ReturnedPlayer(CurrentPlayers)).GetLastName})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@WSSNRank", .value = RecruitList.Item(i).GetWSSNRank(1)})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@NXTRank", .value = RecruitList.Item(i).GetNationalRank(1)})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@HomeCity", .value = RecruitList.Item(i).GetHomeTown})
                    params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@HomeState", .value = RecruitList.Item(i).GetHomeState})

                    cmd = "INSERT INTO RecruitingHistory (UniqueID, TeamID, Season, FirstName, LastName, WSSNRank, NXTRank, HomeCity, HomeState) VALUES (@UniqueID, @TeamID, @Season, @FirstName, @LastName, @WSSNRank, @NXTRank, @HomeCity, @HomeState)"
                    g_gameDB.preparedInsert(cmd, params)

                End With

                ' CurrentStatsList is indexed by the same position as PlayerList, so the reused
                ' entry's stat line is reset along with the player.
                With CurrentStatsList.Item(ReturnedPlayer(CurrentPlayers))
                    .DoubleDoubles = 0
                    .TripleDoubles = 0
                End With

                ' Only placed recruits reach this line, so recruits skipped for a full roster use
                ' up no ID.
                League.TotalPIDs += 1
            End If

        Next i

    End Sub


End Class
