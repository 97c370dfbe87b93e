' Picks the teams for four post-season tournaments and writes their brackets into ScheduleList,
' the per-day list of games. Each conference first gets an automatic bid: the winner of its
' conference tournament, or its leader in ConfWins, with ties broken by head-to-head points. Every
' team then gets a score in RankVal, which decides the 68-team main field; the next-ranked teams
' go down to the second, third and fourth tournaments. The method then adds appearances to team
' and coach totals and emails human coaches. Last, it adds locked games numbered on from
' HighestGameNo, advances the date and rates players for teams with human coaches.
Option Explicit On
Imports ElectricUI.Au.DataAccess
Partial Public Class CSchedule
    'Selects the teams and seeds to post-season tournaments
    Sub InitializePostSeasonSchedules()
        ' Loop counters and scratch values are shared by all the phases below, so each phase
        ' resets the ones it counts with; q, for example, is set to 0 again before several of the
        ' counts.
        Dim i As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim j As Integer
        Dim A As Integer
        Dim k As Integer
        Dim l As Integer
        Dim k2 As Integer
        Dim a3 As Integer
        Dim vPtr As Integer
        Dim bPlaying As Boolean
        ' vHolder, vHold2 and vHold3 are rows for one conference at a time: team number,
        ' conference wins and head-to-head points. They are filled from index 1, and index 0 is
        ' not used.
        Dim vHolder(0 To 18) As Integer, vHold2(0 To 18) As Integer
        Dim vHold3(0 To 18) As Integer, vHold4 As Integer, vHold5 As Integer
        Dim q As Integer
        ' RankList and RankVal form one league-wide ranking kept side by side. After the sort
        ' below, RankList(1) is the team with the highest RankVal, and every later selection walks
        ' this order.
        Dim RankList(0 To 363) As Integer, RankVal(0 To 363) As Integer
        Dim RankHolder As Integer
        ' Until the bracket step reshuffles it, MainTourn slots 1 to 60 hold the main field
        ' best-ranked first. Slots 61 to 64 hold the four lowest-ranked at-large teams and slots
        ' 65 to 68 the four lowest-ranked automatic qualifiers.
        Dim MainTourn(0 To 68) As Integer
        Dim SecondTourn(0 To 32) As Integer, ThirdTourn(0 To 16) As Integer
        Dim FourthTourn(0 To 32) As Integer
        Dim Q2 As clsSchedule
        Dim tourngame As Integer
        Dim vGameNo As Integer
        Dim sMsg As String, sSQL As String
        Dim aParam As New List(Of insertParameterSQLite)
        ' Runs before any team is scored; the scoring loop below reads RPIRank and Rank.
        UpdateRankings()
        ' A slot value of 0 means no team; the bracket code later keeps 0 in the slots left open.
        For i = 1 To 68
            MainTourn(i) = 0
        Next i
        For i = 1 To 32
            SecondTourn(i) = 0
            FourthTourn(i) = 0
        Next i
        For i = 1 To 16
            ThirdTourn(i) = 0
        Next i
        ' The four flags are indexed by team number and are rebuilt on every call, so no selection
        ' state carries over from an earlier season.
        For i = 1 To TeamList.Count
            bInTourn(i) = False
            bAutoBid(i) = False
            bPlaced(i) = False
            bInSecondTournament(i) = False
        Next i
        ' q counts teams that have a main-tournament place. Automatic bids add to it first, and
        ' at-large picks later continue from that total.
        q = 0
        For i = 1 To ConferenceList.Count
            'assign tournament one for conference tournament
            If ConferenceList.Item(i).ConfTourn = True Then
                'assign past conference tournament results to tournament one
                'and count tourn results
                For j = 109 To 120
                    ' Days 109 to 120 are searched for this conference's tournament, whose
                    ' TournamentNumber is ConferenceID + 19; Y ends as the latest of those days on
                    ' which one of its games appears.
                    A = ScheduleList(j).Count()
                    For X = 1 To A
                        If ScheduleList(j).Item(X).TournamentNumber = ConferenceList.Item(i).ConferenceID + 19 Then
                            Y = j
                        End If
                    Next X
                Next j
                ' Every game of that tournament found on day Y counts its winner as champion. A
                ' tie in score goes to the visitor, because only HomeScore > VisitorScore makes
                ' the home team the winner.
                A = ScheduleList(Y).Count()
                For j = 1 To A
                    If ScheduleList(Y).Item(j).TournamentNumber = ConferenceList.Item(i).ConferenceID + 19 Then
                        If ScheduleList(Y).Item(j).HomeScore > ScheduleList(Y).Item(j).VisitorScore Then
                            ' A team with NoTournYearsLeft above 0 is still credited with the
                            ' title below, but it gets no bid and does not add to q.
                            If TeamList.Item(ScheduleList(Y).Item(j).Home).NoTournYearsLeft <= 0 Then
                                bInTourn(ScheduleList(Y).Item(j).Home) = True
                                bAutoBid(ScheduleList(Y).Item(j).Home) = True
                                q = q + 1
                            End If
                            TeamList.Item(ScheduleList(Y).Item(j).Home).TeamConfChamp = TeamList.Item(ScheduleList(Y).Item(j).Home).TeamConfChamp + 1
                            CoachList.Item(TeamList.Item(ScheduleList(Y).Item(j).Home).GetCoachID(1)).ConfChamps = CoachList.Item(TeamList.Item(ScheduleList(Y).Item(j).Home).GetCoachID(1)).ConfChamps + 1
                            ' UpdateDB receives the winner, the loser, the tournament number, then
                            ' the winner's score before the loser's; the Else branch keeps this
                            ' order with the visitor as winner.
                            UpdateDB(ScheduleList(Y).Item(j).Home, ScheduleList(Y).Item(j).Visitor, ScheduleList(Y).Item(j).TournamentNumber, ScheduleList(Y).Item(j).HomeScore, ScheduleList(Y).Item(j).VisitorScore)
                        Else
                            If TeamList.Item(ScheduleList(Y).Item(j).Visitor).NoTournYearsLeft <= 0 Then
                                bInTourn(ScheduleList(Y).Item(j).Visitor) = True
                                bAutoBid(ScheduleList(Y).Item(j).Visitor) = True
                                q = q + 1
                            End If
                            TeamList.Item(ScheduleList(Y).Item(j).Visitor).TeamConfChamp = TeamList.Item(ScheduleList(Y).Item(j).Visitor).TeamConfChamp + 1
                            CoachList.Item(TeamList.Item(ScheduleList(Y).Item(j).Visitor).GetCoachID(1)).ConfChamps = CoachList.Item(TeamList.Item(ScheduleList(Y).Item(j).Visitor).GetCoachID(1)).ConfChamps + 1
                            UpdateDB(ScheduleList(Y).Item(j).Visitor, ScheduleList(Y).Item(j).Home, ScheduleList(Y).Item(j).TournamentNumber, ScheduleList(Y).Item(j).VisitorScore, ScheduleList(Y).Item(j).HomeScore)
                        End If
                    End If
                Next j
            ElseIf ConferenceList.Item(i).GetConfAbbrev() <> "Ind" Then
                ' Conferences without their own tournament, except the one abbreviated Ind, crown
                ' the leader in ConfWins. SortConferenceByConfWins returns the teams sorted by
                ' wins, most first.
                SortConferenceByConfWins(i, vHolder, vHold2)
                ' Scans the sorted standings for runs of teams level on wins. Because the list is
                ' sorted, a tie group is an unbroken block that starts at X.
                For X = 1 To ConferenceList.Item(i).NumTeams - 1
                    If vHold2(X) = vHold2(X + 1) Then
                        'check to be sure that teams that are
                        'tied for conference standings are not eliminated
                        'from the conference tournament
                        A = 1
                        ' A becomes the size of the tie group. With wins 9, 7, 7, 7, 5 and X = 2,
                        ' A ends at 3.
                        For j = X + 1 To ConferenceList.Item(i).NumTeams
                            If vHold2(X) = vHold2(j) Then
                                A = A + 1
                            End If
                        Next j
                        ' vHold3 will hold, for each team in the tie group, the points it scored
                        ' against the other tied teams. It is cleared again for every group.
                        For j = 1 To 18
                            vHold3(j) = 0
                        Next j
                        For j = 1 To A
                            ' Games on days 43 to 112 count only when both sides are in the tie
                            ' group. A home game adds the team's HomeScore and a road game its
                            ' VisitorScore, so head-to-head scoring decides the order.
                            For k = 43 To 112
                                a3 = ScheduleList(k).Count()
                                For l = 1 To a3
                                    If ScheduleList(k).Item(l).Home = vHolder(X + j - 1) Then
                                        For k2 = 1 To A
                                            If k2 <> j Then
                                                If ScheduleList(k).Item(l).Visitor = vHolder(X + k2 - 1) Then
                                                    vHold3(X + j - 1) = vHold3(X + j - 1) + ScheduleList(k).Item(l).HomeScore
                                                End If
                                            End If
                                        Next k2
                                    ElseIf ScheduleList(k).Item(l).Visitor = vHolder(X + j - 1) Then
                                        For k2 = 1 To A
                                            If k2 <> j Then
                                                If ScheduleList(k).Item(l).Home = vHolder(X + k2 - 1) Then
                                                    vHold3(X + j - 1) = vHold3(X + j - 1) + ScheduleList(k).Item(l).VisitorScore
                                                End If
                                            End If
                                        Next k2
                                    End If
                                Next l
                            Next k
                        Next j
                        'must move the teams that are too be moved higher in the list
                        For j = X To X + A - 1
                            ' Orders the group by head-to-head points, highest first, and swaps
                            ' wins and team numbers along with the points so the three arrays stay
                            ' aligned. Points 150, 170, 160 at positions 1 to 3 come out as 170,
                            ' 160, 150.
                            For k = X To j
                                If vHold3(j) > vHold3(k) Then
                                    vHold5 = vHold3(j)
                                    vHold3(j) = vHold3(k)
                                    vHold3(k) = vHold5
                                    vHold4 = vHolder(j)
                                    vHolder(j) = vHolder(k)
                                    vHolder(k) = vHold4
                                    RankHolder = vHold2(j)
                                    vHold2(j) = vHold2(k)
                                    vHold2(k) = RankHolder
                                End If
                            Next k
                        Next j
                        ' Skips past the whole group; the For statement then adds 1, so the scan
                        ' resumes with the first team after the tie.
                        X = X + A - 1
                    End If
                Next X
                ' vHolder(1) is now the regular-season champion. As with tournament winners, a
                ' team with NoTournYearsLeft above 0 is credited with the title but gets no
                ' automatic bid.
                If TeamList.Item(vHolder(1)).NoTournYearsLeft <= 0 Then
                    bInTourn(vHolder(1)) = True
                    bAutoBid(vHolder(1)) = True
                    q = q + 1
                End If
                TeamList.Item(vHolder(1)).TeamConfChamp = TeamList.Item(vHolder(1)).TeamConfChamp + 1
                CoachList.Item(TeamList.Item(vHolder(1)).GetCoachID(1)).ConfChamps = CoachList.Item(TeamList.Item(vHolder(1)).GetCoachID(1)).ConfChamps + 1
                ' No single game decides this title. So vHolder(2), second in the ordered
                ' standings, is passed as the opponent, with both scores 0, under the conference's
                ' tournament number.
                UpdateDB(vHolder(1), vHolder(2), ConferenceList.Item(i).ConferenceID + 19, 0, 0)
            End If
        Next i

        ' Only entries 1 to TeamList.Count are cleared and used.
        For i = 1 To TeamList.Count()
            RankList(i) = 0
            RankVal(i) = 0
        Next i
        For i = 1 To TeamList.Count()
            RankList(i) = TeamList.Item(i).TeamID
            ' RankVal adds four parts. For example, RPIRank 10 gives Int(353 / 3.1) = 113,
            ' conference Prestige 60 gives Int(0.6 * 15) = 9, Rank 5 gives 51 - 5 = 46 and WinPct
            ' 800 gives Int(80 * 0.8) = 64. That makes 232 before the adjustments below.
            RankVal(i) = Int((363 - TeamList.Item(i).RPIRank) / 3.1)
            RankVal(i) = RankVal(i) + Int((ConferenceList.Item(TeamList.Item(i).ConferenceID).Prestige / 100) * 15)
            ' A team with Rank 0 gets nothing here; Rank 1 adds 50 and Rank 50 adds 1.
            If TeamList.Item(i).Rank > 0 Then
                RankVal(i) = RankVal(i) + 51 - TeamList.Item(i).Rank
            End If
            RankVal(i) = RankVal(i) + Int(80 * (TeamList.Item(i).WinPct / 1000))
            ' A losing conference record scales the score down, truncated by Int: one game under
            ' keeps 95%, two under 90%, three or more 75%. So a score of 232 two games under
            ' becomes Int(208.8) = 208.
            If TeamList.Item(i).ConfWins < TeamList.Item(i).ConfLosses Then
                If TeamList.Item(i).ConfLosses - TeamList.Item(i).ConfWins = 1 Then
                    RankVal(i) = Int(RankVal(i) * 0.95)
                ElseIf TeamList.Item(i).ConfLosses - TeamList.Item(i).ConfWins = 2 Then
                    RankVal(i) = Int(RankVal(i) * 0.9)
                Else
                    RankVal(i) = Int(RankVal(i) * 0.75)
                End If
            End If
            ' Days 1 to 120, which include the conference tournament days searched above, are
            ' scanned for wins over opponents ranked in the RPI top 100. As home team a win adds 2
            ' against the top 25 and 1 against 26 to 50. As visitor a win adds 5, 3 or 1 against
            ' the top 25, 26 to 50 or 51 to 100.
            For j = 1 To 120
                A = ScheduleList(j).Count()
                For X = 1 To A
                    If ScheduleList(j).Item(X).Home = TeamList.Item(i).TeamID Then
                        If TeamList.Item(ScheduleList(j).Item(X).Visitor).RPIRank <= 25 Then
                            If ScheduleList(j).Item(X).HomeScore > ScheduleList(j).Item(X).VisitorScore Then
                                RankVal(i) = RankVal(i) + 2
                            End If
                        ElseIf TeamList.Item(ScheduleList(j).Item(X).Visitor).RPIRank <= 50 Then
                            If ScheduleList(j).Item(X).HomeScore > ScheduleList(j).Item(X).VisitorScore Then
                                RankVal(i) = RankVal(i) + 1
                            End If
                        ElseIf TeamList.Item(ScheduleList(j).Item(X).Visitor).RPIRank <= 100 Then
                            If ScheduleList(j).Item(X).HomeScore > ScheduleList(j).Item(X).VisitorScore Then
                                ' A home win over an opponent ranked 51 to 100 adds nothing.
                                RankVal(i) = RankVal(i) + 0
                            End If
                        End If
                    ElseIf ScheduleList(j).Item(X).Visitor = TeamList.Item(i).TeamID Then
                        If TeamList.Item(ScheduleList(j).Item(X).Home).RPIRank <= 25 Then
                            If ScheduleList(j).Item(X).VisitorScore > ScheduleList(j).Item(X).HomeScore Then
                                RankVal(i) = RankVal(i) + 5
                            End If
                        ElseIf TeamList.Item(ScheduleList(j).Item(X).Home).RPIRank <= 50 Then
                            If ScheduleList(j).Item(X).VisitorScore > ScheduleList(j).Item(X).HomeScore Then
                                RankVal(i) = RankVal(i) + 3
                            End If
                        ElseIf TeamList.Item(ScheduleList(j).Item(X).Home).RPIRank <= 100 Then
                            If ScheduleList(j).Item(X).VisitorScore > ScheduleList(j).Item(X).HomeScore Then
                                RankVal(i) = RankVal(i) + 1
                            End If

                        End If
                    End If
                Next X
            Next j
            ' A WinPct under 500 sets the score to 0. The next test runs after this one, so a team
            ' with NoTournYearsLeft above 0 or negative HistoricalPrestige ends at -1000 whatever
            ' its record.
            If TeamList.Item(i).WinPct < 500 Then
                RankVal(i) = 0
            End If
            If TeamList.Item(i).NoTournYearsLeft > 0 Or TeamList.Item(i).HistoricalPrestige < 0 Then
                RankVal(i) = -1000
            End If


        Next i
        ' Bubble sort of RankVal, highest first, moving RankList along with it. Teams with equal
        ' RankVal keep the order they were scored in, because a swap needs a strictly smaller
        ' value ahead.
        For i = 1 To TeamList.Count()
            For j = 1 To TeamList.Count() - 1
                If RankVal(j) < RankVal(j + 1) Then
                    RankHolder = RankVal(j)
                    RankVal(j) = RankVal(j + 1)
                    RankVal(j + 1) = RankHolder
                    vHold4 = RankList(j)
                    RankList(j) = RankList(j + 1)
                    RankList(j + 1) = vHold4
                End If
            Next j
        Next i
        'next assign main tournament
        For i = 1 To TeamList.Count()
            'lower limit
            If q < 68 Then
                ' At-large places go down RankList in order and skip teams already in by automatic
                ' bid. Once q reaches 68, the next pass sets i to the last index so the loop ends.
                If bInTourn(RankList(i)) = False Then q = q + 1 : bInTourn(RankList(i)) = True
            Else
                'once top 68 have been determined leave loop
                i = TeamList.Count()
            End If
        Next i
        ' q restarts to count teams placed in slots. Walking RankList from the bottom puts the
        ' four lowest-ranked automatic qualifiers in slots 68 down to 65: q = 1 fills 68 and q = 4
        ' fills 65.
        q = 0
        For i = TeamList.Count() To 1 Step -1
            If bInTourn(RankList(i)) = True And bAutoBid(RankList(i)) = True Then
                bPlaced(RankList(i)) = True
                q = q + 1
                MainTourn(69 - q) = RankList(i)
                'stop when four spots are filled by the automatic bids
                If q = 4 Then
                    ' Setting i to 0 ends the Step -1 loop after this pass.
                    i = 0
                End If
            End If
        Next i
        ' The four lowest-ranked at-large teams take slots 64 down to 61 as q goes from 5 to 8.
        ' The stop test at q = 8 counts on the loop above having stopped at q = 4.
        For i = TeamList.Count() To 1 Step -1
            If bInTourn(RankList(i)) = True And bAutoBid(RankList(i)) = False Then
                bPlaced(RankList(i)) = True
                q = q + 1
                MainTourn(69 - q) = RankList(i)
                If q = 8 Then
                    i = 0
                End If
            End If
        Next i

        ' Every other selected team, in rank order, takes slot q - 8; q starts this loop at 9, so
        ' the best-ranked goes to slot 1. bPlaced keeps the eight teams placed above out of these
        ' slots.
        For i = 1 To TeamList.Count()
            If bInTourn(RankList(i)) = True And bPlaced(RankList(i)) = False Then
                q = q + 1
                MainTourn(q - 8) = RankList(i)
            End If
        Next i
        ' q now counts second-tournament teams, starting with the regular-season champions of
        ' conferences that hold a tournament.
        q = 0
        'next assign second tournament
        For i = 1 To ConferenceList.Count()
            If ConferenceList.Item(i).ConfTourn = True Then


                ' Same ordering as in the branch above: most conference wins first, then
                ' head-to-head points among tied teams on days 43 to 112.
                SortConferenceByConfWins(i, vHolder, vHold2)
                For X = 1 To ConferenceList.Item(i).NumTeams - 1
                    If vHold2(X) = vHold2(X + 1) Then
                        'check to be sure that teams that are
                        'tied for conference standings are not eliminated
                        'from the conference tournament
                        A = 1
                        For j = X + 1 To ConferenceList.Item(i).NumTeams
                            If vHold2(X) = vHold2(j) Then
                                A = A + 1
                            End If
                        Next j
                        For j = 1 To 18
                            vHold3(j) = 0
                        Next j
                        For j = 1 To A
                            ' Only games between two teams of the tie group add to vHold3, as in
                            ' the first pass.
                            For k = 43 To 112
                                a3 = ScheduleList(k).Count()
                                For l = 1 To a3
                                    If ScheduleList(k).Item(l).Home = vHolder(X + j - 1) Then
                                        For k2 = 1 To A
                                            If k2 <> j Then
                                                If ScheduleList(k).Item(l).Visitor = vHolder(X + k2 - 1) Then
                                                    vHold3(X + j - 1) = vHold3(X + j - 1) + ScheduleList(k).Item(l).HomeScore
                                                End If
                                            End If
                                        Next k2
                                    ElseIf ScheduleList(k).Item(l).Visitor = vHolder(X + j - 1) Then
                                        For k2 = 1 To A
                                            If k2 <> j Then
                                                If ScheduleList(k).Item(l).Home = vHolder(X + k2 - 1) Then
                                                    vHold3(X + j - 1) = vHold3(X + j - 1) + ScheduleList(k).Item(l).VisitorScore
                                                End If
                                            End If
                                        Next k2
                                    End If
                                Next l
                            Next k
                        Next j
                        'must move the teams that are too be moved higher in the list
                        For j = X To X + A - 1
                            ' Same sort by head-to-head points as above, keeping vHolder and
                            ' vHold2 aligned with vHold3.
                            For k = X To j
                                If vHold3(j) > vHold3(k) Then
                                    vHold5 = vHold3(j)
                                    vHold3(j) = vHold3(k)
                                    vHold3(k) = vHold5
                                    vHold4 = vHolder(j)
                                    vHolder(j) = vHolder(k)
                                    vHolder(k) = vHold4
                                    RankHolder = vHold2(j)
                                    vHold2(j) = vHold2(k)
                                    vHold2(k) = RankHolder
                                End If
                            Next k
                        Next j
                        ' Moves X past the tie group, as in the first pass.
                        X = X + A - 1
                    End If
                Next X
                ' The regular-season leader joins the second tournament only if NoTournYearsLeft
                ' is not above 0 and it did not reach the main field, for example by winning its
                ' conference tournament.
                If TeamList.Item(vHolder(1)).NoTournYearsLeft <= 0 And bInTourn(vHolder(1)) = False Then
                    bInSecondTournament(vHolder(1)) = True
                    q = q + 1
                End If

            End If
        Next i

        For i = 1 To TeamList.Count()
            ' The rest of the field comes from one pass down RankList that skips teams already
            ' placed, with q counting on. The second tournament is topped up to 32, q 33 to 48
            ' fill ThirdTourn(1 to 16) and q 49 to 80 fill FourthTourn(1 to 32).
            If bInTourn(RankList(i)) = False And bInSecondTournament(RankList(i)) = False And q < 32 Then
                q = q + 1
                bInSecondTournament(RankList(i)) = True
            ElseIf bInTourn(RankList(i)) = False And bInSecondTournament(RankList(i)) = False And q < 48 Then
                q = q + 1
                ThirdTourn(q - 32) = RankList(i)
            ElseIf bInTourn(RankList(i)) = False And bInSecondTournament(RankList(i)) = False And q < 80 Then
                q = q + 1
                FourthTourn(q - 48) = RankList(i)
            End If
        Next i
        ' SecondTourn is filled by a fresh pass over RankList. Champions and at-large teams are
        ' therefore both seeded by rank, with SecondTourn(1) the best-ranked.
        q = 0
        For i = 1 To TeamList.Count()
            If bInSecondTournament(RankList(i)) Then
                q = q + 1
                SecondTourn(q) = RankList(i)
            End If
        Next i
        ' All 68 main-tournament teams, first-four teams included, add an appearance to the team's
        ' total and to that of the coach from GetCoachID(1).
        For i = 1 To 68
            TeamList.Item(MainTourn(i)).TeamMainTournAppear = TeamList.Item(MainTourn(i)).TeamMainTournAppear + 1
            CoachList.Item(TeamList.Item(MainTourn(i)).GetCoachID(1)).MainTournAppear = CoachList.Item(TeamList.Item(MainTourn(i)).GetCoachID(1)).MainTournAppear + 1
            ' Human coaches get a row in the Emails table of the database that g_ownerDB holds for
            ' that coach, dated day 316, with the values bound as named parameters. The email
            ' sound plays only when that coach is League.CoachLoaded.
            If CoachList.Item(TeamList.Item(MainTourn(i)).GetCoachID(1)).IsHuman Then
                sMsg = "Congratulations coach! Your team has been selected to participate in the national championship tournament. Best of luck to you!"
                aParam = New List(Of insertParameterSQLite)
                aParam.Add(New insertParameterSQLite With {.name = "@From", .value = "Commissioner's Office"})
                aParam.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Postseason Tournament"})
                aParam.Add(New insertParameterSQLite With {.name = "@Message", .value = sMsg})
                aParam.Add(New insertParameterSQLite With {.name = "@Day", .value = 316})
                aParam.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(MainTourn(i)).GetCoachID(1)).CoachID})
                aParam.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(MainTourn(i)).GetCoachID(1)).TeamID})
                aParam.Add(New insertParameterSQLite With {.name = "@Type", .value = "madetournament"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList.Item(TeamList.Item(MainTourn(i)).GetCoachID(1)).CoachID).preparedInsert(sSQL, aParam, Nothing)
                If CoachList.Item(TeamList.Item(MainTourn(i)).GetCoachID(1)).CoachID = League.CoachLoaded Then
                    modAudio.PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
        Next i
        ' Same crediting and message for the 32 second-tournament teams; the message names the
        ' tournament from League.GetSecondTourn.
        For i = 1 To 32
            TeamList.Item(SecondTourn(i)).TeamSecondTournAppear = TeamList.Item(SecondTourn(i)).TeamSecondTournAppear + 1
            CoachList.Item(TeamList.Item(SecondTourn(i)).GetCoachID(1)).SecondTournAppear = CoachList.Item(TeamList.Item(SecondTourn(i)).GetCoachID(1)).SecondTournAppear + 1
            If CoachList.Item(TeamList.Item(SecondTourn(i)).GetCoachID(1)).IsHuman Then
                sMsg = "Congratulations coach! Your team has been selected to participate in the " & League.GetSecondTourn() & " tournament. Best of luck to you!"
                aParam = New List(Of insertParameterSQLite)
                aParam.Add(New insertParameterSQLite With {.name = "@From", .value = "Commissioner's Office"})
                aParam.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Postseason Tournament"})
                aParam.Add(New insertParameterSQLite With {.name = "@Message", .value = sMsg})
                aParam.Add(New insertParameterSQLite With {.name = "@Day", .value = 316})
                aParam.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(SecondTourn(i)).GetCoachID(1)).CoachID})
                aParam.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(SecondTourn(i)).GetCoachID(1)).TeamID})
                aParam.Add(New insertParameterSQLite With {.name = "@Type", .value = "madetournament"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList.Item(TeamList.Item(SecondTourn(i)).GetCoachID(1)).CoachID).preparedInsert(sSQL, aParam, Nothing)
                If CoachList.Item(TeamList.Item(SecondTourn(i)).GetCoachID(1)).CoachID = League.CoachLoaded Then
                    modAudio.PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
        Next i
        ' Same for the 16 third-tournament teams, named by League.GetThirdTourn.
        For i = 1 To 16
            TeamList.Item(ThirdTourn(i)).TeamThirdTournAppear = TeamList.Item(ThirdTourn(i)).TeamThirdTournAppear + 1
            CoachList.Item(TeamList.Item(ThirdTourn(i)).GetCoachID(1)).ThirdTournAppear = CoachList.Item(TeamList.Item(ThirdTourn(i)).GetCoachID(1)).ThirdTournAppear + 1
            If CoachList.Item(TeamList.Item(ThirdTourn(i)).GetCoachID(1)).IsHuman Then
                sMsg = "Congratulations coach! Your team has been selected to participate in the " & League.GetThirdTourn() & " tournament. Best of luck to you!"
                aParam = New List(Of insertParameterSQLite)
                aParam.Add(New insertParameterSQLite With {.name = "@From", .value = "Commissioner's Office"})
                aParam.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Postseason Tournament"})
                aParam.Add(New insertParameterSQLite With {.name = "@Message", .value = sMsg})
                aParam.Add(New insertParameterSQLite With {.name = "@Day", .value = 316})
                aParam.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(ThirdTourn(i)).GetCoachID(1)).CoachID})
                aParam.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(ThirdTourn(i)).GetCoachID(1)).TeamID})
                aParam.Add(New insertParameterSQLite With {.name = "@Type", .value = "madetournament"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList.Item(TeamList.Item(ThirdTourn(i)).GetCoachID(1)).CoachID).preparedInsert(sSQL, aParam, Nothing)
                If CoachList.Item(TeamList.Item(ThirdTourn(i)).GetCoachID(1)).CoachID = League.CoachLoaded Then
                    modAudio.PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
        Next i
        ' Same for the 32 fourth-tournament teams, named by League.GetFourthTourn.
        For i = 1 To 32
            TeamList.Item(FourthTourn(i)).TeamFourthTournAppear = TeamList.Item(FourthTourn(i)).TeamFourthTournAppear + 1
            CoachList.Item(TeamList.Item(FourthTourn(i)).GetCoachID(1)).FourthTournAppear = CoachList.Item(TeamList.Item(FourthTourn(i)).GetCoachID(1)).FourthTournAppear + 1
            If CoachList.Item(TeamList.Item(FourthTourn(i)).GetCoachID(1)).IsHuman Then
                sMsg = "Congratulations coach! Your team has been selected to participate in the " & League.GetFourthTourn() & " tournament. Best of luck to you!"
                aParam = New List(Of insertParameterSQLite)
                aParam.Add(New insertParameterSQLite With {.name = "@From", .value = "Commissioner's Office"})
                aParam.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Postseason Tournament"})
                aParam.Add(New insertParameterSQLite With {.name = "@Message", .value = sMsg})
                aParam.Add(New insertParameterSQLite With {.name = "@Day", .value = 316})
                aParam.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(FourthTourn(i)).GetCoachID(1)).CoachID})
                aParam.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                aParam.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(FourthTourn(i)).GetCoachID(1)).TeamID})
                aParam.Add(New insertParameterSQLite With {.name = "@Type", .value = "madetournament"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList.Item(TeamList.Item(FourthTourn(i)).GetCoachID(1)).CoachID).preparedInsert(sSQL, aParam, Nothing)
                If CoachList.Item(TeamList.Item(FourthTourn(i)).GetCoachID(1)).CoachID = League.CoachLoaded Then
                    modAudio.PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
        Next i
        ' New games are numbered on from the highest GameNo on days 1 to 142, one number per game
        ' in creation order. Each new number is therefore above every number already there.
        vGameNo = HighestGameNo()
        'continue filling the post-season tournament schedules
        'first set up the national tournament schedule
        Q2 = New clsSchedule
        ' The four first-four games of tournament 90 go on day 122. Slots 65 and 68 meet as 16
        ' seeds in region 1 and slots 66 and 67 in region 4. Slots 61 and 64 meet as 12 seeds in
        ' region 2 and slots 62 and 63 in region 3.
        Q2.GameDate = 122
        Q2.Home = MainTourn(65)
        Q2.HomeSeed = 16
        Q2.Locked = True
        Q2.Region = 1
        Q2.Tournament = True
        Q2.TournamentNumber = 90
        Q2.Visitor = MainTourn(68)
        Q2.VisitorSeed = 16
        vGameNo = vGameNo + 1
        Q2.GameNo = vGameNo
        ScheduleList(122).Add(Q2)
        Q2 = New clsSchedule
        Q2.GameDate = 122
        Q2.Home = MainTourn(66)
        Q2.HomeSeed = 16
        Q2.Locked = True
        Q2.Region = 4
        Q2.Tournament = True
        Q2.TournamentNumber = 90
        Q2.Visitor = MainTourn(67)
        Q2.VisitorSeed = 16
        vGameNo = vGameNo + 1
        Q2.GameNo = vGameNo
        ScheduleList(122).Add(Q2)
        Q2 = New clsSchedule
        Q2.GameDate = 122
        Q2.Home = MainTourn(61)
        Q2.HomeSeed = 12
        Q2.Locked = True
        Q2.Region = 2
        Q2.Tournament = True
        Q2.TournamentNumber = 90
        Q2.Visitor = MainTourn(64)
        Q2.VisitorSeed = 12
        vGameNo = vGameNo + 1
        Q2.GameNo = vGameNo
        ScheduleList(122).Add(Q2)
        Q2 = New clsSchedule
        Q2.GameDate = 122
        Q2.Home = MainTourn(62)
        Q2.HomeSeed = 12
        Q2.Locked = True
        Q2.Region = 3
        Q2.Tournament = True
        Q2.TournamentNumber = 90
        Q2.Visitor = MainTourn(63)
        Q2.VisitorSeed = 12
        vGameNo = vGameNo + 1
        Q2.GameNo = vGameNo
        ScheduleList(122).Add(Q2)
        ' Reshapes MainTourn into 64 slots where slot 4 * (seed - 1) + region holds that region's
        ' seed. Old slots 46 to 58 shift to 48 to 60, and old 59 and 60 move to 62 and 63. Slots
        ' 46, 47, 61 and 64 become 0: the 12 seeds of regions 2 and 3 and the 16 seeds of regions
        ' 1 and 4, matching the first-four games above.
        MainTourn(64) = 0
        MainTourn(63) = MainTourn(60)
        MainTourn(62) = MainTourn(59)
        MainTourn(61) = 0
        For i = 60 To 48 Step -1
            MainTourn(i) = MainTourn(i - 2)
        Next i
        MainTourn(47) = 0
        MainTourn(46) = 0
        ' On every seed line except 12 and 16, which hold the open slots, the region 2 and region
        ' 4 teams trade places. For seed 1, k = 2 and l = 4, so slots 2 and 4 swap.
        For i = 1 To 16
            If i <> 12 And i <> 16 Then
                k = (i - 1) * 4 + 2
                l = k + 2
                Y = MainTourn(k)
                MainTourn(k) = MainTourn(l)
                MainTourn(l) = Y
            End If
        Next i
        ' First round: seed i meets seed 17 - i of the same region, with regions 1 and 2 on day
        ' 124 and 3 and 4 on day 125. Slots 1 to 4 become the four 1 seeds, and seed 1 of region 3
        ' (slot 3) meets seed 16 (slot 63).
        For k = 1 To 4
            For i = 1 To 8
                Q2 = New clsSchedule
                If k <= 2 Then
                    Q2.GameDate = 124
                Else
                    Q2.GameDate = 125
                End If
                Q2.Home = MainTourn(4 * i - (4 - k))
                Q2.HomeSeed = i
                Q2.Locked = True
                Q2.Region = k
                Q2.Tournament = True
                Q2.TournamentNumber = 90
                Q2.Visitor = MainTourn(4 * (17 - i) - (4 - k))
                ' The visitor is set to 0 for the four pairings whose opponent slot was left open
                ' for a first-four game: 1 against 16 in regions 1 and 4, and 5 against 12 in
                ' regions 2 and 3.
                If k = 1 And i = 1 Then
                    Q2.Visitor = 0
                ElseIf k = 4 And i = 1 Then
                    Q2.Visitor = 0
                ElseIf k = 2 And i = 5 Then
                    Q2.Visitor = 0
                ElseIf k = 3 And i = 5 Then
                    Q2.Visitor = 0
                End If
                Q2.VisitorSeed = 17 - i
                vGameNo = vGameNo + 1
                Q2.GameNo = vGameNo
                If k <= 2 Then
                    ScheduleList(124).Add(Q2)
                Else
                    ScheduleList(125).Add(Q2)
                End If
            Next i
        Next k
        'set up final four four schedules
        For k = 1 To 4
            ' Each region then gets seven games with Home and Visitor 0 for its later rounds. Four
            ' fall on day 126 or 127, two on 131 or 132 and one on 133 or 134, with the earlier
            ' day for regions 1 and 2.
            For i = 1 To 7
                If i <= 4 Then
                    If k <= 2 Then
                        tourngame = 126
                    Else
                        tourngame = 127
                    End If
                ElseIf i <= 6 Then
                    If k <= 2 Then
                        tourngame = 131
                    Else
                        tourngame = 132
                    End If
                Else
                    If k <= 2 Then
                        tourngame = 133
                    Else
                        tourngame = 134
                    End If
                End If
                Q2 = New clsSchedule
                Q2.GameDate = tourngame
                Q2.Home = 0
                Q2.HomeSeed = 0
                Q2.Locked = True
                Q2.Region = k
                Q2.Tournament = True
                Q2.TournamentNumber = 90
                Q2.Visitor = 0
                Q2.VisitorSeed = 0
                vGameNo = vGameNo + 1
                Q2.GameNo = vGameNo
                ScheduleList(tourngame).Add(Q2)
            Next i
        Next k
        ' Three more empty games in region 5 finish tournament 90, two on day 140 and one on day
        ' 142. With the 4 first-four games, 32 first-round games and 28 regional games that makes
        ' 67.
        For k = 1 To 3
            If k <= 2 Then
                tourngame = 140
            Else
                tourngame = 142
            End If
            Q2 = New clsSchedule
            Q2.GameDate = tourngame
            Q2.Home = 0
            Q2.HomeSeed = 0
            Q2.Locked = True
            Q2.Region = 5
            Q2.Tournament = True
            Q2.TournamentNumber = 90
            Q2.Visitor = 0
            Q2.VisitorSeed = 0
            vGameNo = vGameNo + 1
            Q2.GameNo = vGameNo
            ScheduleList(tourngame).Add(Q2)
        Next k
        ' Tournament 91 uses the same slot layout with eight seed lines. Seed i of region k is
        ' SecondTourn(4 * (i - 1) + k) and meets seed 9 - i, so region 1 pairs slot 1 with slot
        ' 29. Regions 1 and 2 play on day 121 and 3 and 4 on day 122.
        For k = 1 To 4
            For i = 1 To 4
                Q2 = New clsSchedule
                If k <= 2 Then
                    Q2.GameDate = 121
                Else
                    Q2.GameDate = 122
                End If
                Q2.Home = SecondTourn(4 * i - (4 - k))
                Q2.HomeSeed = i
                Q2.Locked = True
                Q2.Region = k
                Q2.Tournament = True
                Q2.TournamentNumber = 91
                Q2.Visitor = SecondTourn(4 * (9 - i) - (4 - k))
                Q2.VisitorSeed = 9 - i
                vGameNo = vGameNo + 1
                Q2.GameNo = vGameNo
                If k <= 2 Then
                    ScheduleList(121).Add(Q2)
                Else
                    ScheduleList(122).Add(Q2)
                End If
            Next i
        Next k
        ' Empty later-round games for tournament 91: per region, two on day 123 or 124 and one on
        ' 128 or 129. They are followed by region 5 games on days 136, 136 and 138, for 31 games
        ' with the 16 opening ones.
        For k = 1 To 4
            For i = 1 To 3
                If i <= 2 Then
                    If k <= 2 Then
                        tourngame = 123
                    Else
                        tourngame = 124
                    End If
                Else
                    If k <= 2 Then
                        tourngame = 128
                    Else
                        tourngame = 129
                    End If
                End If
                Q2 = New clsSchedule
                Q2.GameDate = tourngame
                Q2.Home = 0
                Q2.HomeSeed = 0
                Q2.Locked = True
                Q2.Region = k
                Q2.Tournament = True
                Q2.TournamentNumber = 91
                Q2.Visitor = 0
                Q2.VisitorSeed = 0
                vGameNo = vGameNo + 1
                Q2.GameNo = vGameNo
                ScheduleList(tourngame).Add(Q2)
            Next i
        Next k
        For k = 1 To 3
            If k <= 2 Then
                tourngame = 136
            Else
                tourngame = 138
            End If
            Q2 = New clsSchedule
            Q2.GameDate = tourngame
            Q2.Home = 0
            Q2.HomeSeed = 0
            Q2.Locked = True
            Q2.Region = 5
            Q2.Tournament = True
            Q2.TournamentNumber = 91
            Q2.Visitor = 0
            Q2.VisitorSeed = 0
            vGameNo = vGameNo + 1
            Q2.GameNo = vGameNo
            ScheduleList(tourngame).Add(Q2)
        Next k
        'set up tournament schedule
        For k = 1 To 2
            ' Tournament 92 has 16 teams in two regions of eight. Seed i of region k is
            ' ThirdTourn(2 * (i - 1) + k) and meets seed 9 - i, so region 2 pairs slot 2 with slot
            ' 16. Region 1 plays on day 122 and region 2 on day 123.
            For i = 1 To 4
                Q2 = New clsSchedule
                If k = 1 Then
                    Q2.GameDate = 122
                Else
                    Q2.GameDate = 123
                End If
                Q2.Home = ThirdTourn(2 * i - (2 - k))
                Q2.HomeSeed = i
                Q2.Locked = True
                Q2.Region = k
                Q2.Tournament = True
                Q2.TournamentNumber = 92
                Q2.Visitor = ThirdTourn(2 * (9 - i) - (2 - k))
                Q2.VisitorSeed = 9 - i
                vGameNo = vGameNo + 1
                Q2.GameNo = vGameNo
                If k = 1 Then
                    ScheduleList(122).Add(Q2)
                Else
                    ScheduleList(123).Add(Q2)
                End If
            Next i
        Next k
        ' Two empty games per region on day 129 or 130, then three in region 5 on days 135, 135
        ' and 137: 15 games in all with the 8 opening ones.
        For k = 1 To 2
            For i = 1 To 2
                If k = 1 Then
                    tourngame = 129
                Else
                    tourngame = 130
                End If
                Q2 = New clsSchedule
                Q2.GameDate = tourngame
                Q2.Home = 0
                Q2.HomeSeed = 0
                Q2.Locked = True
                Q2.Region = k
                Q2.Tournament = True
                Q2.TournamentNumber = 92
                Q2.Visitor = 0
                Q2.VisitorSeed = 0
                vGameNo = vGameNo + 1
                Q2.GameNo = vGameNo
                ScheduleList(tourngame).Add(Q2)
            Next i
        Next k
        For i = 1 To 3
            If i <= 2 Then
                tourngame = 135
            Else
                tourngame = 137
            End If
            Q2 = New clsSchedule
            Q2.GameDate = tourngame
            Q2.Home = 0
            Q2.HomeSeed = 0
            Q2.Locked = True
            Q2.Region = 5
            Q2.Tournament = True
            Q2.TournamentNumber = 92
            Q2.Visitor = 0
            Q2.VisitorSeed = 0
            vGameNo = vGameNo + 1
            Q2.GameNo = vGameNo
            ScheduleList(tourngame).Add(Q2)

        Next i
        'set up fourth tournament schedule
        For k = 1 To 4
            ' Tournament 93 repeats tournament 91's layout and days with FourthTourn; best ranks
            ' become the four 1 seeds.
            For i = 1 To 4
                Q2 = New clsSchedule
                If k <= 2 Then
                    Q2.GameDate = 121
                Else
                    Q2.GameDate = 122
                End If
                Q2.Home = FourthTourn(4 * i - (4 - k))
                Q2.HomeSeed = i
                Q2.Locked = True
                Q2.Region = k
                Q2.Tournament = True
                Q2.TournamentNumber = 93
                Q2.Visitor = FourthTourn(4 * (9 - i) - (4 - k))
                Q2.VisitorSeed = 9 - i
                vGameNo = vGameNo + 1
                Q2.GameNo = vGameNo
                If k <= 2 Then
                    ScheduleList(121).Add(Q2)
                Else
                    ScheduleList(122).Add(Q2)
                End If
            Next i
        Next k

        ' Its later rounds use the same days as tournament 91's.
        For k = 1 To 4
            For i = 1 To 3
                If i <= 2 Then
                    If k <= 2 Then
                        tourngame = 123
                    Else
                        tourngame = 124
                    End If
                Else
                    If k <= 2 Then
                        tourngame = 128
                    Else
                        tourngame = 129
                    End If
                End If
                Q2 = New clsSchedule
                Q2.GameDate = tourngame
                Q2.Home = 0
                Q2.HomeSeed = 0
                Q2.Locked = True
                Q2.Region = k
                Q2.Tournament = True
                Q2.TournamentNumber = 93
                Q2.Visitor = 0
                Q2.VisitorSeed = 0
                vGameNo = vGameNo + 1
                Q2.GameNo = vGameNo
                ScheduleList(tourngame).Add(Q2)
            Next i
        Next k
        For k = 1 To 3
            If k <= 2 Then
                tourngame = 136
            Else
                tourngame = 138
            End If
            Q2 = New clsSchedule
            Q2.GameDate = tourngame
            Q2.Home = 0
            Q2.HomeSeed = 0
            Q2.Locked = True
            Q2.Region = 5
            Q2.Tournament = True
            Q2.TournamentNumber = 93
            Q2.Visitor = 0
            Q2.VisitorSeed = 0
            vGameNo = vGameNo + 1
            Q2.GameNo = vGameNo
            ScheduleList(tourngame).Add(Q2)
        Next k
        AdvanceDate(1)
        ' NoTournYearsLeft counts down once per call, after selection. So a team with 1 year left
        ' misses this post-season and is not held out on the next call.
        For i = 1 To TeamList.Count()
            If TeamList.Item(i).NoTournYearsLeft > 0 Then
                TeamList.Item(i).NoTournYearsLeft = TeamList.Item(i).NoTournYearsLeft - 1
            End If
            ' For teams with a human coach from GetCoachID(1) or from
            ' GetCoachID(GetAssignedCoach(2)), RatePlayers runs once per tournament game on days
            ' 121 to 125 with a known opponent. The > 0 tests skip the empty games and the open
            ' first-round slots.
            If CoachList.Item(TeamList.Item(i).GetCoachID(1)).IsHuman Or CoachList.Item(TeamList.Item(i).GetCoachID(TeamList.Item(i).GetAssignedCoach(2))).IsHuman Then
                For j = 121 To 125
                    A = ScheduleList(j).Count()
                    For X = 1 To A
                        If ScheduleList(j).Item(X).Tournament = True Then
                            bPlaying = False
                            vPtr = 0
                            If ScheduleList(j).Item(X).Home = TeamList.Item(i).TeamID Then
                                If ScheduleList(j).Item(X).Visitor > 0 Then
                                    vPtr = ScheduleList(j).Item(X).Visitor
                                    bPlaying = True
                                End If
                            ElseIf ScheduleList(j).Item(X).Visitor = TeamList.Item(i).TeamID Then
                                If ScheduleList(j).Item(X).Home > 0 Then
                                    vPtr = ScheduleList(j).Item(X).Home
                                    bPlaying = True
                                End If
                            End If
                        Else
                            bPlaying = False
                        End If
                        If bPlaying = True Then
                            If vPtr > 0 Then
                                RatePlayers(TeamList.Item(i).TeamID, vPtr)
                            End If
                        End If
                    Next X
                Next j
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Puts the teams of ConferenceList item iConf in vHolder(1 to NumTeams) and their ConfWins in
    ''' vHold2, most wins first, and clears the slots after them up to 18 to 0. The bubble sort
    ''' swaps only on fewer wins, so teams level on ConfWins keep their conference order.
    ''' </summary>
    Shared Sub SortConferenceByConfWins(ByRef iConf As Integer, ByRef vHolder() As Integer, ByRef vHold2() As Integer)
        Dim j As Integer
        Dim X As Integer
        Dim RankHolder As Integer
        Dim vHold4 As Integer

        ' Clears all 18 slots so entries after NumTeams stay 0 whatever an earlier conference left
        ' there.
        For j = 1 To 18
            vHolder(j) = 0
            vHold2(j) = 0
        Next j
        For j = 1 To ConferenceList.Item(iConf).NumTeams
            vHolder(j) = ConferenceList.Item(iConf).GetTeams(j)
            vHold2(j) = TeamList.Item(vHolder(j)).ConfWins
        Next j
        ' NumTeams passes of adjacent swaps are enough to sort NumTeams entries.
        For X = 1 To ConferenceList.Item(iConf).NumTeams
            For j = 1 To ConferenceList.Item(iConf).NumTeams - 1
                If vHold2(j) < vHold2(j + 1) Then
                    RankHolder = vHold2(j)
                    vHold2(j) = vHold2(j + 1)
                    vHold2(j + 1) = RankHolder
                    vHold4 = vHolder(j)
                    vHolder(j) = vHolder(j + 1)
                    vHolder(j + 1) = vHold4
                End If
            Next j
        Next X
    End Sub

    ''' <summary>
    ''' Returns the highest GameNo on ScheduleList days 1 to 142, or 0 when none is above 0.
    ''' </summary>
    Shared Function HighestGameNo() As Integer
        Dim i As Integer
        Dim j As Integer
        Dim vGameNo As Integer

        ' The scan reaches day 142, the last day on which the post-season code adds games.
        For i = 1 To 142
            For j = 1 To ScheduleList(i).Count()
                If ScheduleList(i).Item(j).GameNo > vGameNo Then
                    vGameNo = ScheduleList(i).Item(j).GameNo
                End If
            Next j
        Next i
        HighestGameNo = vGameNo
    End Function

End Class
