' Drives the computer side of recruiting for every team in TeamList. CPURecruiting spends each
' automatically run team's CurrentBudget on calls, visits, hosted visits, scholarship offers and,
' where the league allows it, bribes, taking candidates from the team's 50-slot watch list. For
' human-owned teams with a human head coach outside auto-offseason, it only charges for calls
' already queued. CPUReevaluate rebuilds those watch lists, ranking candidates by scouted credits
' and favoring positions that are not yet full. Both methods read the shared TeamList,
' RecruitList, CoachList and League state. CPURecruiting indexes its ShortList by watch slot, so
' it depends on the packed watch list that CPUReevaluate writes.
Option Strict Off
Option Explicit On
Imports EVVITO.ModGlobals

Partial Public Class CRecruiting
    ''' <summary>
    ''' Runs one recruiting turn for every team. It first counts, per team and position, the
    ''' recruits holding that team's scholarship offer. It then chooses, for each team, between the
    ''' automatic path and the human path. The automatic path applies when the team is not
    ''' human-owned, the league is in auto-offseason, or the head coach (coach slot 1) is not human.
    ''' The human path only pays for calls the player queued. On the automatic path every action is
    ''' paid from CurrentBudget and is taken only while the budget is strictly greater than its
    ''' cost.
    ''' </summary>
    Private Sub CPURecruiting()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Max As Integer
        Dim pos As Integer
        Dim ActionCost(5) As Integer
        ' PosCount(team, position) holds the offer counts; the first dimension allows team indexes
        ' up to 363 and the second positions 1 to 5, with index 0 of both unused.
        Dim PosCount(363, 5) As Integer
        Dim tTotal As Integer
        Dim tTemp1 As Integer
        Dim tTemp2 As Integer
        Dim tTemp3 As Integer
        Dim tTemp4 As Integer
        Dim tTemp5 As Integer
        Dim tTemp6 As Integer
        Dim tBool1 As Boolean
        Dim tBool2 As Boolean
        Dim tBool3 As Boolean
        Dim tInt1 As Integer
        Dim tRec As clsRecruit
        Dim tListCount As Integer
        Dim tCount2 As Integer

        ' Zero the counts for every team in the list before tallying; rows past TeamList.Count are
        ' left untouched.
        tListCount = TeamList.Count
        For i = 1 To tListCount
            For j = 1 To 5
                PosCount(i, j) = 0
            Next j
        Next i
        tListCount = RecruitList.Count
        ' Tally existing offers: a recruit with an offer from team slot j adds one to that team's
        ' count at the recruit's position. These counts are taken once and are not updated by
        ' offers made later in this call.
        For i = 1 To tListCount
            tRec = RecruitList.Item(i)
            tTotal = TeamList.Count
            For j = 1 To tTotal
                If tRec.ScholarshipOffer(j) = True Then
                    PosCount(j, tRec.Position) = PosCount(j, tRec.Position) + 1
                End If
            Next j
            tRec = Nothing
        Next i
        tTotal = TeamList.Count
        For i = 1 To tTotal
            ShortList = New clsRecruitList
            With TeamList.Item(i)
                ' tBool1 records whether the head coach is human; a team with no coach in slot 1
                ' counts as not human.
                If .GetCoachID(1) > 0 Then
                    tBool1 = CoachList.Item(.GetCoachID(1)).IsHuman
                Else
                    tBool1 = False
                End If
                ' tBool2 does the same for the coach slot named by GetAssignedCoach(1); a zero
                ' slot number or an empty slot counts as not human. It is used later only to
                ' decide whether hosting slots already filled by the player are kept.
                If .GetAssignedCoach(1) > 0 Then
                    If .GetCoachID(.GetAssignedCoach(1)) > 0 Then
                        tBool2 = CoachList.Item(.GetCoachID(.GetAssignedCoach(1))).IsHuman
                    Else
                        tBool2 = False
                    End If
                Else
                    tBool2 = False
                End If
                ' Automatic path. Example: a human-owned team whose head coach is human still
                ' takes this path when League.AutoOffseason is set, and in that case the visit
                ' slots the player already filled are kept below.
                If (.HumanOwned = False) Or League.AutoOffseason Or (tBool1 = False) Then
                    'Dismiss unqualified recruits
                    If League.GameDate = 280 Then
                        ' On day 280 unqualified recruits are dropped. The scan runs backward from
                        ' slot 50, so shifting the later slots up by one never skips an entry:
                        ' removing slot 12 moves 13..50 into 12..49 and clears 50, and slots 13
                        ' and up have already been checked.
                        For j = 50 To 1 Step -1
                            If .GetWatchList(j) > 0 Then
                                If RecruitList.Item(.GetWatchList(j)).Qualified = False Then
                                    For k = j To 50 - 1
                                        .SetWatchList(.GetWatchList(k + 1), k)
                                    Next k
                                    .SetWatchList(0, 50)
                                End If
                            End If
                        Next j
                    End If
                    ' Set Costs
                    ActionCost(1) = 5
                    ActionCost(2) = 20
                    ' Make Shortlist
                    For j = 1 To 50
                        ' Build ShortList in watch-list order. Later steps read ShortList.Item(j)
                        ' with the watch slot number j, so the two name the same recruit only
                        ' while the filled watch slots are packed from slot 1 with no gaps, as the
                        ' dismissal shift above and the fill order in CPUReevaluate leave them.
                        If .GetWatchList(j) > 0 Then
                            tRec = New clsRecruit
                            tRec = RecruitList.Item(.GetWatchList(j))
                            ShortList.Add(tRec)
                        End If
                    Next j
                    ' Pass 1: Calls 
                    For j = 1 To 50
                        ' Calls are rebuilt from scratch each turn, so every slot is cleared
                        ' before the new list is written.
                        .SetCallList(0, j)
                    Next j
                    tCount2 = 0
                    ' Each unsigned watched recruit gets a call costing 5 while the budget exceeds
                    ' 5; calls fill the call list from slot 1 in watch order, counted by tCount2.
                    For j = 1 To 50
                        If .GetWatchList(j) > 0 Then
                            If (ShortList.Item(j).Signed = False) Then
                                If .CurrentBudget > ActionCost(1) Then
                                    tCount2 = tCount2 + 1
                                    .CurrentBudget = .CurrentBudget - ActionCost(1)
                                    .SetCallList(.GetWatchList(j), tCount2)
                                End If
                            End If
                        End If
                    Next j
                    ' Visit Schedule Org
                    If .HumanOwned Then
                        ' Human-owned teams on this path also get game tapes. One random block of
                        ' ten watch slots is picked; for example, tInt1 = 3 gives slots 21 to 30.
                        ' Each filled slot in the block goes into the first empty one of the 10
                        ' tape slots, and setting k to 10 ends the search after one placement.
                        ' Recruits beyond the free tape slots are not added.
                        tInt1 = RandomRange(1, 5)
                        tTemp1 = ((tInt1 - 1) * 10) + 1
                        tTemp2 = tTemp1 + 9
                        If tTemp2 > 50 Then tTemp2 = 50
                        For j = tTemp1 To tTemp2
                            If .GetWatchList(j) > 0 Then
                                For k = 1 To 10
                                    If .GetGameTapes(k) = 0 Then
                                        .SetGameTapes(.GetWatchList(j), k)
                                        k = 10
                                    End If
                                Next k
                            End If
                        Next j
                    End If
                    ' tTemp1 is the number of visit slots (1 to 4) already taken, read as the
                    ' highest filled slot, so new visits go into the slots after it; on every
                    ' other team all four slots are refilled from slot 1.
                    If .HumanOwned And tBool1 Then
                        tTemp1 = 0
                        For j = 1 To 4
                            If .GetVisiting(j) > 0 Then tTemp1 = j
                        Next j
                    Else
                        tTemp1 = 0
                    End If
                    ' Visits are scheduled only on days 134 to 161, 323 to 329, or 344 and later.
                    If (League.GameDate >= 134 And League.GameDate <= 161) Or (League.GameDate >= 323 And League.GameDate <= 329) Or League.GameDate >= 344 Then
                        ' First pass: unsigned recruits with interest from 40 to 90 are visited
                        ' until four slots are filled; j = 50 ends the loop once they are.
                        For j = 1 To 50
                            If tTemp1 < 4 Then
                                If .GetWatchList(j) > 0 Then
                                    If (((ShortList.Item(j).Interest(.TeamID) >= 40) And (ShortList.Item(j).Interest(.TeamID) <= 90) And (ShortList.Item(j).Signed = False))) Then
                                        ' Visit cost by distance: 900 when the recruit's home
                                        ' state is not close to the team's state, 125 for the same
                                        ' state or an MD recruit for a DC team, and 700 for other
                                        ' close states. The not-close test comes first, so the 125
                                        ' rate applies only when GetCloseStates also returns True
                                        ' for the pair.
                                        If GetCloseStates(.GetState, ShortList.Item(j).GetHomeState) = False Then
                                            ActionCost(5) = 900
                                        ElseIf (ShortList.Item(j).GetHomeState = .GetState) Or ((ShortList.Item(j).GetHomeState = "MD") And (.GetState = "DC")) Then
                                            ActionCost(5) = 125
                                        Else
                                            ActionCost(5) = 700
                                        End If
                                        ' A visit is booked only when the budget strictly exceeds
                                        ' its cost; an unaffordable recruit is skipped, and
                                        ' cheaper ones later in the list can still be booked.
                                        If .CurrentBudget > ActionCost(5) Then
                                            tTemp1 = tTemp1 + 1
                                            .CurrentBudget = .CurrentBudget - ActionCost(5)
                                            .SetVisiting(.GetWatchList(j), tTemp1)
                                            ' With a chance equal to the head coach's recruiting
                                            ' rating out of 100, the pitch is the want index 1 to
                                            ' 7 with the largest value, with ties going to the
                                            ' lowest index because the test is strict. Example:
                                            ' wants 3, 8, 8, 2, 0, 5, 1 give pitch 2, and all-zero
                                            ' wants leave pitch 0. Without a head coach, or on a
                                            ' failed roll, a random pitch from 1 to 7 is used.
                                            If TeamList.Item(i).GetCoachID(1) > 0 AndAlso RandomRange(1, 100) <= CoachList.Item(TeamList.Item(i).GetCoachID(1)).GetRecruiting(Coach.Recruiting) Then
                                                tTemp2 = 0
                                                tTemp3 = 0
                                                For k = 1 To 7
                                                    If ShortList.Item(j).GetPlayerWants(k) > tTemp3 Then
                                                        tTemp2 = k
                                                        tTemp3 = ShortList.Item(j).GetPlayerWants(k)
                                                    End If
                                                Next k
                                                .SetVisitPitch(tTemp2, tTemp1)
                                            Else
                                                .SetVisitPitch(RandomRange(1, 7), tTemp1)
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                j = 50
                            End If
                        Next j
                        ' Second pass, run only if slots remain: the interest range widens to 20
                        ' to 100, and recruits already in any of the four visit slots are skipped,
                        ' so none is booked twice. Costs and pitch follow the first pass.
                        If tTemp1 < 4 Then
                            For j = 1 To 50
                                If tTemp1 < 4 Then
                                    If .GetWatchList(j) > 0 Then
                                        If (((ShortList.Item(j).Interest(.TeamID) >= 20) And (ShortList.Item(j).Interest(.TeamID) <= 100) And (ShortList.Item(j).Signed = False))) Then
                                            If (.GetVisiting(1) <> ShortList.Item(j).RecruitID) And (.GetVisiting(2) <> ShortList.Item(j).RecruitID) And (.GetVisiting(3) <> ShortList.Item(j).RecruitID) And (.GetVisiting(4) <> ShortList.Item(j).RecruitID) Then
                                                If GetCloseStates(.GetState, ShortList.Item(j).GetHomeState) = False Then
                                                    ActionCost(5) = 900
                                                ElseIf (ShortList.Item(j).GetHomeState = .GetState) Or ((ShortList.Item(j).GetHomeState = "MD") And (.GetState = "DC")) Then
                                                    ActionCost(5) = 125
                                                Else
                                                    ActionCost(5) = 700
                                                End If
                                                If .CurrentBudget > ActionCost(5) Then
                                                    tTemp1 = tTemp1 + 1
                                                    .CurrentBudget = .CurrentBudget - ActionCost(5)
                                                    .SetVisiting(.GetWatchList(j), tTemp1)
                                                    If TeamList.Item(i).GetCoachID(1) > 0 AndAlso RandomRange(1, 100) <= CoachList.Item(TeamList.Item(i).GetCoachID(1)).GetRecruiting(Coach.Recruiting) Then
                                                        tTemp2 = 0
                                                        tTemp3 = 0
                                                        For k = 1 To 7
                                                            If ShortList.Item(j).GetPlayerWants(k) > tTemp3 Then
                                                                tTemp2 = k
                                                                tTemp3 = ShortList.Item(j).GetPlayerWants(k)
                                                            End If
                                                        Next k
                                                        .SetVisitPitch(tTemp2, tTemp1)
                                                    Else
                                                        .SetVisitPitch(RandomRange(1, 7), tTemp1)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    j = 50
                                End If
                            Next j
                        End If
                    End If
                    ' Home Schedule Org
                    If (.HumanOwned) And ((tBool1) Or (tBool2)) Then
                        ' tTemp1 now counts hosting slots (1 to 3) already taken. They are kept
                        ' when the team is human-owned and either the head coach or the assigned
                        ' coach is human; otherwise all three are refilled.
                        tTemp1 = 0
                        For j = 1 To 3
                            If .GetHosting(j) > 0 Then tTemp1 = j
                        Next j
                    Else
                        tTemp1 = 0
                    End If
                    ' Hosting is skipped on days 78 to 84 and 337 to 343 and allowed on every
                    ' other day.
                    If Not ((League.GameDate >= 78 And League.GameDate <= 84) Or (League.GameDate >= 337 And League.GameDate <= 343)) Then
                        ' First pass: recruits with interest of at least 10 who have not yet
                        ' visited this team and have not given a verbal are hosted, up to three.
                        ' Costs are 750 for a state not close, 125 for the same state or MD to DC,
                        ' and 550 for other close states.
                        For j = 1 To 50
                            If tTemp1 < 3 Then
                                If .GetWatchList(j) > 0 Then
                                    If (((ShortList.Item(j).Interest(.TeamID) >= 10) And (ShortList.Item(j).Visited(.TeamID) = False) And (ShortList.Item(j).Verbal = False))) Then
                                        If GetCloseStates(.GetState, ShortList.Item(j).GetHomeState) = False Then
                                            ActionCost(4) = 750
                                        ElseIf (ShortList.Item(j).GetHomeState = .GetState) Or ((ShortList.Item(j).GetHomeState = "MD") And (.GetState = "DC")) Then
                                            ActionCost(4) = 125
                                        Else
                                            ActionCost(4) = 550
                                        End If
                                        If .CurrentBudget > ActionCost(4) Then
                                            tTemp1 = tTemp1 + 1
                                            .CurrentBudget = .CurrentBudget - ActionCost(4)
                                            .SetHosting(.GetWatchList(j), tTemp1)
                                        End If
                                    End If
                                End If
                            Else
                                j = 50
                            End If
                        Next j
                        ' Second pass lowers the interest floor to 1 and skips recruits already in
                        ' any hosting slot.
                        If tTemp1 < 3 Then
                            For j = 1 To 50
                                If tTemp1 < 3 Then
                                    If .GetWatchList(j) > 0 Then
                                        If (((ShortList.Item(j).Interest(.TeamID) >= 1) And (ShortList.Item(j).Visited(.TeamID) = False) And (ShortList.Item(j).Verbal = False))) Then
                                            If (.GetHosting(1) <> ShortList.Item(j).RecruitID) And (.GetHosting(2) <> ShortList.Item(j).RecruitID) And (.GetHosting(3) <> ShortList.Item(j).RecruitID) Then
                                                If GetCloseStates(.GetState, ShortList.Item(j).GetHomeState) = False Then
                                                    ActionCost(4) = 750
                                                ElseIf (ShortList.Item(j).GetHomeState = .GetState) Or ((ShortList.Item(j).GetHomeState = "MD") And (.GetState = "DC")) Then
                                                    ActionCost(4) = 125
                                                Else
                                                    ActionCost(4) = 550
                                                End If
                                                If .CurrentBudget > ActionCost(4) Then
                                                    tTemp1 = tTemp1 + 1
                                                    .CurrentBudget = .CurrentBudget - ActionCost(4)
                                                    .SetHosting(.GetWatchList(j), tTemp1)
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    j = 50
                                End If
                            Next j
                        End If
                    End If
                    ' Schollies
                    For j = 1 To 50
                        ' Scholarship offers run in watch order while ScholarshipsAvail is above
                        ' zero; when it reaches zero, j = 50 ends the loop.
                        If .ScholarshipsAvail > 0 Then
                            tBool3 = False
                            If .GetWatchList(j) > 0 Then
                                ' tBool3 allows an offer: always for an uncommitted recruit, and
                                ' on a 5 percent roll for one already committed to a team.
                                If ShortList.Item(j).CommittedTeam > 0 Then
                                    If RandomRange(1, 100) <= 5 Then
                                        tBool3 = True
                                    Else
                                        tBool3 = False
                                    End If
                                Else
                                    tBool3 = True
                                End If
                                ' The interest needed for an offer falls as the season advances:
                                ' 75 up to day 281, 60 to day 302, 40 to day 316, 20 to day 330
                                ' and 5 after. tTemp1 is reused for the bribe roll below, but it
                                ' is recomputed here before each use.
                                If League.GameDate <= 281 Then
                                    tTemp1 = 75
                                ElseIf League.GameDate <= 302 Then
                                    tTemp1 = 60
                                ElseIf League.GameDate <= 316 Then
                                    tTemp1 = 40
                                ElseIf League.GameDate <= 330 Then
                                    tTemp1 = 20
                                Else
                                    tTemp1 = 5
                                End If
                                ' An offer also needs no earlier offer from this team, and either
                                ' fewer than two offers at the recruit's position in the
                                ' start-of-turn tally or a CreditsPot of at least 650. Example:
                                ' with PosCount 2 at the position, a recruit with CreditsPot 600
                                ' is passed over, while one with 700 gets an offer.
                                If tBool3 And (ShortList.Item(j).Interest(.TeamID) >= tTemp1) And (ShortList.Item(j).ScholarshipOffer(.TeamID) = False) And ((PosCount(i, ShortList.Item(j).Position) < 2) Or (ShortList.Item(j).CreditsPot >= 650)) Then
                                    .ScholarshipsAvail = .ScholarshipsAvail - 1
                                    RecruitList.Item(.GetWatchList(j)).ScholarshipOffer(.TeamID) = True
                                    ' A bribe is considered only when the league allows illegal
                                    ' recruiting and GetBribes shows no bribe from this team yet.
                                    If (League.AllowIllegalRec = True) And (ShortList.Item(j).GetBribes(.TeamID) = 0) Then
                                        tTemp1 = RandomRange(1, 1000)
                                        If .GetCoachID(1) > 0 Then
                                            ' The bribe chance per thousand grows with the square
                                            ' of the head coach's missing integrity: Integrity 60
                                            ' gives 40 * (40 / 20) = 80, an 8 percent chance, and
                                            ' Integrity 100 gives 0, which never succeeds. With no
                                            ' head coach the threshold is -100, which no roll from
                                            ' 1 to 1000 can meet.
                                            tTemp5 = 100 - CoachList.Item(.GetCoachID(1)).Integrity
                                            tTemp5 = Int(tTemp5 * (tTemp5 / 20))
                                        Else
                                            tTemp5 = -100
                                        End If
                                        If tTemp1 <= tTemp5 Then
                                            ' The budget caps the bribe level: 70000 or more
                                            ' allows level 6, 40000 level 5, 15000 level 4, 7500
                                            ' level 3, 6000 level 2, 5000 level 1, and less than
                                            ' 5000 allows none.
                                            If .CurrentBudget >= 70000 Then
                                                tTemp3 = 6
                                            ElseIf .CurrentBudget >= 40000 Then
                                                tTemp3 = 5
                                            ElseIf .CurrentBudget >= 15000 Then
                                                tTemp3 = 4
                                            ElseIf .CurrentBudget >= 7500 Then
                                                tTemp3 = 3
                                            ElseIf .CurrentBudget >= 6000 Then
                                                tTemp3 = 2
                                            ElseIf .CurrentBudget >= 5000 Then
                                                tTemp3 = 1
                                            Else
                                                tTemp3 = 0
                                            End If
                                            ' The wanted level grows by one per 600 CreditsPot and
                                            ' is then capped by the budget level. Example:
                                            ' CreditsPot 1300 gives Int(2.17) + 1 = 3; a budget of
                                            ' 10000 caps it at 3, so the level is 3, while a
                                            ' budget of 6500 brings it down to 2.
                                            tTemp4 = Int(ShortList.Item(j).CreditsPot / 600) + 1
                                            If tTemp3 < tTemp4 Then tTemp4 = tTemp3
                                            ' The acceptance chance in percent blends (11 -
                                            ' ParentsWealth) / 10 with (100 - Personality) / 100,
                                            ' weighting the wealth term more at higher levels,
                                            ' from 30/70 at level 1 to 80/20 at level 6. Example:
                                            ' level 3, ParentsWealth 6, Personality 40 gives
                                            ' Int(0.5 * 50) + Int(0.6 * 50) = 25 + 30 = 55. Level
                                            ' 0 leaves tInt1 at 0, so no roll succeeds.
                                            tInt1 = 0
                                            If tTemp4 = 1 Then
                                                tInt1 = Int(((11 - ShortList.Item(j).ParentsWealth) / 10) * 30) + Int(((100 - ShortList.Item(j).Personality) / 100) * 70)
                                            ElseIf tTemp4 = 2 Then
                                                tInt1 = Int(((11 - ShortList.Item(j).ParentsWealth) / 10) * 40) + Int(((100 - ShortList.Item(j).Personality) / 100) * 60)
                                            ElseIf tTemp4 = 3 Then
                                                tInt1 = Int(((11 - ShortList.Item(j).ParentsWealth) / 10) * 50) + Int(((100 - ShortList.Item(j).Personality) / 100) * 50)
                                            ElseIf tTemp4 = 4 Then
                                                tInt1 = Int(((11 - ShortList.Item(j).ParentsWealth) / 10) * 60) + Int(((100 - ShortList.Item(j).Personality) / 100) * 40)
                                            ElseIf tTemp4 = 5 Then
                                                tInt1 = Int(((11 - ShortList.Item(j).ParentsWealth) / 10) * 70) + Int(((100 - ShortList.Item(j).Personality) / 100) * 30)
                                            ElseIf tTemp4 = 6 Then
                                                tInt1 = Int(((11 - ShortList.Item(j).ParentsWealth) / 10) * 80) + Int(((100 - ShortList.Item(j).Personality) / 100) * 20)
                                            End If
                                            ' On a successful roll the level is stored for this
                                            ' team with SetBribes. The budget pays 1000, 2000,
                                            ' 5000, 10000, 20000 or 35000 for levels 1 to 6, and
                                            ' interest rises by 1, 3, 5, 10, 20 or 35. Each cost
                                            ' is below the budget threshold that allowed its
                                            ' level, so the budget stays positive.
                                            If RandomRange(1, 100) <= tInt1 Then
                                                RecruitList.Item(.GetWatchList(j)).SetBribes(tTemp4, .TeamID)
                                                If tTemp4 = 1 Then
                                                    .CurrentBudget = .CurrentBudget - 1000
                                                    RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) = RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) + 1
                                                ElseIf tTemp4 = 2 Then
                                                    .CurrentBudget = .CurrentBudget - 2000
                                                    RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) = RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) + 3
                                                ElseIf tTemp4 = 3 Then
                                                    .CurrentBudget = .CurrentBudget - 5000
                                                    RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) = RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) + 5
                                                ElseIf tTemp4 = 4 Then
                                                    .CurrentBudget = .CurrentBudget - 10000
                                                    RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) = RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) + 10
                                                ElseIf tTemp4 = 5 Then
                                                    .CurrentBudget = .CurrentBudget - 20000
                                                    RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) = RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) + 20
                                                ElseIf tTemp4 = 6 Then
                                                    .CurrentBudget = .CurrentBudget - 35000
                                                    RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) = RecruitList.Item(.GetWatchList(j)).Interest(.TeamID) + 35
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Setting j to 50 stops offers once scholarships run out.
                            j = 50
                        End If
                    Next j
                Else
                    'Human Coach
                    ActionCost(1) = 5
                    ' Human path: each call the player queued costs 5. Once the budget is 5 or
                    ' less, this call and every later queued call are cleared from their slots.
                    For j = 1 To 50
                        If .GetCallList(j) > 0 Then
                            If .CurrentBudget > ActionCost(1) Then
                                .CurrentBudget = .CurrentBudget - ActionCost(1)
                            Else
                                .SetCallList(0, j)
                            End If
                        End If
                    Next j
                End If
            End With
            ' ShortList is a shared field rebuilt for each team and released after it.
            ShortList = Nothing
        Next i
    End Sub
    ''' <summary>
    ''' Rebuilds the watch list of every automatically run team. It gathers candidates per team,
    ''' each scored by the team's ScoutedCredits for that recruit, and sorts them by score from high
    ''' to low. It then writes up to 50 of them into the watch list, filling positions that still
    ''' need players first. Human-owned teams with a human head coach outside auto-offseason are
    ''' left unchanged.
    ''' </summary>
    Private Sub CPUReevaluate()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        ' tTemp(team, n) holds the RecruitList index of a team's n-th candidate and tTemp2(team,
        ' n) its score; tCount2(team) is how many candidates the team has so far.
        Dim tTemp(363, 1800) As Integer
        Dim tTemp2(363, 1800) As Integer
        Dim tTemp1 As Integer
        Dim tTemp3 As Integer
        Dim tBool(5) As Boolean
        ' tPos(team, position) counts recruits already committed to the team at each position.
        Dim tPos(363, 5) As Integer
        Dim tCount1 As Integer
        Dim tBool1 As Boolean
        Dim tBool2 As Boolean
        Dim tBool3 As Boolean
        Dim tInt1 As Integer
        Dim tString1 As String
        Dim tInt2 As Integer
        Dim tInt3 As Integer
        Dim tSAT(363) As Integer
        Dim tCount2(363) As Integer
        Dim tRec As clsRecruit
        Dim tListCount As Integer

        ' tSAT keeps each team's minimum test score from GetMinTestScore for the admission checks
        ' below.
        tListCount = TeamList.Count
        For i = 1 To tListCount
            For j = 1 To 5
                tPos(i, j) = 0
            Next j
            tCount2(i) = 0
            tSAT(i) = GetMinTestScore(TeamList.Item(i).TeamID)
        Next i
        tListCount = RecruitList.Count
        For i = 1 To tListCount
            tRec = RecruitList.Item(i)
            ' Committed recruits count toward their team's position totals whether or not they
            ' have signed.
            If tRec.CommittedTeam > 0 Then
                tPos(tRec.CommittedTeam, tRec.Position) = tPos(tRec.CommittedTeam, tRec.Position) + 1
            End If
            ' A recruit who is neither verbal nor signed becomes a candidate for every team the
            ' recruit has some interest in, provided the recruit meets that team's minimum score;
            ' recruits with Year above 0 skip the score check.
            If (tRec.Verbal = False) And (tRec.Signed = False) Then
                tInt2 = tRec.SAT
                For j = 1 To TeamList.Count
                    If tRec.Interest(TeamList.Item(j).TeamID) > 0 And ((tInt2 >= tSAT(j) And tRec.Year = 0) Or (tRec.Year > 0)) Then
                        tCount2(j) = tCount2(j) + 1
                        tTemp(j, tCount2(j)) = i
                        tTemp2(j, tCount2(j)) = tRec.ScoutedCredits(TeamList.Item(j).TeamID)
                    End If
                Next j
            End If
            tRec = Nothing
        Next i
        tListCount = TeamList.Count
        For i = 1 To tListCount
            With TeamList.Item(i)
                tCount1 = 0
                If .GetCoachID(1) > 0 Then
                    tBool2 = CoachList.Item(.GetCoachID(1)).IsHuman
                Else
                    tBool2 = False
                End If
                ' Same automatic-path test as in CPURecruiting; other teams keep their watch lists
                ' as they are.
                If (.HumanOwned = False) Or League.AutoOffseason Or (tBool2 = False) Then
                    ' A position is treated as full when commitments plus current scholarship
                    ' players at that position with Experience below 4 and Credits below 930
                    ' exceed 3. Example: 2 commits and 2 such players make 4, so tBool is False
                    ' for that position.
                    For j = 1 To 5
                        tCount1 = tPos(i, j)
                        For k = 1 To .NumPlayers
                            With PlayerList.Item(.GetCurrentPlayers(k))
                                If (.Position = j) And (.Experience < 4) And (.Credits < 930) And (.Scholarship = True) Then
                                    tCount1 = tCount1 + 1
                                End If
                            End With
                        Next k
                        If tCount1 > 3 Then
                            tBool(j) = False
                        Else
                            tBool(j) = True
                        End If
                    Next j
                    ' tBool3 is True when the coach in the assigned slot is human; such a team has
                    ' its existing watch list merged into the candidates instead of a search of
                    ' the whole recruit list.
                    If .GetCoachID(.GetAssignedCoach(1)) > 0 Then
                        If CoachList.Item(.GetCoachID(.GetAssignedCoach(1))).IsHuman Then
                            tBool3 = True
                        Else
                            tBool3 = False
                        End If
                    Else
                        tBool3 = False
                    End If
                    If tBool3 Then
                        tTemp1 = tCount2(i)
                        ' Clear any watch slot holding a recruit who is already a candidate, so
                        ' the merge below adds each recruit once; k = 50 stops at the first match.
                        For j = 1 To tTemp1
                            For k = 1 To 50
                                If .GetWatchList(k) = tTemp(i, j) Then
                                    .SetWatchList(0, k)
                                    k = 50
                                End If
                            Next k
                        Next j
                        ' Add the remaining watched recruits, scored by this team's scouted
                        ' credits, while the candidate count is below 50.
                        For j = 1 To 50
                            If (.GetWatchList(j) > 0) And (tCount2(i) < 50) Then
                                tCount2(i) = tCount2(i) + 1
                                tTemp(i, tCount2(i)) = .GetWatchList(j)
                                tTemp2(i, tCount2(i)) = RecruitList.Item(.GetWatchList(j)).ScoutedCredits(.TeamID)
                            End If
                        Next j
                    Else
                        ' Otherwise search the whole recruit list. tInt2 is the team's combined
                        ' current and historical prestige, which decides how high a CreditsPot the
                        ' team reaches for.
                        tInt1 = .TeamID
                        tString1 = .GetState
                        tInt2 = .CurrentPrestige + .HistoricalPrestige
                        ' Reusing tListCount does not change the outer team loop, because a For
                        ' loop's bound is fixed when the loop starts.
                        tListCount = RecruitList.Count
                        For j = 1 To tListCount
                            With RecruitList.Item(j)
                                ' Once 50 candidates exist, j is set to the list count to end the
                                ' search.
                                If tCount2(i) < 50 Then
                                    tBool1 = True
                                    ' Skip recruits already among the first 50 candidates, and
                                    ' Year 0 recruits below the team's minimum score.
                                    For k = 1 To 50
                                        If tTemp(i, k) = j Then tBool1 = False
                                    Next k
                                    If (.SAT < tSAT(tInt1)) And (.Year = 0) Then
                                        tBool1 = False
                                    End If
                                    If tBool1 And (.Verbal = False) And (.Signed = False) Then
                                        If GetCloseStates(tString1, .GetHomeState) Then
                                            ' Nearby recruits with CreditsPot up to 1500 are taken
                                            ' by chance and only up to a prestige-based cap, with
                                            ' the score cut to 90 percent. Before day 252 it takes
                                            ' a 20 percent roll and a cap of (Int(prestige / 10) +
                                            ' 1) * 200; later, a 40 percent roll and + 1.5.
                                            ' Example: prestige 37 gives a cap of 800 before day
                                            ' 252 and 900 after.
                                            If .CreditsPot <= 1500 Then
                                                If League.GameDate < 252 Then
                                                    If (RandomRange(1, 100) <= 20) AndAlso (.CreditsPot <= (Int(tInt2 / 10) + 1) * 200) Then
                                                        tCount2(i) = tCount2(i) + 1
                                                        tTemp(i, tCount2(i)) = j
                                                        ' Assigning the 90 percent score to an Integer
                                                        ' rounds it, so 845 * 0.9 = 760.5 is stored as 760.
                                                        tTemp2(i, tCount2(i)) = .ScoutedCredits(tInt1) * 0.9
                                                    End If
                                                Else
                                                    If (RandomRange(1, 100) <= 40) AndAlso (.CreditsPot <= (Int(tInt2 / 10) + 1.5) * 200) Then
                                                        tCount2(i) = tCount2(i) + 1
                                                        tTemp(i, tCount2(i)) = j
                                                        tTemp2(i, tCount2(i)) = .ScoutedCredits(tInt1) * 0.9
                                                    End If
                                                End If
                                            ElseIf tInt2 >= 50 Then
                                                ' Nearby recruits above 1500 CreditsPot: a team with
                                                ' prestige of 50 or more always adds them at full
                                                ' score. A lower-prestige team adds them only from
                                                ' day 159, with a 40 percent roll before day 252 and
                                                ' 80 percent after.
                                                tCount2(i) = tCount2(i) + 1
                                                tTemp(i, tCount2(i)) = j
                                                tTemp2(i, tCount2(i)) = .ScoutedCredits(tInt1)
                                            ElseIf League.GameDate >= 159 Then
                                                If League.GameDate < 252 Then
                                                    If RandomRange(1, 100) <= 40 Then
                                                        tCount2(i) = tCount2(i) + 1
                                                        tTemp(i, tCount2(i)) = j
                                                        tTemp2(i, tCount2(i)) = .ScoutedCredits(tInt1)
                                                    End If
                                                Else
                                                    If RandomRange(1, 100) <= 80 Then
                                                        tCount2(i) = tCount2(i) + 1
                                                        tTemp(i, tCount2(i)) = j
                                                        tTemp2(i, tCount2(i)) = .ScoutedCredits(tInt1)
                                                    End If
                                                End If
                                            End If
                                        ' Distant recruits with CreditsPot of 1500 or more follow
                                        ' the same prestige rule with lower odds: 15 percent
                                        ' before day 252 and 40 percent after.
                                        ElseIf .CreditsPot >= 1500 Then
                                            If tInt2 >= 50 Then
                                                tCount2(i) = tCount2(i) + 1
                                                tTemp(i, tCount2(i)) = j
                                                tTemp2(i, tCount2(i)) = .ScoutedCredits(tInt1)
                                            ElseIf League.GameDate >= 159 Then
                                                If League.GameDate < 252 Then
                                                    If RandomRange(1, 100) <= 15 Then
                                                        tCount2(i) = tCount2(i) + 1
                                                        tTemp(i, tCount2(i)) = j
                                                        tTemp2(i, tCount2(i)) = .ScoutedCredits(tInt1)
                                                    End If
                                                Else
                                                    If RandomRange(1, 100) <= 40 Then
                                                        tCount2(i) = tCount2(i) + 1
                                                        tTemp(i, tCount2(i)) = j
                                                        tTemp2(i, tCount2(i)) = .ScoutedCredits(tInt1)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' Distant recruits below 1500 are the least likely
                                            ' picks: a 5 percent roll before day 252 and 25
                                            ' percent after, with the same prestige caps and 90
                                            ' percent score as nearby ones.
                                            If League.GameDate < 252 Then
                                                If (RandomRange(1, 100) <= 5) AndAlso (.CreditsPot <= (Int(tInt2 / 10) + 1) * 200) Then
                                                    tCount2(i) = tCount2(i) + 1
                                                    tTemp(i, tCount2(i)) = j
                                                    tTemp2(i, tCount2(i)) = .ScoutedCredits(tInt1) * 0.9
                                                End If
                                            Else
                                                If (RandomRange(1, 100) <= 25) AndAlso (.CreditsPot <= (Int(tInt2 / 10) + 1.5) * 200) Then
                                                    tCount2(i) = tCount2(i) + 1
                                                    tTemp(i, tCount2(i)) = j
                                                    tTemp2(i, tCount2(i)) = .ScoutedCredits(tInt1) * 0.9
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    j = RecruitList.Count
                                End If
                            End With
                        Next j
                    End If
                    ' Bubble sort of the team's candidates by score from high to low, swapping
                    ' index and score together; equal scores keep their order.
                    For j = 1 To tCount2(i)
                        For k = 1 To tCount2(i) - 1
                            If tTemp2(i, k) < tTemp2(i, k + 1) Then
                                tTemp3 = tTemp(i, k)
                                tTemp(i, k) = tTemp(i, k + 1)
                                tTemp(i, k + 1) = tTemp3
                                tTemp3 = tTemp2(i, k)
                                tTemp2(i, k) = tTemp2(i, k + 1)
                                tTemp2(i, k + 1) = tTemp3
                            End If
                        Next k
                    Next j
                    ' The watch list is cleared and refilled from slot 1, so filled slots stay
                    ' packed, which CPURecruiting's ShortList indexing relies on.
                    For j = 1 To 50
                        .SetWatchList(0, j)
                    Next j
                    tCount1 = 0
                    ' First pass keeps score order and takes candidates at positions still open,
                    ' or with a score of at least 930, up to 50.
                    For j = 1 To tCount2(i)
                        If tCount1 < 50 Then
                            If (tBool(RecruitList.Item(tTemp(i, j)).Position) = True) Or (tTemp2(i, j) >= 930) Then
                                tCount1 = tCount1 + 1
                                .SetWatchList(tTemp(i, j), tCount1)
                            End If
                        Else
                            j = tCount2(i)
                        End If
                    Next j
                    ' If fewer than 10 were placed, candidates at full positions with scores below
                    ' 930 fill in after them, again up to 50. Example: 6 placed in the first pass
                    ' leaves room for up to 44 from the second.
                    If tCount1 < 10 Then
                        For j = 1 To tCount2(i)
                            If tCount1 < 50 Then
                                If (tBool(RecruitList.Item(tTemp(i, j)).Position) = False) And (tTemp2(i, j) < 930) Then
                                    tCount1 = tCount1 + 1
                                    .SetWatchList(tTemp(i, j), tCount1)
                                End If
                            Else
                                j = tCount2(i)
                            End If
                        Next j
                    End If
                End If
            End With
        Next i
    End Sub
End Class
