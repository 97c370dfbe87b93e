' Fills in each team's starting state for a new league: budget from historical prestige minus
' assistant contracts, the slot-1 coach's style settings, defensive and offensive set weights,
' practice time, players' starting defensive and offensive awareness, assistant roles, and cleared
' head-to-head and playbook entries. SetupTeams makes one pass per team over the shared TeamList,
' CoachList and PlayerList, and each awareness loop must follow the section that fills the
' DefSets, GamePlanAmps and PracticePercents arrays it reads. GetPlayIQ supplies the IQ modifier
' both loops add, GetPoints draws a random value by prestige and level, and loadLeague clears the
' EVVITO database references and opens the load-league page.
Imports ElectricUI

Partial Class create3
    Inherits BasePageHandler
    Implements ICustomPageBackground 'background image

    Private Sub SetupTeams()
        Dim i, j As Integer
        ' Each array uses indexes 1 to 3, one per defensive or offensive slot of the team being
        ' processed; every branch below assigns all three, so no value carries over from the
        ' previous team.
        Dim DefSets(3) As Integer
        Dim GamePlanAmps(3) As Integer
        Dim PracticePercents(3) As Integer
        Dim boolAssigned As Boolean
        Dim intTrans, intHalf, intNewAmp, intReplaceSet As Integer
        Dim intPlayIQ, intAmp, intTopSpot, intTopVal, intTopSkill As Integer
        Dim j2 As Integer
        Dim objplayer As clsPlayer
        Dim intTeamCount As Integer = TeamList.Count
        For j = 1 To intTeamCount
            'first set the budgets and stuff
            j2 = TeamList(j).HistoricalPrestige
            ' j2 holds the prestige only for these tiers and is reused later as the slot counter.
            ' Budget is prestige times a per-tier rate plus 125000, the rate rising by 500 every
            ' ten points above 30: prestige 45 gives 45 * 3500 + 125000 = 282500. Tiers meet with
            ' a jump, so 30 gives 200000 while 31 gives 218000.
            If j2 <= 30 Then
                TeamList(j).OrigBudget = (j2 * 2500) + 125000
            ElseIf j2 <= 40 Then
                TeamList(j).OrigBudget = (j2 * 3000) + 125000
            ElseIf j2 <= 50 Then
                TeamList(j).OrigBudget = (j2 * 3500) + 125000
            ElseIf j2 <= 60 Then
                TeamList(j).OrigBudget = (j2 * 4000) + 125000
            ElseIf j2 <= 70 Then
                TeamList(j).OrigBudget = (j2 * 4500) + 125000
            Else
                TeamList(j).OrigBudget = (j2 * 5000) + 125000
            End If

            ' The budget starts at OrigBudget and loses the yearly contract of each coach in slots
            ' 2 to 4; slot 1 is not charged here.
            TeamList(j).CurrentBudget = TeamList(j).OrigBudget
            For i = 2 To 4
                TeamList(j).CurrentBudget = TeamList(j).CurrentBudget - CoachList(TeamList(j).GetCoachID(i)).ContractPerYear
            Next i
            ' PressOpt takes the slot-1 coach's FullCtD and the next four team fields copy the
            ' same-named coach fields; this coach's FullCtD and TransOff also choose the defense
            ' and offense branches below.
            TeamList(j).PressOpt = CoachList(TeamList(j).GetCoachID(1)).FullCtD
            TeamList(j).TransOff = CoachList(TeamList(j).GetCoachID(1)).TransOff
            TeamList(j).NormalOff = CoachList(TeamList(j).GetCoachID(1)).NormalOff
            TeamList(j).OffFocus = CoachList(TeamList(j).GetCoachID(1)).OffFocus
            TeamList(j).OffPace = CoachList(TeamList(j).GetCoachID(1)).OffPace

            'now to set the defense sets and tempo
            If CoachList(TeamList(j).GetCoachID(1)).FullCtD >= 5 Then
                'mostly zone based practice
                PracticePercents(1) = 20
                ' Practice shares for the three defensive slots. In every pairing of a defense
                ' branch with an offense branch, plus the three 5% entries added later, the shares
                ' passed to SetPracticeSet total 100 (45 defense, 40 offense, 15 fixed).
                PracticePercents(2) = 15
                PracticePercents(3) = 10

                ' Zone plans: MainDef gets a random share (70 to 90 here, 80 to 99 in the next
                ' branch), MainPress + 5 is registered with 100, and a third set gets what is left
                ' of MainDef's share.
                DefSets(1) = CoachList(TeamList(j).GetCoachID(1)).MainDef
                DefSets(2) = CoachList(TeamList(j).GetCoachID(1)).MainPress + 5

                intReplaceSet = RandomRange(70, 90)
                'now to set the defense tempo
                TeamList(j).SetDefenseSets(intReplaceSet, DefSets(1))
                TeamList(j).SetDefenseSets(100, DefSets(2))
                ' The third set is 1 when MainDef is above 1 and a random 2 to 5 otherwise, so it
                ' never equals MainDef.
                If CoachList(TeamList(j).GetCoachID(1)).MainDef > 1 Then
                    DefSets(3) = 1
                Else
                    DefSets(3) = RandomRange(2, 5)
                End If
                ' MainDef's share and the third set's share add to 100; a roll of 80 gives 80 and
                ' 20.
                TeamList(j).SetDefenseSets(100 - intReplaceSet, DefSets(3))

            ElseIf CoachList(TeamList(j).GetCoachID(1)).FullCtD >= 3 Then
                'mostly zone
                PracticePercents(1) = 25
                PracticePercents(2) = 10
                PracticePercents(3) = 10

                DefSets(1) = CoachList(TeamList(j).GetCoachID(1)).MainDef
                DefSets(2) = CoachList(TeamList(j).GetCoachID(1)).MainPress + 5

                ' A higher roll range than the first zone branch, leaving the third set a smaller
                ' share.
                intReplaceSet = RandomRange(80, 99)
                'now to set the defense tempo
                TeamList(j).SetDefenseSets(intReplaceSet, DefSets(1))
                TeamList(j).SetDefenseSets(100, DefSets(2))
                ' Same rule as the first branch: set 1 when MainDef is above 1, else a random 2 to
                ' 5.
                If CoachList(TeamList(j).GetCoachID(1)).MainDef > 1 Then DefSets(3) = 1 Else DefSets(3) = RandomRange(2, 5)
                TeamList(j).SetDefenseSets(100 - intReplaceSet, DefSets(3))
            ElseIf CoachList(TeamList(j).GetCoachID(1)).FullCtD <= 2 Then
                'mostly man
                PracticePercents(1) = 30
                PracticePercents(2) = 15
                PracticePercents(3) = 0

                ' Man plan: only MainDef and one alternate get shares; DefSets(3) = 0 together
                ' with PracticePercents(3) = 0 keeps slot 3 out of both the practice loop and the
                ' awareness boost loop.
                DefSets(1) = CoachList(TeamList(j).GetCoachID(1)).MainDef
                DefSets(3) = 0

                intReplaceSet = RandomRange(75, 95)
                'now to set the defense tempo
                TeamList(j).SetDefenseSets(intReplaceSet, DefSets(1))
                ' The alternate is chosen the way the zone plans choose their third set and takes
                ' 100 minus MainDef's share, e.g. 90 and 10.
                If CoachList(TeamList(j).GetCoachID(1)).MainDef > 1 Then
                    DefSets(2) = 1
                Else
                    DefSets(2) = RandomRange(2, 5)
                End If
                TeamList(j).SetDefenseSets(100 - intReplaceSet, DefSets(2))
            End If
            'add defense to practice sets
            For i = 1 To 3
                ' Only nonzero defensive sets enter practice, each under its set number plus 10,
                ' so set 2 becomes practice entry 12; the offense practice entries added below use
                ' the numbers 1 to 10.
                If DefSets(i) > 0 Then TeamList(j).SetPracticeSet(PracticePercents(i), DefSets(i) + 10)
            Next i
            'set defense aware
            For i = 1 To TeamList(j).NumPlayers
                ' Every player starts with 10 awareness in set 1, in one random set from 2 to 5,
                ' and in set 6.
                objplayer = PlayerList(TeamList(j).GetCurrentPlayers(i))
                objplayer.SetDefenseAware(10, 1)
                objplayer.SetDefenseAware(10, RandomRange(2, 5))
                objplayer.SetDefenseAware(10, 6)
                ' The IQ modifier is added to each boost below, so its effect grows with
                ' experience as well.
                intPlayIQ = GetPlayIQ(objplayer)

                ' Players with Experience of 1 or less keep only the base values; others gain (amp
                ' + IQ modifier) * (Experience - 1) in each practiced defensive set.
                If objplayer.Experience > 1 Then
                    For j2 = 1 To 3
                        If PracticePercents(j2) > 0 Then
                            intAmp = 0
                            ' Amp comes from the slot-1 coach's GetDefSkill(1) tier (90, 70, 50,
                            ' 30, below 30) and the slot's share: 30 is matched exactly, 25 and 20
                            ' fall in the >= 20 row, 15 and 10 in the >= 10 row.
                            If CoachList(TeamList(j).GetCoachID(1)).GetDefSkill(1) >= 90 Then
                                If PracticePercents(j2) = 30 Then
                                    intAmp = 52
                                ElseIf PracticePercents(j2) >= 20 Then
                                    intAmp = 30
                                ElseIf PracticePercents(j2) >= 10 Then
                                    intAmp = 26
                                End If
                            ElseIf CoachList(TeamList(j).GetCoachID(1)).GetDefSkill(1) >= 70 Then
                                If PracticePercents(j2) = 30 Then
                                    intAmp = 45
                                ElseIf PracticePercents(j2) >= 20 Then
                                    intAmp = 29
                                ElseIf PracticePercents(j2) >= 10 Then
                                    intAmp = 26
                                End If
                            ElseIf CoachList(TeamList(j).GetCoachID(1)).GetDefSkill(1) >= 50 Then
                                If PracticePercents(j2) = 30 Then
                                    intAmp = 39
                                ElseIf PracticePercents(j2) >= 20 Then
                                    intAmp = 26
                                ElseIf PracticePercents(j2) >= 10 Then
                                    intAmp = 25
                                End If
                            ElseIf CoachList(TeamList(j).GetCoachID(1)).GetDefSkill(1) >= 30 Then
                                If PracticePercents(j2) = 30 Then
                                    intAmp = 33
                                ElseIf PracticePercents(j2) >= 20 Then
                                    intAmp = 23
                                ElseIf PracticePercents(j2) >= 10 Then
                                    intAmp = 22
                                End If
                            Else
                                If PracticePercents(j2) = 30 Then
                                    intAmp = 30
                                ElseIf PracticePercents(j2) >= 20 Then
                                    intAmp = 22
                                ElseIf PracticePercents(j2) >= 10 Then
                                    intAmp = 19
                                End If
                            End If
                            ' Worked case: coach skill 75 and share 30 give amp 45; IQ modifier +1
                            ' and Experience 3 add (45 + 1) * 2 = 92, so a base of 10 becomes 102
                            ' before the cap.
                            intNewAmp = objplayer.GetDefenseAware(DefSets(j2)) + ((intAmp + intPlayIQ) * (objplayer.Experience - 1))
                            objplayer.SetDefenseAware(intNewAmp, DefSets(j2))
                            ' The cap is applied after the write, by reading the value back and
                            ' overwriting it with 100.
                            If objplayer.GetDefenseAware(DefSets(j2)) > 100 Then objplayer.SetDefenseAware(100, DefSets(j2))
                        End If
                    Next j2
                End If
                objplayer = Nothing
            Next i

            'Now to set up the offensive tempo
            If CoachList(TeamList(j).GetCoachID(1)).TransOff >= 70 Then
                'fast break
                PracticePercents(1) = 25
                ' TransOff of 70 or more gives a two-set fast-break plan; 30 up to 70 and below 30
                ' give three-set plans. Each plan picks distinct set numbers from 1 to 7 and gives
                ' them shares totalling 100.
                PracticePercents(2) = 15
                PracticePercents(3) = 0

                boolAssigned = False
                intHalf = RandomRange(70, 90)
                GamePlanAmps(1) = RandomRange(1, 7)
                ' Redraws until the second set differs from the first; the loop ends as soon as
                ' another number from 1 to 7 comes up.
                Do Until boolAssigned
                    GamePlanAmps(2) = RandomRange(1, 7)
                    If GamePlanAmps(2) = GamePlanAmps(1) Then
                        boolAssigned = False
                    Else
                        boolAssigned = True
                    End If
                Loop
                ' Slot 3 is 0 in this plan, so it gets no offense share or practice entry, and
                ' PracticePercents(3) = 0 keeps it out of the awareness boosts.
                GamePlanAmps(3) = 0
                TeamList(j).SetOffenseSets(intHalf, GamePlanAmps(1))
                ' The second set takes what the half-court roll leaves, e.g. 80 leaves 20.
                TeamList(j).SetOffenseSets(100 - intHalf, GamePlanAmps(2))

            ElseIf CoachList(TeamList(j).GetCoachID(1)).TransOff >= 30 Then
                'balanced break!
                PracticePercents(1) = 20
                PracticePercents(2) = 10
                PracticePercents(3) = 10

                boolAssigned = False
                intHalf = RandomRange(60, 80)
                ' The remainder after the main share is split about 65/35 with truncation: intHalf
                ' 70 leaves 30, intTrans = Int(19.5) = 19, and the third set gets 100 - 70 - 19 =
                ' 11.
                intTrans = Int((100 - intHalf) * 0.65)
                GamePlanAmps(1) = RandomRange(1, 7)
                Do Until boolAssigned
                    GamePlanAmps(2) = RandomRange(1, 7)
                    If GamePlanAmps(2) = GamePlanAmps(1) Then
                        boolAssigned = False
                    Else
                        boolAssigned = True
                    End If
                Loop
                boolAssigned = False
                Do Until boolAssigned
                    GamePlanAmps(3) = RandomRange(1, 7)
                    ' The third set must differ from both earlier picks, so the loop redraws until
                    ' one of the other five numbers appears.
                    If GamePlanAmps(3) = GamePlanAmps(1) Or GamePlanAmps(3) = GamePlanAmps(2) Then
                        boolAssigned = False
                    Else
                        boolAssigned = True
                    End If
                Loop

                TeamList(j).SetOffenseSets(intHalf, GamePlanAmps(1))
                TeamList(j).SetOffenseSets(intTrans, GamePlanAmps(2))
                TeamList(j).SetOffenseSets(100 - intHalf - intTrans, GamePlanAmps(3))
            Else
                'Conservative/market
                PracticePercents(1) = 20
                PracticePercents(2) = 15
                PracticePercents(3) = 5

                boolAssigned = False
                intHalf = RandomRange(50, 65)
                ' Same split with a lower main share: intHalf 50 gives intTrans = Int(32.5) = 32
                ' and 18 for the third set.
                intTrans = Int((100 - intHalf) * 0.65)
                GamePlanAmps(1) = RandomRange(1, 7)
                Do Until boolAssigned
                    GamePlanAmps(2) = RandomRange(1, 7)
                    If GamePlanAmps(2) = GamePlanAmps(1) Then
                        boolAssigned = False
                    Else
                        boolAssigned = True
                    End If
                Loop
                boolAssigned = False
                Do Until boolAssigned
                    GamePlanAmps(3) = RandomRange(1, 7)
                    If GamePlanAmps(3) = GamePlanAmps(1) Or GamePlanAmps(3) = GamePlanAmps(2) Then
                        boolAssigned = False
                    Else
                        boolAssigned = True
                    End If
                Loop
                TeamList(j).SetOffenseSets(intHalf, GamePlanAmps(1))
                TeamList(j).SetOffenseSets(intTrans, GamePlanAmps(2))
                TeamList(j).SetOffenseSets(100 - intHalf - intTrans, GamePlanAmps(3))
            End If
            'now to add the amps into practice
            For i = 1 To 3
                ' Offense sets enter practice under their own numbers 1 to 7 with the plan's
                ' shares; the zero slot 3 of the fast-break plan is skipped.
                If GamePlanAmps(i) > 0 Then TeamList(j).SetPracticeSet(PracticePercents(i), GamePlanAmps(i))
            Next i
            'now to add 5% of free throws into driving and depending on IQ..add to offensive awareness
            TeamList(j).SetPracticeSet(5, 8)
            ' Entries 8, 9 and 10 at 5% each make up the fixed 15 of the 100 total.
            TeamList(j).SetPracticeSet(5, 9)
            TeamList(j).SetPracticeSet(5, 10)

            For i = 1 To TeamList(j).NumPlayers
                objplayer = PlayerList(TeamList(j).GetCurrentPlayers(i))
                ' Every player starts with 10 offense awareness in set 1 and in one random set
                ' from 2 to 7.
                objplayer.SetOffenseAware(10, 1)
                objplayer.SetOffenseAware(10, RandomRange(2, 7))
                intPlayIQ = GetPlayIQ(objplayer)

                ' Sets 8 to 10 each get (10 + IQ modifier) * Experience plus (Experience - 1)
                ' times one draw of 10 to 19, drawn separately per set: Experience 1 with modifier
                ' 0 gives exactly 10, while Experience 3 with modifier +1 gives 33 plus twice the
                ' draw, 53 to 71.
                objplayer.SetOffenseAware(((10 + intPlayIQ) * objplayer.Experience) + ((objplayer.Experience - 1) * RandomRange(10, 19)), 8)
                objplayer.SetOffenseAware(((10 + intPlayIQ) * objplayer.Experience) + ((objplayer.Experience - 1) * RandomRange(10, 19)), 9)
                objplayer.SetOffenseAware(((10 + intPlayIQ) * objplayer.Experience) + ((objplayer.Experience - 1) * RandomRange(10, 19)), 10)

                If objplayer.Experience > 1 Then
                    For j2 = 1 To 3
                        If PracticePercents(j2) > 0 Then
                            intAmp = 0
                            ' Same boost scheme as defense but keyed on GetOffSkill(1) and exact
                            ' matches of 25, 20 and 15; shares of 10 and 5 fall to the >= 5 row,
                            ' and a 0 share never reaches here.
                            If CoachList(TeamList(j).GetCoachID(1)).GetOffSkill(1) >= 90 Then
                                If PracticePercents(j2) = 25 Then
                                    intAmp = 52
                                ElseIf PracticePercents(j2) = 20 Then
                                    intAmp = 30
                                ElseIf PracticePercents(j2) = 15 Then
                                    intAmp = 28
                                ElseIf PracticePercents(j2) >= 5 Then
                                    intAmp = 26
                                End If
                            ElseIf CoachList(TeamList(j).GetCoachID(1)).GetOffSkill(1) >= 70 Then
                                If PracticePercents(j2) = 25 Then
                                    intAmp = 45
                                ElseIf PracticePercents(j2) = 20 Then
                                    intAmp = 29
                                ElseIf PracticePercents(j2) = 15 Then
                                    intAmp = 28
                                ElseIf PracticePercents(j2) >= 5 Then
                                    intAmp = 26
                                End If
                            ElseIf CoachList(TeamList(j).GetCoachID(1)).GetOffSkill(1) >= 50 Then
                                If PracticePercents(j2) = 25 Then
                                    intAmp = 39
                                ElseIf PracticePercents(j2) = 20 Then
                                    intAmp = 27
                                ElseIf PracticePercents(j2) = 15 Then
                                    intAmp = 26
                                ElseIf PracticePercents(j2) >= 5 Then
                                    intAmp = 25
                                End If
                            ElseIf CoachList(TeamList(j).GetCoachID(1)).GetOffSkill(1) >= 30 Then
                                If PracticePercents(j2) = 25 Then
                                    intAmp = 33
                                ElseIf PracticePercents(j2) = 20 Then
                                    intAmp = 23
                                ElseIf PracticePercents(j2) = 15 Then
                                    intAmp = 22
                                ElseIf PracticePercents(j2) >= 5 Then
                                    intAmp = 21
                                End If
                            Else
                                If PracticePercents(j2) = 25 Then
                                    intAmp = 30
                                ElseIf PracticePercents(j2) = 20 Then
                                    intAmp = 22
                                ElseIf PracticePercents(j2) = 15 Then
                                    intAmp = 20
                                ElseIf PracticePercents(j2) >= 5 Then
                                    intAmp = 19
                                End If
                            End If
                            ' The boost lands in the set number held in GamePlanAmps, so an
                            ' offense set that is also set 1 or the random starting set adds to
                            ' its base of 10.
                            intNewAmp = objplayer.GetOffenseAware(GamePlanAmps(j2)) + ((intAmp + intPlayIQ) * (objplayer.Experience - 1))
                            objplayer.SetOffenseAware(intNewAmp, GamePlanAmps(j2))
                            If objplayer.GetOffenseAware(GamePlanAmps(j2)) > 100 Then objplayer.SetOffenseAware(100, GamePlanAmps(j2))
                        End If
                    Next j2
                End If
                objplayer = Nothing
            Next i
            'next set the coach assignments
            intTopSpot = 0
            ' Recruiting role: the assistant in slots 2 to 4 with the highest GetRecruiting(1)
            ' gets role 1. The comparison is strict, so a tie keeps the earlier slot; i runs 1 to
            ' 3 and i + 1 is the coach slot.
            intTopVal = 0
            intTopSkill = 0
            For i = 1 To 3
                If CoachList(TeamList(j).GetCoachID(i + 1)).GetRecruiting(1) > intTopVal Then
                    intTopVal = CoachList(TeamList(j).GetCoachID(i + 1)).GetRecruiting(1)
                    intTopSpot = i
                End If
            Next i
            ' intTopSkill keeps the recruiting pick's index so the scouting search can skip it and
            ' the last loop can find the leftover coach.
            intTopSkill = intTopSpot
            TeamList(j).SetAssignedCoach(intTopSkill + 1, 1)
            intTopSpot = 0
            intTopVal = 0
            ' Scouting role 2 goes to the better GetScouting(1) of the two remaining assistants,
            ' ties again going to the earlier slot.
            For i = 1 To 3
                If i <> intTopSkill Then
                    If CoachList(TeamList(j).GetCoachID(i + 1)).GetScouting(1) > intTopVal Then
                        intTopVal = CoachList(TeamList(j).GetCoachID(i + 1)).GetScouting(1)
                        intTopSpot = i
                    End If
                End If
            Next i
            TeamList(j).SetAssignedCoach(intTopSpot + 1, 2)
            ' Role 3 goes to the assistant that is neither the recruiting nor the scouting pick.
            For i = 1 To 3
                If i <> intTopSkill And (i <> intTopSpot) Then TeamList(j).SetAssignedCoach(i + 1, 3)
            Next i
            'set all teams head-to-head
            For i = 1 To TeamList.Count
                ' Win and loss records against every team index, the team's own included, start at
                ' zero.
                TeamList(j).SetvsTeamW(0, i)
                TeamList(j).SetvsTeamL(0, i)
            Next i
            ' Playbook entries 1 to 10 are all reset to 0.
            For i = 1 To 10
                TeamList(j).SetPlaybook(0, i)
            Next i
        Next j
        ' Once every team is set up, a relegation league drops divisions: each team gets
        ' DivisionID 0 and each conference is set to a single division.
        If League.IsRelegationLeague Then
            For j = 1 To TeamList.Count
                TeamList(j).DivisionID = 0
            Next j
            For j = 1 To ConferenceList.Count
                ConferenceList(j).NumDiv = 1
            Next j
        End If
    End Sub
    ''' <summary>
    ''' This returns a player's basketball IQ modifier, from +2 at IQ 90 or more down to -5 below 40.
    ''' SetupTeams adds it to defense and offense awareness, and CPractice to practice gains.
    ''' </summary>
    Friend Shared Function GetPlayIQ(ByVal objplayer As clsPlayer) As Integer
        Dim intPlayIQ As Integer
        ' Tiers are checked from the top down, so an IQ of 65 stops at the >= 60 row and returns
        ' -1; no tier returns -4.
        If objplayer.GetBballIQ(1) >= 90 Then
            intPlayIQ = 2
        ElseIf objplayer.GetBballIQ(1) >= 80 Then
            intPlayIQ = 1
        ElseIf objplayer.GetBballIQ(1) >= 70 Then
            intPlayIQ = 0
        ElseIf objplayer.GetBballIQ(1) >= 60 Then
            intPlayIQ = -1
        ElseIf objplayer.GetBballIQ(1) >= 50 Then
            intPlayIQ = -2
        ElseIf objplayer.GetBballIQ(1) >= 40 Then
            intPlayIQ = -3
        Else
            intPlayIQ = -5
        End If
        Return intPlayIQ
    End Function
    ''' <summary>
    ''' Picks a range by prestige tier (70, 60, 45, 30, 15, below 15) and by level 1, 2 or 3, any
    ''' other level using the last range of its tier, then returns RandomRange over it; prestige 50
    ''' at level 2 draws from 225 to 265.
    ''' </summary>
    Private Function GetPoints(ByVal intPrestige As Integer, ByVal intLevel As Integer) As Integer
        If intPrestige >= 70 Then
            If intLevel = 1 Then
                Return RandomRange(400, 475)
            ElseIf intLevel = 2 Then
                Return RandomRange(275, 335)
            ElseIf intLevel = 3 Then
                Return RandomRange(225, 285)
            Else
                Return RandomRange(175, 225)
            End If
        ElseIf intPrestige >= 60 Then
            If intLevel = 1 Then
                Return RandomRange(350, 400)
            ElseIf intLevel = 2 Then
                Return RandomRange(250, 300)
            ElseIf intLevel = 3 Then
                Return RandomRange(200, 250)
            Else
                Return RandomRange(150, 200)
            End If
        ElseIf intPrestige >= 45 Then
            If intLevel = 1 Then
                Return RandomRange(300, 350)
            ElseIf intLevel = 2 Then
                Return RandomRange(225, 265)
            ElseIf intLevel = 3 Then
                Return RandomRange(175, 215)
            Else
                Return RandomRange(150, 190)
            End If
        ElseIf intPrestige >= 30 Then
            If intLevel = 1 Then
                Return RandomRange(250, 300)
            ElseIf intLevel = 2 Then
                Return RandomRange(200, 240)
            ElseIf intLevel = 3 Then
                Return RandomRange(150, 190)
            Else
                Return RandomRange(130, 170)
            End If
        ElseIf intPrestige >= 15 Then
            If intLevel = 1 Then
                Return RandomRange(200, 250)
            ElseIf intLevel = 2 Then
                Return RandomRange(165, 190)
            ElseIf intLevel = 3 Then
                Return RandomRange(130, 155)
            Else
                Return RandomRange(125, 150)
            End If
        Else
            If intLevel = 1 Then
                Return RandomRange(200, 250)
            ElseIf intLevel = 2 Then
                Return RandomRange(125, 150)
            ElseIf intLevel = 3 Then
                Return RandomRange(115, 140)
            Else
                Return RandomRange(100, 125)
            End If
        End If
    End Function
#Region "webUI"
    Public Function loadLeague(ByVal webui As WebUI, ByVal jsonObj As Object)

        ' The four EVVITO database references are set to Nothing before the load-league page
        ' opens.
        EVVITO.g_gameDB = Nothing
        EVVITO.g_commishDB = Nothing
        EVVITO.g_miscDB = Nothing
        EVVITO.g_ownerDB = Nothing

        webui.GoToPage("html/loadleague.html", True)

        ' With no declared return type the function returns Object, and the caller gets Nothing.
        Return Nothing


    End Function
#End Region
End Class
