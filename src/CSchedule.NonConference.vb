' Builds the non-conference part of a season schedule and can later clear the result fields of
' every scheduled game. SetupNonConference first sets each team's remaining game count in
' iGamesNeeded and closes weeks 7 and 8 in the three availability grids according to conference
' type. It then places locked rivalry games on date 31 and draws random cross-conference
' opponents, human-owned teams before all others. Each pairing updates iGamesNeeded, the per-team
' opponent lists in iGamesScheduled, the bAvail grids, iTotalCount and the per-date lists in
' ScheduleList, so later pairings see earlier ones. HasOpenRival ends a team's draw once no legal
' opponent with a shared open week remains, and CompleteSchedule zeroes statistics on games stored
' on dates 1 to 142.
Partial Public Class CSchedule

    ''' <summary>
    ''' Runs three passes over shared state: quota setup per team, rivalry games, then the random
    ''' draw. The draw depends on the quotas and closed weeks from the first pass. It also depends
    ''' on the rivalry pass having already entered rivals in iGamesScheduled, which keeps a rival
    ''' from being drawn a second time.
    ''' </summary>
    Private Sub SetupNonConference()
        Dim bCanContinue As Boolean
        Dim bSplitSchedule As Boolean
        Dim iRival As Integer
        Dim iTempDate As Integer
        Dim iCount, k, i As Integer
        Dim bFound As Boolean
        Dim iYearSeq As Integer
        Dim X(2) As Integer
        Dim iRand, iWeek, iTempHome As Integer
        Dim j As Boolean
        Dim iHomeGames As Integer
        Dim hScheduleItem As clsSchedule

        ' Each team's conference type sets its game quota and decides whether weeks 7 and 8 stay
        ' open for the draw.
        For iCount = 1 To TeamList.Count

            ' Type codes are compared as exact strings; only the independent code is accepted in
            ' two letter cases.
            If ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "8a" Then
                bCanContinue = True
                bSplitSchedule = True
                iGamesNeeded(iCount) = 14
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "9a" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 12
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "10a" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 10
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "10b" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 12
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "11a" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 12
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "11b" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 10
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "11c" Then
                bCanContinue = True
                bSplitSchedule = True
                iGamesNeeded(iCount) = 14
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "11d" Then
                bCanContinue = False
                bSplitSchedule = False
                iGamesNeeded(iCount) = 8
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "12a" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 12
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "12b" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 12
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "12c" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 10
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "12d" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 14
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "12e" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 12
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "12f" Then
                bCanContinue = False
                bSplitSchedule = False
                iGamesNeeded(iCount) = 10
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "12g" Then
                bCanContinue = False
                bSplitSchedule = False
                iGamesNeeded(iCount) = 8
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "13a" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 12
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "13b" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 10
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "13c" Then
                bCanContinue = False
                bSplitSchedule = False
                iGamesNeeded(iCount) = 8
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "14a" Then
                bCanContinue = True
                bSplitSchedule = True
                iGamesNeeded(iCount) = 12
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "14b" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 10
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "14c" Then
                bCanContinue = False
                bSplitSchedule = False
                iGamesNeeded(iCount) = 8
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "14d" Then
                bCanContinue = False
                bSplitSchedule = False
                iGamesNeeded(iCount) = 12
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "15a" Then
                bCanContinue = True
                bSplitSchedule = False
                iGamesNeeded(iCount) = 10
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "15b" Then
                bCanContinue = False
                bSplitSchedule = False
                iGamesNeeded(iCount) = 8
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "16a" Or ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "16b" Then
                bCanContinue = True
                bSplitSchedule = True
                iGamesNeeded(iCount) = 10
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "18a" Then
                bCanContinue = False
                bSplitSchedule = False
                iGamesNeeded(iCount) = 8
            ElseIf ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "Ind" Or ConferenceList.Item(TeamList.Item(iCount).ConferenceID).GetConfType = "ind" Then
                bCanContinue = True
                bSplitSchedule = True
                iGamesNeeded(iCount) = 14
            End If

            ' When bCanContinue is false, week 7 is closed in all three slot sets, so the draw
            ' never places this team there; the draw pairs two teams only where the same week is
            ' open in the same set for both.
            If Not bCanContinue Then
                bAvail1(iCount, 7) = False
                bAvail2(iCount, 7) = False
                bAvail3(iCount, 7) = False
            End If
            ' Likewise, when bSplitSchedule is false, week 8 is closed in all three sets.
            If Not bSplitSchedule Then
                bAvail1(iCount, 8) = False
                bAvail2(iCount, 8) = False
                bAvail3(iCount, 8) = False
            End If

            ' A team with bInTourn false gets one more game, so a "10a" team not in a tournament
            ' ends up with a quota of 11.
            If Not bInTourn(iCount) Then iGamesNeeded(iCount) = iGamesNeeded(iCount) + 1

        Next iCount

        '<if they are a traditional rival this year, schedule that game now>
        If League.SeasonID Mod 2 > 0 Then
            For iCount = 1 To TeamList.Count
                ' The NCRival > iCount test skips the pair when it is reached again from the
                ' rival's side.
                If TeamList.Item(iCount).NCRival > 0 And TeamList.Item(iCount).NCRival > iCount Then
                    iRival = TeamList.Item(iCount).NCRival
                    iGamesNeeded(iCount) = iGamesNeeded(iCount) - 1
                    iGamesNeeded(iRival) = iGamesNeeded(iRival) - 1

                    ' Puts the rival in the first empty slot of the team's 20 opponent slots.
                    ' Setting i to 20 ends the loop after this pass, because Next then moves i
                    ' past its limit. If all 20 slots are full, nothing is recorded.
                    For i = 1 To 20
                        If iGamesScheduled(iCount, i) = 0 Then
                            iGamesScheduled(iCount, i) = iRival
                            i = 20
                        End If
                    Next

                    For i = 1 To 20
                        If iGamesScheduled(iRival, i) = 0 Then
                            iGamesScheduled(iRival, i) = iCount
                            i = 20
                        End If
                    Next

                    'add rivalry game
                    hScheduleItem = New clsSchedule
                    ' Date 31 falls in week 5 under the (week - 1) * 7 + day layout the draw uses
                    ' (28 + 3). Week 5 of slot set 1 is therefore closed for both teams so the
                    ' draw places nothing else there.
                    iTempDate = 31

                    bAvail1(iCount, 5) = False
                    bAvail1(iRival, 5) = False
                    hScheduleItem.GameDate = iTempDate
                    hScheduleItem.HomeSeed = 0
                    ' Locked is set on rivalry games; drawn games get Locked False.
                    hScheduleItem.Locked = True
                    hScheduleItem.Tournament = False
                    hScheduleItem.TournamentNumber = 0
                    hScheduleItem.VisitorSeed = 0
                    hScheduleItem.Home = iCount
                    hScheduleItem.Visitor = iRival
                    ' iTotalCount is the running game number across all scheduling passes, so
                    ' numbering continues after any games already filed.
                    iTotalCount += 1
                    hScheduleItem.GameNo = iTotalCount
                    ScheduleList(iTempDate).Add(hScheduleItem)
                End If
            Next iCount
        Else
            ' Mirrors the odd-season pass; here iCount is the higher index and hosts.
            For iCount = TeamList.Count To 1 Step -1
                If TeamList.Item(iCount).NCRival > 0 And TeamList.Item(iCount).NCRival < iCount Then
                    iRival = TeamList.Item(iCount).NCRival
                    iGamesNeeded(iCount) = iGamesNeeded(iCount) - 1
                    iGamesNeeded(iRival) = iGamesNeeded(iRival) - 1

                    For i = 1 To 20
                        If iGamesScheduled(iCount, i) = 0 Then
                            iGamesScheduled(iCount, i) = iRival
                            i = 20
                        End If
                    Next

                    For i = 1 To 20
                        If iGamesScheduled(iRival, i) = 0 Then
                            iGamesScheduled(iRival, i) = iCount
                            i = 20
                        End If
                    Next

                    'add rivalry game
                    hScheduleItem = New clsSchedule
                    iTempDate = 31

                    bAvail1(iCount, 5) = False
                    bAvail1(iRival, 5) = False
                    hScheduleItem.GameDate = iTempDate
                    hScheduleItem.HomeSeed = 0
                    hScheduleItem.Locked = True
                    hScheduleItem.Tournament = False
                    hScheduleItem.TournamentNumber = 0
                    hScheduleItem.VisitorSeed = 0
                    hScheduleItem.Home = iCount
                    hScheduleItem.Visitor = iRival
                    iTotalCount += 1
                    hScheduleItem.GameNo = iTotalCount
                    ScheduleList(iTempDate).Add(hScheduleItem)
                End If
            Next iCount
        End If

        ' Pass k = 1 handles human-owned teams and k = 2 the rest, so human teams pick first from
        ' the open weeks. VB binds And tighter than Or, so the test reads (owned And k = 1) Or
        ' (not owned And k = 2).
        For k = 1 To 2
            For iCount = 1 To TeamList.Count
                If TeamList.Item(iCount).HumanOwned And k = 1 Or Not TeamList.Item(iCount).HumanOwned And k = 2 Then

                    ' Home-game target from the remaining quota: with 11 games needed, Int(11 / 2)
                    ' = 5, which gives 8 for levels below 3, 6 for level 3 and 4 for levels above
                    ' 3. The target is local to iCount's turn; hosting a game does not change the
                    ' rival's own count.
                    If TeamList.Item(iCount).ScheduleLevel < 3 Then
                        iHomeGames = Int(iGamesNeeded(iCount) / 2) + 3
                    ElseIf TeamList.Item(iCount).ScheduleLevel = 3 Then
                        iHomeGames = Int(iGamesNeeded(iCount) / 2) + 1
                    Else
                        iHomeGames = Int(iGamesNeeded(iCount) / 2) - 1
                    End If

                    ' Draws until the quota is met or HasOpenRival finds no opponent that could
                    ' ever be accepted. That check is what keeps the inner search loop from
                    ' running without end.
                    Do While iGamesNeeded(iCount) > 0
                        If Not HasOpenRival(iCount) Then Exit Do
                        bFound = False
                        iWeek = 0
                        iTempHome = 0
                        iYearSeq = 0

                        ' iYearSeq counts attempts for this one game. After 500 attempts the
                        ' prestige filter stops rejecting and the quota rule loosens, and after
                        ' 750 it loosens again, so the opponent HasOpenRival found is eventually
                        ' accepted.
                        Do While Not bFound
                            iYearSeq += 1
                            ' The draw can return the team itself or a conference mate; the
                            ' eligibility test below rejects both.
                            iRival = RandomRange(1, TeamList.Count())
                            bFound = True
                            ' Rejects any opponent already in the team's list, including its
                            ' rivalry opponent.
                            For i = 1 To 20
                                If iGamesScheduled(iCount, i) = iRival Then bFound = False
                            Next i
                            ' Prestige is CurrentPrestige plus HistoricalPrestige, and the gap is
                            ' own minus rival. During the first 500 attempts, a gap outside the
                            ' level's window is rejected unless RandomRange(1, 100) returns 1.
                            If bFound Then  'check prestige match
                                ' Level 3 accepts gaps from -60 to 60. Own 150 against rival 80
                                ' gives a gap of 70, which is normally rejected.
                                If TeamList.Item(iCount).ScheduleLevel = 3 Then

                                    If (TeamList.Item(iCount).CurrentPrestige + TeamList.Item(iCount). _
                                    HistoricalPrestige - TeamList.Item(iRival).CurrentPrestige - _
                                    TeamList.Item(iRival).HistoricalPrestige > 60 Or TeamList.Item(iCount). _
                                    CurrentPrestige + TeamList.Item(iCount).HistoricalPrestige - _
                                    TeamList.Item(iRival).CurrentPrestige - TeamList.Item(iRival). _
                                    HistoricalPrestige < -60) Then
                                        iRand = RandomRange(1, 100)
                                        If iRand > 1 And iYearSeq <= 500 Then bFound = False
                                    End If

                                ElseIf TeamList.Item(iCount).ScheduleLevel = 1 Or TeamList.Item(iCount). _
                                ScheduleLevel = 5 Then
                                    If (TeamList.Item(iCount).CurrentPrestige + TeamList.Item(iCount). _
                                    HistoricalPrestige - TeamList.Item(iRival).CurrentPrestige - _
                                    TeamList.Item(iRival).HistoricalPrestige > 60 Or TeamList.Item(iCount). _
                                    CurrentPrestige + TeamList.Item(iCount).HistoricalPrestige - _
                                    TeamList.Item(iRival).CurrentPrestige - TeamList.Item(iRival). _
                                    HistoricalPrestige < -20) Then
                                        iRand = RandomRange(1, 100)
                                        If iRand > 1 And iYearSeq <= 500 Then bFound = False
                                    End If

                                ElseIf TeamList.Item(iCount).ScheduleLevel = 2 Or TeamList.Item(iCount). _
                                ScheduleLevel = 4 Then
                                    If (TeamList.Item(iCount).CurrentPrestige + TeamList.Item(iCount). _
                                    HistoricalPrestige - TeamList.Item(iRival).CurrentPrestige - _
                                    TeamList.Item(iRival).HistoricalPrestige > 40 Or TeamList.Item(iCount). _
                                    CurrentPrestige + TeamList.Item(iCount).HistoricalPrestige - _
                                    TeamList.Item(iRival).CurrentPrestige - TeamList.Item(iRival). _
                                    HistoricalPrestige < -60) Then
                                        iRand = RandomRange(1, 100)
                                        If iRand > 1 And iYearSeq <= 500 Then bFound = False
                                    End If
                                End If

                            End If

                            ' Self and same-conference draws are always rejected. Up to attempt
                            ' 500 the rival must still need a game. Up to 750 it may end one game
                            ' over its quota (needed 0 becomes -1) but must not be in a
                            ' tournament; after that it may end two games over.
                            If bFound Then 'if prestige match found, check the rival's eligibility
                                If iRival = iCount Or TeamList.Item(iCount).ConferenceID = TeamList.Item(iRival). _
                                ConferenceID Then
                                    bFound = False
                                ElseIf iYearSeq <= 500 Then
                                    If iGamesNeeded(iRival) <= 0 Then bFound = False
                                ElseIf iYearSeq <= 750 Then
                                    If iGamesNeeded(iRival) <= -1 Or bInTourn(iRival) Then bFound = False
                                Else
                                    If iGamesNeeded(iRival) <= -2 Or bInTourn(iRival) Then bFound = False
                                End If
                            End If

                            ' Looks for the lowest week open for both teams in slot set 1, then
                            ' set 2, then set 3. iTempHome records which set matched and iWeek the
                            ' week; a rival with no shared week is rejected and the draw repeats.
                            If bFound Then
                                j = False
                                For i = 1 To 8
                                    If bAvail1(iCount, i) And bAvail1(iRival, i) Then
                                        j = True
                                        iWeek = i
                                        iTempHome = 1
                                        i = 8
                                    End If
                                Next i
                                If Not j Then
                                    For i = 1 To 8
                                        If bAvail2(iCount, i) And bAvail2(iRival, i) Then
                                            j = True
                                            iWeek = i
                                            iTempHome = 2
                                            i = 8
                                        End If
                                    Next i
                                End If

                                If Not j Then
                                    For i = 1 To 8
                                        If bAvail3(iCount, i) And bAvail3(iRival, i) Then
                                            j = True
                                            iWeek = i
                                            iTempHome = 3
                                            i = 8
                                        End If
                                    Next i
                                End If

                                If Not j Then bFound = False
                            End If
                        Loop

                        ' Both quotas drop, even when the loosened rules take the rival below
                        ' zero.
                        iGamesNeeded(iCount) = iGamesNeeded(iCount) - 1
                        iGamesNeeded(iRival) = iGamesNeeded(iRival) - 1

                        For i = 1 To 20
                            If iGamesScheduled(iCount, i) = 0 Then
                                iGamesScheduled(iCount, i) = iRival
                                i = 20
                            End If
                        Next

                        For i = 1 To 20
                            If iGamesScheduled(iRival, i) = 0 Then
                                iGamesScheduled(iRival, i) = iCount
                                i = 20
                            End If
                        Next

                        ' The team's conference day setup gives the day offset within the week for
                        ' slot sets 1 and 2; slot set 3 always uses day 1.
                        If iDaySetup(TeamList.Item(iCount).ConferenceID) = 1 Then
                            X(1) = 2
                            X(2) = 5
                        ElseIf iDaySetup(TeamList.Item(iCount).ConferenceID) = 2 Then
                            X(1) = 3
                            X(2) = 6
                        ElseIf iDaySetup(TeamList.Item(iCount).ConferenceID) = 3 Then
                            X(1) = 4
                            X(2) = 7
                        End If

                        'schedule the game
                        hScheduleItem = New clsSchedule
                        ' The date is (week - 1) * 7 plus the day offset, so week 4 in set 1 with
                        ' day setup 2 gives 21 + 3 = 24. The matched week is then closed in that
                        ' same set for both teams, so it is not offered again for either.
                        If iTempHome = 1 Then
                            iTempDate = (iWeek - 1) * 7 + X(1)
                            bAvail1(iCount, iWeek) = False
                            bAvail1(iRival, iWeek) = False
                        ElseIf iTempHome = 2 Then
                            iTempDate = (iWeek - 1) * 7 + X(2)
                            bAvail2(iCount, iWeek) = False
                            bAvail2(iRival, iWeek) = False
                        ElseIf iTempHome = 3 Then
                            iTempDate = (iWeek - 1) * 7 + 1
                            bAvail3(iCount, iWeek) = False
                            bAvail3(iRival, iWeek) = False
                        End If

                        ' Drawn games are left unlocked, with no tournament data or seeds.
                        hScheduleItem.GameDate = iTempDate
                        hScheduleItem.HomeSeed = 0
                        hScheduleItem.Locked = False
                        hScheduleItem.Tournament = False
                        hScheduleItem.TournamentNumber = 0
                        hScheduleItem.VisitorSeed = 0

                        ' When iCount is stronger by more than 40, or its conference prestige
                        ' leads by more than 35, it always hosts and spends a home game, even if
                        ' its target is used up. For smaller leads RandomRange(1, 10) decides: it
                        ' hosts on a draw of 7 or less when the lead is over 25, and on 5 or less
                        ' otherwise.
                        If TeamList.Item(iCount).CurrentPrestige + TeamList.Item(iCount). _
                        HistoricalPrestige > TeamList.Item(iRival).CurrentPrestige + TeamList. _
                        Item(iRival).HistoricalPrestige Then

                            If (TeamList.Item(iCount).CurrentPrestige + TeamList.Item(iCount). _
                            HistoricalPrestige - TeamList.Item(iRival).CurrentPrestige - _
                            TeamList.Item(iRival).HistoricalPrestige > 40 Or ConferenceList. _
                            Item(TeamList.Item(iCount).ConferenceID).Prestige - ConferenceList. _
                            Item(TeamList.Item(iRival).ConferenceID).Prestige > 35) Then
                                hScheduleItem.Home = iCount
                                hScheduleItem.Visitor = iRival
                                iHomeGames = iHomeGames - 1
                            ElseIf TeamList.Item(iCount).CurrentPrestige + TeamList.Item(iCount). _
                            HistoricalPrestige - TeamList.Item(iRival).CurrentPrestige - _
                            TeamList.Item(iRival).HistoricalPrestige > 25 Then
                                iRand = RandomRange(1, 10)
                                ' Once the home target is used up, iRand is forced to 10 so the
                                ' team travels.
                                If iHomeGames <= 0 Then iRand = 10
                                If iRand <= 7 Then
                                    hScheduleItem.Home = iCount
                                    hScheduleItem.Visitor = iRival
                                    iHomeGames = iHomeGames - 1
                                Else
                                    hScheduleItem.Home = iRival
                                    hScheduleItem.Visitor = iCount
                                End If
                            Else
                                iRand = RandomRange(1, 10)
                                If iHomeGames <= 0 Then iRand = 10
                                If iRand <= 5 Then
                                    hScheduleItem.Home = iCount
                                    hScheduleItem.Visitor = iRival
                                    iHomeGames = iHomeGames - 1
                                Else
                                    hScheduleItem.Home = iRival
                                    hScheduleItem.Visitor = iCount
                                End If
                            End If
                        Else
                            ' When the rival is stronger or equal, a gap over 40 or a conference
                            ' lead over 35 always sends iCount away. Otherwise iCount hosts on a
                            ' draw of 3 or less for gaps over 25, and on 5 or less for smaller
                            ' gaps; either way, a used-up home target forces it to travel.
                            If (TeamList.Item(iRival).CurrentPrestige + TeamList.Item(iRival). _
                                HistoricalPrestige - TeamList.Item(iCount).CurrentPrestige - _
                                TeamList.Item(iCount).HistoricalPrestige > 40 Or ConferenceList. _
                                Item(TeamList.Item(iRival).ConferenceID).Prestige - ConferenceList. _
                                Item(TeamList.Item(iCount).ConferenceID).Prestige > 35) Then
                                hScheduleItem.Home = iRival
                                hScheduleItem.Visitor = iCount
                            ElseIf TeamList.Item(iRival).CurrentPrestige + TeamList.Item(iRival). _
                            HistoricalPrestige - TeamList.Item(iCount).CurrentPrestige - _
                            TeamList.Item(iCount).HistoricalPrestige > 25 Then
                                iRand = RandomRange(1, 10)
                                If iHomeGames <= 0 Then iRand = 10
                                If iRand <= 3 Then
                                    hScheduleItem.Home = iCount
                                    hScheduleItem.Visitor = iRival
                                    iHomeGames = iHomeGames - 1
                                Else
                                    hScheduleItem.Home = iRival
                                    hScheduleItem.Visitor = iCount
                                End If
                            Else
                                iRand = RandomRange(1, 10)
                                If iHomeGames <= 0 Then iRand = 10
                                If iRand <= 5 Then
                                    hScheduleItem.Home = iCount
                                    hScheduleItem.Visitor = iRival
                                    iHomeGames = iHomeGames - 1
                                Else
                                    hScheduleItem.Home = iRival
                                    hScheduleItem.Visitor = iCount
                                End If
                            End If
                        End If

                        ' Numbers the game after all earlier ones and files it under its date.
                        iTotalCount += 1
                        hScheduleItem.GameNo = iTotalCount
                        ScheduleList(iTempDate).Add(hScheduleItem)

                    Loop
                End If
            Next iCount
        Next k

    End Sub

    ''' <summary>
    ''' True when some team could still be drawn for iTeam under the loosest draw rules and
    ''' shares an open week with it in any slot set.
    ''' </summary>
    Private Function HasOpenRival(ByVal iTeam As Integer) As Boolean
        Dim iRival, i As Integer
        Dim bTaken As Boolean
        ' Tests each team against the same rules the draw applies after 750 attempts and ignores
        ' prestige, which the draw stops enforcing after 500 attempts. It also bars tournament
        ' teams at every stage.
        For iRival = 1 To TeamList.Count
            bTaken = False
            For i = 1 To 20
                If iGamesScheduled(iTeam, i) = iRival Then bTaken = True
            Next i
            If Not bTaken AndAlso iRival <> iTeam AndAlso TeamList.Item(iTeam).ConferenceID <> _
            TeamList.Item(iRival).ConferenceID AndAlso iGamesNeeded(iRival) > -2 AndAlso Not bInTourn(iRival) Then
                ' Returns True as soon as one week is open for both teams within the same slot
                ' set; without such a week, the draw could never place the game.
                For i = 1 To 8
                    If (bAvail1(iTeam, i) And bAvail1(iRival, i)) Or (bAvail2(iTeam, i) And bAvail2(iRival, i)) _
                    Or (bAvail3(iTeam, i) And bAvail3(iRival, i)) Then Return True
                Next i
            End If
        Next iRival
        Return False
    End Function
    ''' <summary>
    ''' Resets attendance, scores, halves, overtime, leaders, ranks, lead changes, ties and
    ''' player-of-the-game values, and clears PlayWatch, on every game filed under dates 1 through
    ''' 142. Team, date and game-number fields set by the scheduling passes are left as they are.
    ''' </summary>
    Private Sub CompleteSchedule()

        Dim iCount As Integer
        Dim i, j As Integer

        iCount = 0
        For i = 1 To 142
            For j = 1 To ScheduleList(i).Count
                iCount += 1
                ScheduleList(i).Item(j).Attendance = 0
                ScheduleList(i).Item(j).HomeBiggestLead = 0
                ScheduleList(i).Item(j).HomeFastBreakPoints = 0
                ScheduleList(i).Item(j).HomeH1 = 0
                ScheduleList(i).Item(j).HomeH2 = 0
                ScheduleList(i).Item(j).HomeHighAssists = 0
                ScheduleList(i).Item(j).HomeHighAssistsPlayer = 0
                ScheduleList(i).Item(j).HomeHighPoints = 0
                ScheduleList(i).Item(j).HomeHighPointsPlayer = 0
                ScheduleList(i).Item(j).HomeHighRebounds = 0
                ScheduleList(i).Item(j).HomeHighReboundsPlayer = 0
                ScheduleList(i).Item(j).HomeOT = 0
                ScheduleList(i).Item(j).HomePointsInPaint = 0
                ScheduleList(i).Item(j).HomeRank = 0
                ScheduleList(i).Item(j).HomeScore = 0
                ScheduleList(i).Item(j).HomeSecondChancePoints = 0
                ScheduleList(i).Item(j).LeadChanges = 0
                ScheduleList(i).Item(j).PlayWatch = False
                ScheduleList(i).Item(j).POTG = 0
                ' Clears the per-period values for indices 1 to 10; the value 0 is passed first
                ' and the index second.
                For X = 1 To 10
                    ScheduleList(i).Item(j).SetHomeInc(0, X)
                    ScheduleList(i).Item(j).SetVisitorInc(0, X)
                Next
                ScheduleList(i).Item(j).Ties = 0
                ScheduleList(i).Item(j).VisitorBiggestLead = 0
                ScheduleList(i).Item(j).VisitorFastBreakPoints = 0
                ScheduleList(i).Item(j).VisitorH1 = 0
                ScheduleList(i).Item(j).VisitorH2 = 0
                ScheduleList(i).Item(j).VisitorHighAssists = 0
                ScheduleList(i).Item(j).VisitorHighAssistsPlayer = 0
                ScheduleList(i).Item(j).VisitorHighPoints = 0
                ScheduleList(i).Item(j).VisitorHighPointsPlayer = 0
                ScheduleList(i).Item(j).VisitorHighRebounds = 0
                ScheduleList(i).Item(j).VisitorHighReboundsPlayer = 0
                ScheduleList(i).Item(j).VisitorOT = 0
                ScheduleList(i).Item(j).VisitorPointsInPaint = 0
                ScheduleList(i).Item(j).VisitorRank = 0
                ScheduleList(i).Item(j).VisitorScore = 0
                ScheduleList(i).Item(j).VisitorSecondChancePoints = 0
            Next j

        Next i

    End Sub

End Class
