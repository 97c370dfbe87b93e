' Builds the league's coaching staff when a league is set up. If a custom file is loaded and
' CoachList already holds at least four coaches per team, SetupCoaches only writes those coaches'
' IDs back into their teams' staff slots. Otherwise it creates a coach for every empty slot at
' levels 1 to 4 on every team in TeamList, and then adds 100 coaches with no team. Each new coach
' takes CoachList.Count + 1 as CoachID and League.TotalCIDs + 1 as UniqueCID before it is
' appended, so a coach ID is also the coach's CoachList position. A point budget from GetPoints,
' based on team prestige and staff level, sets each coach's pay, reputation and five skills.
Imports ElectricUI

Partial Public Class create3
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Works only through shared state (TeamList, CoachList and League.TotalCIDs) and returns
    ''' nothing. It expects both lists to be indexable from 1 to Count, and it expects GetCoachID to
    ''' return 0 for a vacant staff slot.
    ''' </summary>
    Private Sub SetupCoaches()
        Dim TCoach As New clsCoach
        Dim CID As Integer
        Dim Level As Integer
        Dim Coach As Integer
        ' Percentage shares of the leftover skill budget, indexed 1 to 5: 1 recruiting, 2 offence,
        ' 3 defence, 4 player development, 5 scouting. Element 0 is never used.
        Dim CReq() As Integer = New Integer(5) {}
        Dim Weights As Integer
        ' Point budget for the coach being built. It starts as GetPoints' result and is spent down
        ' as skills are raised, so its value changes meaning several times within one coach.
        Dim PrevCP As Integer
        Dim Idx As Integer

        Dim Team As Integer
        Dim storedCoach As clsCoach
        Dim UseStored As Boolean = False

        ' Stored coaches are reused only when both tests pass. For example, 30 teams need at least
        ' 120 coaches in the list. With fewer, the generation path below runs and keeps any slots
        ' that are already filled.
        If CV_CustomFile = True Then
            If CoachList.Count >= (TeamList.Count * 4) Then
                UseStored = True
            End If
        End If

        If UseStored = True Then
            Dim mx As Integer = CoachList.Count
            ' Walks CoachList by position from 1 to Count and writes each coach's ID into its
            ' team's slot for the coach's own Level. TeamList is indexed here by the stored
            ' TeamID, and coaches with TeamID 0 are unattached and skipped.
            For Tx As Integer = 1 To mx
                storedCoach = CoachList(Tx)
                If storedCoach.TeamID > 0 Then
                    TeamList(storedCoach.TeamID).SetCoachID(storedCoach.CoachID, storedCoach.Level)
                End If
                storedCoach = Nothing
            Next Tx
            ' Leaving here skips all generation, so in this mode no coaches are added and
            ' League.TotalCIDs is not changed.
            Exit Sub
        End If

        'Assign Varsity Coach
        Dim TeamCount As Integer = TeamList.Count
        ' Levels run in ascending order inside each team. This order is required because level-3
        ' and level-4 pay is capped against the level-2 and level-3 coach, and every assistant
        ' copies the head coach's contract length, so those coaches must already be in CoachList.
        For Team = 1 To TeamCount
            For Level = 1 To 4
                ' Only a vacant slot (ID 0) gets a new coach, so a coach already assigned to a
                ' team keeps the post.
                If TeamList(Team).GetCoachID(Level) = 0 Then
                    ' The budget depends on the team's historical prestige and the staff level. It
                    ' drives the salary, reputation bands and skill totals below.
                    PrevCP = GetPoints(TeamList(Team).HistoricalPrestige, Level)
                    ' The ID is reserved as the next CoachList position and written to the team
                    ' before the coach exists. The Add at the end of the With block makes
                    ' CoachList(CID) return this coach, and later GetCoachID lookups depend on
                    ' that match.
                    CID = CoachList.Count + 1
                    TeamList(Team).SetCoachID(CID, Level)
                    TCoach = New clsCoach
                    With TCoach
                        ' Team academics of 10 or more gives 5, and 7 to 9 gives 4. Anything lower
                        ' gives a random 1 to 3.
                        If TeamList(Team).Academics >= 10 Then
                            .Academics = 5
                        ElseIf TeamList(Team).Academics >= 7 Then
                            .Academics = 4
                        Else
                            .Academics = RandomRange(1, 3)
                        End If
                        .AllAmericanPlayers = 0
                        .AlmaMater = 0
                        .AllConfPlayers = 0
                        ' A head coach always gets ambition 4 or 5, while assistants span the full
                        ' 1 to 5.
                        If Level = 1 Then
                            .Ambition = RandomRange(4, 5)
                        Else
                            .Ambition = RandomRange(1, 5)
                        End If
                        .CareerEarnings = 0
                        .Championships = 0
                        .CoachAge = RandomRange(30, 65)
                        .CoachExperience = 0
                        .CoachID = CID
                        .CoachLosses = 0
                        .CoachWins = 0
                        .ConfChamps = 0
                        .ConfCOY = 0

                        If Level = 1 Then
                            ' Head-coach pay scales the budget by a per-thousand multiplier picked
                            ' from combined current and historical prestige, truncated to whole
                            ' thousands, plus a random whole-thousand offset. Example at combined
                            ' 85 and PrevCP 300: Int(1012.5) * 1000 = 1,012,000. Int(Rnd() *
                            ' 50000) - 10000 spans -10000 to 39999, which Int floors to -10 to 39
                            ' thousands, so the salary lands between 1,002,000 and 1,051,000.
                            If TeamList(Team).CurrentPrestige + TeamList(Team).HistoricalPrestige >= 80 Then
                                .ContractPerYear = Int(PrevCP * 3375 / 1000) * 1000 + (Int((Int(Rnd() * 50000) - 10000) / 1000) * 1000)
                            ElseIf TeamList(Team).CurrentPrestige + TeamList(Team).HistoricalPrestige >= 70 Then
                                .ContractPerYear = Int(PrevCP * 2500 / 1000) * 1000 + (Int((Int(Rnd() * 30000) - 5000) / 1000) * 1000)
                            ElseIf TeamList(Team).CurrentPrestige + TeamList(Team).HistoricalPrestige >= 60 Then
                                .ContractPerYear = Int(PrevCP * 1900 / 1000) * 1000 + (Int((Int(Rnd() * 17500) - 4000) / 1000) * 1000)
                            ElseIf TeamList(Team).CurrentPrestige + TeamList(Team).HistoricalPrestige >= 50 Then
                                .ContractPerYear = Int(PrevCP * 1250 / 1000) * 1000 + (Int((Int(Rnd() * 14000) - 3000) / 1000) * 1000)
                            ElseIf TeamList(Team).CurrentPrestige + TeamList(Team).HistoricalPrestige >= 35 Then
                                .ContractPerYear = Int(PrevCP * 800 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                            ElseIf TeamList(Team).CurrentPrestige + TeamList(Team).HistoricalPrestige >= 20 Then
                                .ContractPerYear = Int(PrevCP * 600 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                            Else
                                .ContractPerYear = Int(PrevCP * 400 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                            End If

                            ' Only the head coach draws a contract length of 2 to 5 years.
                            ' Assistants copy it further down.
                            .ContractYears = RandomRange(2, 5)
                        ElseIf Level = 2 Then

                            ' Level-2 pay uses three prestige bands with smaller multipliers.
                            ' Example at combined 50 and PrevCP 200: Int(70) * 1000 = 70,000, plus
                            ' an offset that floors to -2000 through 3000.
                            If TeamList(Team).CurrentPrestige + TeamList(Team).HistoricalPrestige >= 80 Then
                                .ContractPerYear = Int(PrevCP * 500 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)
                            ElseIf TeamList(Team).CurrentPrestige + TeamList(Team).HistoricalPrestige >= 30 Then
                                .ContractPerYear = Int(PrevCP * 350 / 1000) * 1000 + (Int((Int(Rnd() * 6000) - 2000) / 1000) * 1000)
                            Else
                                .ContractPerYear = Int(PrevCP * 250 / 1000) * 1000 + (Int((Int(Rnd() * 5000) - 2000) / 1000) * 1000)
                            End If
                        ElseIf Level = 3 Then
                            ' Level-3 pay uses one multiplier whatever the prestige. The next
                            ' check ties it to the level-2 salary.
                            .ContractPerYear = Int(PrevCP * 250 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)

                            ' Keeps a level-3 coach paid below the same team's level-2 coach. If
                            ' the random figure is higher, it is reset to that salary minus
                            ' 15,000. An equal salary is left unchanged.
                            If .ContractPerYear > CoachList(TeamList(Team).GetCoachID(2)).ContractPerYear Then
                                .ContractPerYear = CoachList(TeamList(Team).GetCoachID(2)).ContractPerYear - 15000
                            End If
                        Else
                            .ContractPerYear = Int(PrevCP * 100 / 1000) * 1000 + (Int((Int(Rnd() * 10000) - 2000) / 1000) * 1000)

                            ' Same rule one step down: a level-4 coach paid more than the level-3
                            ' coach drops to the level-3 salary minus 5,000.
                            If .ContractPerYear > CoachList(TeamList(Team).GetCoachID(3)).ContractPerYear Then
                                .ContractPerYear = CoachList(TeamList(Team).GetCoachID(3)).ContractPerYear - 5000
                            End If
                        End If
                        If Level > 1 Then
                            ' Assistants take the contract length of the coach in the level-1
                            ' slot. That coach was created earlier in this loop or was already
                            ' assigned.
                            .ContractYears = CoachList(TeamList(Team).GetCoachID(1)).ContractYears
                        End If
                        ' Current reputation maps the budget onto a 0 to 20 style scale by
                        ' dividing by 500 and multiplying by 20. For example, PrevCP 300 gives 12.
                        .CurrentRep = Int(PrevCP / 500 * 20)
                        .CrashDefReb = RandomRange(2, 9)
                        .CrashOffReb = RandomRange(2, 9)
                        .DefIntensity = RandomRange(1, 10)
                        .Destiny = RandomRange(1, 200)
                        .DevPoints = 0
                        .Discipline = RandomRange(1, 5)
                        .DraftedPlayers = 0
                        .Final4s = 0
                        ' Coach is reused as a 1 to 100 roll for each weighted trait, so the width
                        ' of each range in an If chain is its percent chance. Here 25% get fire
                        ' rating 10, 50% get 6 to 9 and 25% get 1 to 6.
                        Coach = RandomRange(1, 100)
                        If Coach <= 25 Then
                            .FireRating = 10
                        ElseIf Coach <= 75 Then
                            .FireRating = RandomRange(6, 9)
                        Else
                            .FireRating = RandomRange(1, 6)
                        End If
                        ' Historical reputation is a step table on the raw budget, read before any
                        ' skill spending. For example, PrevCP 300 falls in the 276 to 325 band and
                        ' gets 37.
                        If PrevCP <= 150 Then
                            .HistoricalRep = 4
                        ElseIf PrevCP <= 200 Then
                            .HistoricalRep = 12
                        ElseIf PrevCP <= 275 Then
                            .HistoricalRep = 29
                        ElseIf PrevCP <= 325 Then
                            .HistoricalRep = 37
                        ElseIf PrevCP <= 375 Then
                            .HistoricalRep = 50
                        ElseIf PrevCP <= 425 Then
                            .HistoricalRep = 63
                        Else
                            .HistoricalRep = 70
                        End If
                        Coach = RandomRange(1, 100)
                        ' Integrity odds: 2% get 1, 5% get 2, 63% get 3, 20% get 4 and 10% get 5.
                        If Coach <= 2 Then
                            .Integrity = 1
                        ElseIf Coach <= 7 Then
                            .Integrity = 2
                        ElseIf Coach <= 70 Then
                            .Integrity = 3
                        ElseIf Coach <= 90 Then
                            .Integrity = 4
                        Else
                            .Integrity = 5
                        End If
                        .IsHuman = False
                        .Level = Level
                        Coach = RandomRange(1, 100)
                        ' 85% get main defence 1 with ZoneD 1 to 4. The rest split over defences 2
                        ' to 5, each with ZoneD 4 to 10. The roll never exceeds 100, so the last
                        ' ElseIf always catches the remainder.
                        If Coach <= 85 Then
                            .MainDef = 1
                            .ZoneD = RandomRange(1, 4)
                        ElseIf Coach <= 90 Then
                            .MainDef = 2
                            .ZoneD = RandomRange(4, 10)
                        ElseIf Coach <= 94 Then
                            .MainDef = 3
                            .ZoneD = RandomRange(4, 10)
                        ElseIf Coach <= 97 Then
                            .MainDef = 4
                            .ZoneD = RandomRange(4, 10)
                        ElseIf Coach <= 100 Then
                            .MainDef = 5
                            .ZoneD = RandomRange(4, 10)
                        End If
                        Coach = RandomRange(1, 100)
                        ' Press odds: 80% get 1, 10% get 2, 4% get 3, and 3% each get 4 and 5.
                        If Coach <= 80 Then
                            .MainPress = 1
                        ElseIf Coach <= 90 Then
                            .MainPress = 2
                        ElseIf Coach <= 94 Then
                            .MainPress = 3
                        ElseIf Coach <= 97 Then
                            .MainPress = 4
                        ElseIf Coach <= 100 Then
                            .MainPress = 5
                        End If
                        .MainTournAppear = 0
                        .Mentor = 0
                        .NationalCOY = 0
                        .NationalPOYs = 0
                        Coach = RandomRange(1, 100)
                        ' Normal-offence base by roll: 80% get 60 to 75, 10% get 30 to 60, 5% get
                        ' 70 to 100 and 5% get 20 to 40.
                        If Coach <= 80 Then
                            .NormalOff = RandomRange(60, 75)
                        ElseIf Coach <= 90 Then
                            .NormalOff = RandomRange(30, 60)
                        ElseIf Coach <= 95 Then
                            .NormalOff = RandomRange(70, 100)
                        ElseIf Coach <= 100 Then
                            .NormalOff = RandomRange(20, 40)
                        End If
                        ' Rounds down to a multiple of 5. For example, 67 becomes Int(13.4) * 5 =
                        ' 65, and 100 stays 100. TransOff is set later to 100 minus this value, so
                        ' the two always sum to 100.
                        .NormalOff = Int(.NormalOff / 100 * 20) * 5
                        Coach = RandomRange(1, 100)
                        ' Offensive focus odds: 70% get 3, 10% get 4, 10% get 2, 5% get 1 and 5%
                        ' get 5.
                        If Coach <= 70 Then
                            .OffFocus = 3
                        ElseIf Coach <= 80 Then
                            .OffFocus = 4
                        ElseIf Coach <= 90 Then
                            .OffFocus = 2
                        ElseIf Coach <= 95 Then
                            .OffFocus = 1
                        Else
                            .OffFocus = 5
                        End If
                        .OffPace = RandomRange(2, 9)
                        .PlayerPref = RandomRange(2, 9)
                        Coach = RandomRange(1, 100)
                        ' Full-court odds run from 1% for 10 down to 5% for 1. The bulk falls on 4
                        ' (25%) and 3 (30%).
                        If Coach <= 1 Then
                            .FullCtD = 10
                        ElseIf Coach <= 3 Then
                            .FullCtD = 9
                        ElseIf Coach <= 5 Then
                            .FullCtD = 8
                        ElseIf Coach <= 10 Then
                            .FullCtD = 7
                        ElseIf Coach <= 15 Then
                            .FullCtD = 6
                        ElseIf Coach <= 25 Then
                            .FullCtD = 5
                        ElseIf Coach <= 50 Then
                            .FullCtD = 4
                        ElseIf Coach <= 80 Then
                            .FullCtD = 3
                        ElseIf Coach <= 95 Then
                            .FullCtD = 2
                        Else
                            .FullCtD = 1
                        End If
                        .RecPoints = 0
                        .SecondTournAppear = 0
                        .SecondTournChamps = 0
                        .ThirdTournAppear = 0
                        .ThirdTournChamps = 0
                        .FourthTournAppear = 0
                        .FourthTournChamps = 0
                        .SetFirstName(GetFirstName(True, "US"))
                        .SetLastName(GetLastName(True, "US"))
                        .SetCoachPassword("password")
                        ' The photo name is a random number from 1 to CoachEnd with ".png"
                        ' appended, and the clothing style is drawn from 1 to ClothesEnd. Both
                        ' bounds are set outside this method.
                        Coach = RandomRange(1, CoachEnd)
                        .SetCoachPhoto(Coach & ".png")
                        .CoachStyle = RandomRange(1, ClothesEnd)
                        ' Every skill starts at 20 in slot 1. Slot 2 is computed from slot 1 after
                        ' the budget has been spent.
                        .SetDefSkill(20, 1)
                        .SetDevPlayer(20, 1)
                        .SetOffSkill(20, 1)
                        .SetRecruiting(20, 1)
                        .SetScouting(20, 1)
                        ' The first 100 budget points pay for those base values, and only the
                        ' remainder is spent below. If GetPoints returned less than 100, the
                        ' remainder is negative.
                        PrevCP = PrevCP - 100
                        ' Skill profile roll. 5% spread 20% of the remainder to each skill and use
                        ' it all, so PrevCP 200 leaves 100 and adds 20 to each skill. Five 5%
                        ' bands each raise one skill by up to 40. The other 70% add 10 to all five
                        ' skills for 50 points, or, with under 50 left, add a tenth to each skill
                        ' and keep half.
                        Coach = RandomRange(1, 100)
                        If Coach <= 5 Then
                            .SetDefSkill(.GetDefSkill(1) + Int(PrevCP * 0.2), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(PrevCP * 0.2), 1)
                            .SetOffSkill(.GetOffSkill(1) + Int(PrevCP * 0.2), 1)
                            .SetRecruiting(.GetRecruiting(1) + Int(PrevCP * 0.2), 1)
                            .SetScouting(.GetScouting(1) + Int(PrevCP * 0.2), 1)
                            PrevCP = 0
                        ElseIf Coach <= 10 Then
                            ' With less than 40 left, the whole remainder goes to this one skill
                            ' and the budget drops to 0. A negative remainder therefore lowers the
                            ' skill.
                            If PrevCP >= 40 Then
                                .SetDefSkill(.GetDefSkill(1) + 40, 1)
                                PrevCP = PrevCP - 40
                            Else
                                .SetDefSkill(.GetDefSkill(1) + PrevCP, 1)
                                PrevCP = 0
                            End If
                        ElseIf Coach <= 15 Then
                            If PrevCP >= 40 Then
                                .SetDevPlayer(.GetDevPlayer(1) + 40, 1)
                                PrevCP = PrevCP - 40
                            Else
                                .SetDevPlayer(.GetDevPlayer(1) + PrevCP, 1)
                                PrevCP = 0
                            End If
                        ElseIf Coach <= 20 Then
                            If PrevCP >= 40 Then
                                .SetOffSkill(.GetOffSkill(1) + 40, 1)
                                PrevCP = PrevCP - 40
                            Else
                                .SetOffSkill(.GetOffSkill(1) + PrevCP, 1)
                                PrevCP = 0
                            End If
                        ElseIf Coach <= 25 Then
                            If PrevCP >= 40 Then
                                .SetRecruiting(.GetRecruiting(1) + 40, 1)
                                PrevCP = PrevCP - 40
                            Else
                                .SetRecruiting(.GetRecruiting(1) + PrevCP, 1)
                                PrevCP = 0
                            End If
                        ElseIf Coach <= 30 Then
                            If PrevCP >= 40 Then
                                .SetScouting(.GetScouting(1) + 40, 1)
                                PrevCP = PrevCP - 40
                            Else
                                .SetScouting(.GetScouting(1) + PrevCP, 1)
                                PrevCP = 0
                            End If
                        Else
                            If PrevCP >= 50 Then
                                .SetDefSkill(.GetDefSkill(1) + 10, 1)
                                .SetDevPlayer(.GetDevPlayer(1) + 10, 1)
                                .SetOffSkill(.GetOffSkill(1) + 10, 1)
                                .SetRecruiting(.GetRecruiting(1) + 10, 1)
                                .SetScouting(.GetScouting(1) + 10, 1)
                                PrevCP = PrevCP - 50
                            Else
                                .SetDefSkill(.GetDefSkill(1) + Int(PrevCP * 0.1), 1)
                                .SetDevPlayer(.GetDevPlayer(1) + Int(PrevCP * 0.1), 1)
                                .SetOffSkill(.GetOffSkill(1) + Int(PrevCP * 0.1), 1)
                                .SetRecruiting(.GetRecruiting(1) + Int(PrevCP * 0.1), 1)
                                .SetScouting(.GetScouting(1) + Int(PrevCP * 0.1), 1)
                                ' Halving leaves part of a small remainder for the weighted split
                                ' below. A negative remainder stays negative and so skips that
                                ' split.
                                PrevCP = Int(PrevCP * 0.5)
                            End If
                        End If
                        ' The weighted split runs for any non-negative remainder, including 0.
                        ' Each share is a percent of PrevCP and is cut so that its skill would not
                        ' pass 95. A cut share is the room left below 95, times 100, divided by
                        ' PrevCP.
                        If PrevCP >= 0 Then
                            For Idx = 1 To 5
                                CReq(Idx) = 0
                            Next Idx
                            ' Recruiting is weighted first, with 15 to 45 percent. Example:
                            ' recruiting 30, PrevCP 200 and share 40 would reach 30 + 80 = 110, so
                            ' the share becomes Int(65 / 200 * 100) = 32, which adds 64 for a
                            ' total of 94.
                            Weights = RandomRange(15, 45)
                            If .GetRecruiting(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                                CReq(1) = Weights
                            Else
                                CReq(1) = Int((95 - .GetRecruiting(1)) / PrevCP * 100)
                            End If
                            Weights = RandomRange(1, 100)
                            ' A coin flip decides whether offence or defence is weighted first.
                            ' The first may take up to 80 minus the recruiting share. The second
                            ' may take up to 90 minus both earlier shares, which keeps room for
                            ' development and scouting.
                            If Weights <= 50 Then
                                Weights = RandomRange(1, (100 - CReq(1) - 20))
                                If .GetOffSkill(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                                    CReq(2) = Weights
                                Else
                                    CReq(2) = Int((95 - .GetOffSkill(1)) / PrevCP * 100)
                                End If
                                Weights = RandomRange(1, (100 - CReq(1) - CReq(2) - 10))
                                If .GetDefSkill(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                                    CReq(3) = Weights
                                Else
                                    CReq(3) = Int((95 - .GetDefSkill(1)) / PrevCP * 100)
                                End If
                            Else
                                Weights = RandomRange(1, (100 - CReq(1) - 20))
                                If .GetDefSkill(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                                    CReq(3) = Weights
                                Else
                                    CReq(3) = Int((95 - .GetDefSkill(1)) / PrevCP * 100)
                                End If
                                Weights = RandomRange(1, (100 - CReq(1) - CReq(3) - 10))
                                If .GetOffSkill(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                                    CReq(2) = Weights
                                Else
                                    CReq(2) = Int((95 - .GetOffSkill(1)) / PrevCP * 100)
                                End If
                            End If
                            ' Development draws from whatever is left of 100, and scouting takes
                            ' the exact remainder. Before any caps, the five shares therefore sum
                            ' to 100.
                            Weights = RandomRange(1, (100 - CReq(1) - CReq(2) - CReq(3)))
                            If .GetDevPlayer(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                                CReq(4) = Weights
                            Else
                                CReq(4) = Int((95 - .GetDevPlayer(1)) / PrevCP * 100)
                            End If
                            Weights = 100 - CReq(1) - CReq(2) - CReq(3) - CReq(4)
                            If .GetScouting(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                                CReq(5) = Weights
                            Else
                                CReq(5) = Int((95 - .GetScouting(1)) / PrevCP * 100)
                            End If
                            ' Percent lost to the 95 caps is given back in equal fifths to all
                            ' five shares, including capped ones. For example, 30 lost adds Int(6)
                            ' = 6 to each. A capped skill can therefore end above 95, and the
                            ' clamp to 100 below limits it.
                            Weights = 100 - CReq(1) - CReq(2) - CReq(3) - CReq(4) - CReq(5)
                            If Weights > 0 Then
                                CReq(1) = CReq(1) + Int(Weights * 0.2)
                                CReq(2) = CReq(2) + Int(Weights * 0.2)
                                CReq(3) = CReq(3) + Int(Weights * 0.2)
                                CReq(4) = CReq(4) + Int(Weights * 0.2)
                                CReq(5) = CReq(5) + Int(Weights * 0.2)
                            End If
                            ' Shares are applied as whole points, so a share of 32 on PrevCP 200
                            ' adds Int(64) = 64. The budget is then fully consumed.
                            .SetDefSkill(.GetDefSkill(1) + Int(PrevCP * (CReq(3) / 100)), 1)
                            .SetDevPlayer(.GetDevPlayer(1) + Int(PrevCP * (CReq(4) / 100)), 1)
                            .SetOffSkill(.GetOffSkill(1) + Int(PrevCP * (CReq(2) / 100)), 1)
                            .SetRecruiting(.GetRecruiting(1) + Int(PrevCP * (CReq(1) / 100)), 1)
                            .SetScouting(.GetScouting(1) + Int(PrevCP * (CReq(5) / 100)), 1)
                            PrevCP = 0
                        End If
                        ' Slot-1 skills are clamped to 100 after all additions and before slot 2
                        ' is derived from them.
                        If .GetDefSkill(1) > 100 Then .SetDefSkill(100, 1)
                        If .GetDevPlayer(1) > 100 Then .SetDevPlayer(100, 1)
                        If .GetOffSkill(1) > 100 Then .SetOffSkill(100, 1)
                        If .GetRecruiting(1) > 100 Then .SetRecruiting(100, 1)
                        If .GetScouting(1) > 100 Then .SetScouting(100, 1)

                        ' Slot 2 is slot 1 raised by a random percent: 0 to 10 for head coaches, 5
                        ' to 15 at level 2 and 0 to 15 otherwise. For example, 60 with a roll of
                        ' 10 gives Int(66) = 66.
                        If Level = 1 Then
                            Coach = RandomRange(0, 10)
                            .SetDefSkill(Int(.GetDefSkill(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(0, 10)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(0, 10)
                            .SetOffSkill(Int(.GetOffSkill(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(0, 10)
                            .SetRecruiting(Int(.GetRecruiting(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(0, 10)
                            .SetScouting(Int(.GetScouting(1) * (1 + (Coach / 100))), 2)
                        ElseIf Level = 2 Then
                            Coach = RandomRange(5, 15)
                            .SetDefSkill(Int(.GetDefSkill(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(5, 15)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(5, 15)
                            .SetOffSkill(Int(.GetOffSkill(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(5, 15)
                            .SetRecruiting(Int(.GetRecruiting(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(5, 15)
                            .SetScouting(Int(.GetScouting(1) * (1 + (Coach / 100))), 2)
                        Else
                            Coach = RandomRange(0, 15)
                            .SetDefSkill(Int(.GetDefSkill(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(0, 15)
                            .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(0, 15)
                            .SetOffSkill(Int(.GetOffSkill(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(0, 15)
                            .SetRecruiting(Int(.GetRecruiting(1) * (1 + (Coach / 100))), 2)
                            Coach = RandomRange(0, 15)
                            .SetScouting(Int(.GetScouting(1) * (1 + (Coach / 100))), 2)
                        End If
                        ' Coaches under 40 get another 5 to 10 on each slot-2 skill, applied
                        ' before the clamp to 100.
                        If .CoachAge < 40 Then
                            .SetDefSkill(.GetDefSkill(2) + RandomRange(5, 10), 2)
                            .SetDevPlayer(.GetDevPlayer(2) + RandomRange(5, 10), 2)
                            .SetOffSkill(.GetOffSkill(2) + RandomRange(5, 10), 2)
                            .SetRecruiting(Int(.GetRecruiting(2) + RandomRange(5, 10)), 2)
                            .SetScouting(Int(.GetScouting(2) + RandomRange(5, 10)), 2)
                        End If
                        If .GetDefSkill(2) > 100 Then .SetDefSkill(100, 2)
                        If .GetDevPlayer(2) > 100 Then .SetDevPlayer(100, 2)
                        If .GetOffSkill(2) > 100 Then .SetOffSkill(100, 2)
                        If .GetRecruiting(2) > 100 Then .SetRecruiting(100, 2)
                        If .GetScouting(2) > 100 Then .SetScouting(100, 2)
                        ' All 50 pipeline entries start at 0. Coach is reused as the loop index.
                        For Coach = 1 To 50
                            .SetPipeline(0, Coach)
                        Next Coach
                        .Rotation = RandomRange(2, 7)
                        .ScoutPoints = 0
                        .Sweet16s = 0
                        ' TeamID is taken from the team object, not the loop counter. The
                        ' stored-coach path above uses this value to index TeamList.
                        .TeamID = TeamList(Team).TeamID
                        Coach = RandomRange(1, 100)
                        If Coach <= 1 Then
                            .Temper = 10
                        ElseIf Coach <= 4 Then
                            .Temper = 9
                        ElseIf Coach <= 10 Then
                            .Temper = 8
                        ElseIf Coach <= 20 Then
                            .Temper = 7
                        ElseIf Coach <= 40 Then
                            .Temper = 6
                        ElseIf Coach <= 60 Then
                            .Temper = 5
                        ElseIf Coach <= 75 Then
                            .Temper = 4
                        ElseIf Coach <= 85 Then
                            .Temper = 3
                        ElseIf Coach <= 95 Then
                            .Temper = 2
                        Else
                            .Temper = 1
                        End If
                        .TransOff = 100 - .NormalOff
                        .TwentyWinSeasons = 0
                        ' UniqueCID comes from the league-wide counter, and the counter is
                        ' advanced only after the Add. If that increment were skipped, the next
                        ' coach would receive the same UniqueCID.
                        .UniqueCID = League.TotalCIDs + 1
                    End With
                    CoachList.Add(TCoach)
                    League.TotalCIDs = League.TotalCIDs + 1
                End If
            Next Level
        Next Team

        'Assign Non-Varsity Coaches
        Level = 4
        ' Builds a pool of 100 coaches with TeamID 0 and no contract. Their levels cycle 4, 2, 3,
        ' 4, 2, and so on, so level 1 is never produced here.
        For Team = 1 To 100
            ' A random prestige from -9 to 70 replaces a team's prestige when GetPoints computes
            ' the budget for the current level.
            Coach = RandomRange(1, 80) - 10
            PrevCP = GetPoints(Coach, Level)
            CID = CoachList.Count + 1
            TCoach = New clsCoach
            With TCoach
                .Academics = RandomRange(1, 5)
                .AllAmericanPlayers = 0
                .AllConfPlayers = 0
                .AlmaMater = 0
                .Ambition = RandomRange(1, 5)
                .CareerEarnings = 0
                .Championships = 0
                ' Pool coaches are aged 35 to 64, a narrower range than the 30 to 65 used for team
                ' staff.
                .CoachAge = RandomRange(0, 29) + 35
                .CoachExperience = 0
                .CoachID = CID
                .CoachLosses = 0
                .CoachWins = 0
                .ConfChamps = 0
                .ConfCOY = 0
                ' No salary or contract length is set, so the pay bands and the assistant caps
                ' above do not apply to the pool.
                .ContractPerYear = 0
                .ContractYears = 0
                .CurrentRep = Int(PrevCP / 500 * 20)
                .CrashDefReb = RandomRange(2, 9)
                .CrashOffReb = RandomRange(2, 9)
                .DefIntensity = RandomRange(1, 10)
                .DevPoints = 0
                .Discipline = RandomRange(1, 5)
                .DraftedPlayers = 0
                .Final4s = 0
                ' Every pool coach gets fire rating 10 instead of a weighted roll.
                .FireRating = 10
                If PrevCP <= 150 Then
                    .HistoricalRep = 4
                ElseIf PrevCP <= 200 Then
                    .HistoricalRep = 12
                ElseIf PrevCP <= 275 Then
                    .HistoricalRep = 29
                ElseIf PrevCP <= 325 Then
                    .HistoricalRep = 37
                ElseIf PrevCP <= 375 Then
                    .HistoricalRep = 50
                ElseIf PrevCP <= 425 Then
                    .HistoricalRep = 63
                Else
                    .HistoricalRep = 70
                End If
                Coach = RandomRange(1, 100)
                If Coach <= 2 Then
                    .Integrity = 1
                ElseIf Coach <= 7 Then
                    .Integrity = 2
                ElseIf Coach <= 70 Then
                    .Integrity = 3
                ElseIf Coach <= 90 Then
                    .Integrity = 4
                Else
                    .Integrity = 5
                End If
                .IsHuman = False
                .Level = Level
                Coach = RandomRange(1, 100)
                ' Man defence is given to 80% of pool coaches, compared with 85% for team staff.
                ' The zone ranges are the same.
                If Coach <= 80 Then
                    .MainDef = 1
                    .ZoneD = RandomRange(1, 4)
                ElseIf Coach <= 90 Then
                    .MainDef = 2
                    .ZoneD = RandomRange(4, 10)
                ElseIf Coach <= 94 Then
                    .MainDef = 3
                    .ZoneD = RandomRange(4, 10)
                ElseIf Coach <= 97 Then
                    .MainDef = 4
                    .ZoneD = RandomRange(4, 10)
                ElseIf Coach <= 100 Then
                    .MainDef = 5
                    .ZoneD = RandomRange(4, 10)
                End If
                Coach = RandomRange(1, 100)
                If Coach <= 80 Then
                    .MainPress = 1
                ElseIf Coach <= 90 Then
                    .MainPress = 2
                ElseIf Coach <= 94 Then
                    .MainPress = 3
                ElseIf Coach <= 97 Then
                    .MainPress = 4
                ElseIf Coach <= 100 Then
                    .MainPress = 5
                End If
                .MainTournAppear = 0
                .Mentor = 0
                .NationalCOY = 0
                .NationalPOYs = 0
                Coach = RandomRange(1, 100)
                If Coach <= 80 Then
                    ' Offset ranges give 60 to 74, 30 to 59, 70 to 99 and 20 to 39 before the same
                    ' rounding to multiples of 5.
                    .NormalOff = RandomRange(0, 14) + 60
                ElseIf Coach <= 90 Then
                    .NormalOff = RandomRange(0, 29) + 30
                ElseIf Coach <= 95 Then
                    .NormalOff = RandomRange(0, 29) + 70
                ElseIf Coach <= 100 Then
                    .NormalOff = RandomRange(0, 19) + 20
                End If
                .NormalOff = Int(.NormalOff / 100 * 20) * 5
                Coach = RandomRange(1, 100)
                If Coach <= 70 Then
                    .OffFocus = 3
                ElseIf Coach <= 80 Then
                    .OffFocus = 4
                ElseIf Coach <= 90 Then
                    .OffFocus = 2
                ElseIf Coach <= 95 Then
                    .OffFocus = 1
                Else
                    .OffFocus = 5
                End If
                .OffPace = RandomRange(2, 9)
                .PlayerPref = RandomRange(2, 9)
                Coach = RandomRange(1, 100)
                If Coach <= 1 Then
                    .FullCtD = 10
                ElseIf Coach <= 3 Then
                    .FullCtD = 9
                ElseIf Coach <= 5 Then
                    .FullCtD = 8
                ElseIf Coach <= 10 Then
                    .FullCtD = 7
                ElseIf Coach <= 15 Then
                    .FullCtD = 6
                ElseIf Coach <= 25 Then
                    .FullCtD = 5
                ElseIf Coach <= 50 Then
                    .FullCtD = 4
                ElseIf Coach <= 80 Then
                    .FullCtD = 3
                ElseIf Coach <= 95 Then
                    .FullCtD = 2
                Else
                    .FullCtD = 1
                End If
                .RecPoints = 0
                .SecondTournAppear = 0
                .SecondTournChamps = 0
                .ThirdTournAppear = 0
                .ThirdTournChamps = 0
                .FourthTournAppear = 0
                .FourthTournChamps = 0
                .SetFirstName(GetFirstName(True, "US"))
                .SetLastName(GetLastName(True, "US"))
                .SetCoachPassword("password")
                Coach = RandomRange(1, CoachEnd)
                .SetCoachPhoto(Coach & ".png")
                .CoachStyle = RandomRange(1, ClothesEnd)
                .SetDefSkill(20, 1)
                .SetDevPlayer(20, 1)
                .SetOffSkill(20, 1)
                .SetRecruiting(20, 1)
                .SetScouting(20, 1)
                ' The same 100-point base cost and skill profile rules as for team staff apply
                ' here.
                PrevCP = PrevCP - 100
                Coach = RandomRange(1, 100)
                If Coach <= 5 Then
                    .SetDefSkill(.GetDefSkill(1) + Int(PrevCP * 0.2), 1)
                    .SetDevPlayer(.GetDevPlayer(1) + Int(PrevCP * 0.2), 1)
                    .SetOffSkill(.GetOffSkill(1) + Int(PrevCP * 0.2), 1)
                    .SetRecruiting(.GetRecruiting(1) + Int(PrevCP * 0.2), 1)
                    .SetScouting(.GetScouting(1) + Int(PrevCP * 0.2), 1)
                    PrevCP = 0
                ElseIf Coach <= 10 Then
                    If PrevCP >= 40 Then
                        .SetDefSkill(.GetDefSkill(1) + 40, 1)
                        PrevCP = PrevCP - 40
                    Else
                        .SetDefSkill(.GetDefSkill(1) + PrevCP, 1)
                        PrevCP = 0
                    End If
                ElseIf Coach <= 15 Then
                    If PrevCP >= 40 Then
                        .SetDevPlayer(.GetDevPlayer(1) + 40, 1)
                        PrevCP = PrevCP - 40
                    Else
                        .SetDevPlayer(.GetDevPlayer(1) + PrevCP, 1)
                        PrevCP = 0
                    End If
                ElseIf Coach <= 20 Then
                    If PrevCP >= 40 Then
                        .SetOffSkill(.GetOffSkill(1) + 40, 1)
                        PrevCP = PrevCP - 40
                    Else
                        .SetOffSkill(.GetOffSkill(1) + PrevCP, 1)
                        PrevCP = 0
                    End If
                ElseIf Coach <= 25 Then
                    If PrevCP >= 40 Then
                        .SetRecruiting(.GetRecruiting(1) + 40, 1)
                        PrevCP = PrevCP - 40
                    Else
                        .SetRecruiting(.GetRecruiting(1) + PrevCP, 1)
                        PrevCP = 0
                    End If
                ElseIf Coach <= 30 Then
                    If PrevCP >= 40 Then
                        .SetScouting(.GetScouting(1) + 40, 1)
                        PrevCP = PrevCP - 40
                    Else
                        .SetScouting(.GetScouting(1) + PrevCP, 1)
                        PrevCP = 0
                    End If
                Else
                    If PrevCP >= 50 Then
                        .SetDefSkill(.GetDefSkill(1) + 10, 1)
                        .SetDevPlayer(.GetDevPlayer(1) + 10, 1)
                        .SetOffSkill(.GetOffSkill(1) + 10, 1)
                        .SetRecruiting(.GetRecruiting(1) + 10, 1)
                        .SetScouting(.GetScouting(1) + 10, 1)
                        PrevCP = PrevCP - 50
                    Else
                        .SetDefSkill(.GetDefSkill(1) + Int(PrevCP * 0.1), 1)
                        .SetDevPlayer(.GetDevPlayer(1) + Int(PrevCP * 0.1), 1)
                        .SetOffSkill(.GetOffSkill(1) + Int(PrevCP * 0.1), 1)
                        .SetRecruiting(.GetRecruiting(1) + Int(PrevCP * 0.1), 1)
                        .SetScouting(.GetScouting(1) + Int(PrevCP * 0.1), 1)
                        PrevCP = Int(PrevCP * 0.5)
                    End If
                End If
                If PrevCP >= 0 Then
                    For Idx = 1 To 5
                        CReq(Idx) = 0
                    Next Idx
                    Weights = RandomRange(15, 45)
                    If .GetRecruiting(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                        CReq(1) = Weights
                    Else
                        CReq(1) = Int((95 - .GetRecruiting(1)) / PrevCP * 100)
                    End If
                    Weights = RandomRange(1, 100)
                    If Weights <= 50 Then
                        Weights = RandomRange(1, (100 - CReq(1) - 20))
                        If .GetOffSkill(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                            CReq(2) = Weights
                        Else
                            CReq(2) = Int((95 - .GetOffSkill(1)) / PrevCP * 100)
                        End If
                        Weights = RandomRange(1, (100 - CReq(1) - CReq(2) - 10))
                        If .GetDefSkill(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                            CReq(3) = Weights
                        Else
                            CReq(3) = Int((95 - .GetDefSkill(1)) / PrevCP * 100)
                        End If
                    Else
                        Weights = RandomRange(1, (100 - CReq(1) - 20))
                        If .GetDefSkill(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                            CReq(3) = Weights
                        Else
                            CReq(3) = Int((95 - .GetDefSkill(1)) / PrevCP * 100)
                        End If
                        Weights = RandomRange(1, (100 - CReq(1) - CReq(3) - 10))
                        If .GetOffSkill(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                            CReq(2) = Weights
                        Else
                            CReq(2) = Int((95 - .GetOffSkill(1)) / PrevCP * 100)
                        End If
                    End If
                    Weights = RandomRange(1, (100 - CReq(1) - CReq(2) - CReq(3)))
                    If .GetDevPlayer(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                        CReq(4) = Weights
                    Else
                        CReq(4) = Int((95 - .GetDevPlayer(1)) / PrevCP * 100)
                    End If
                    Weights = 100 - CReq(1) - CReq(2) - CReq(3) - CReq(4)
                    If .GetScouting(1) + Int(Weights / 100 * PrevCP) <= 95 Then
                        CReq(5) = Weights
                    Else
                        CReq(5) = Int((95 - .GetScouting(1)) / PrevCP * 100)
                    End If
                    Weights = 100 - CReq(1) - CReq(2) - CReq(3) - CReq(4) - CReq(5)
                    If Weights > 0 Then
                        CReq(1) = CReq(1) + Int(Weights * 0.2)
                        CReq(2) = CReq(2) + Int(Weights * 0.2)
                        CReq(3) = CReq(3) + Int(Weights * 0.2)
                        CReq(4) = CReq(4) + Int(Weights * 0.2)
                        CReq(5) = CReq(5) + Int(Weights * 0.2)
                    End If

                    .SetDefSkill(.GetDefSkill(1) + Int(PrevCP * (CReq(3) / 100)), 1)
                    .SetDevPlayer(.GetDevPlayer(1) + Int(PrevCP * (CReq(4) / 100)), 1)
                    .SetOffSkill(.GetOffSkill(1) + Int(PrevCP * (CReq(2) / 100)), 1)
                    .SetRecruiting(.GetRecruiting(1) + Int(PrevCP * (CReq(1) / 100)), 1)
                    .SetScouting(.GetScouting(1) + Int(PrevCP * (CReq(5) / 100)), 1)
                    PrevCP = 0
                End If
                If .GetDefSkill(1) > 100 Then .SetDefSkill(100, 1)
                If .GetDevPlayer(1) > 100 Then .SetDevPlayer(100, 1)
                If .GetOffSkill(1) > 100 Then .SetOffSkill(100, 1)
                If .GetRecruiting(1) > 100 Then .SetRecruiting(100, 1)
                If .GetScouting(1) > 100 Then .SetScouting(100, 1)

                ' Level is never 1 in this loop, so only the 5 to 15 percent rise (level 2) and
                ' the 0 to 15 percent rise (levels 3 and 4) can occur.
                If Level = 1 Then
                    Coach = RandomRange(0, 10)
                    .SetDefSkill(Int(.GetDefSkill(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(0, 10)
                    .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(0, 10)
                    .SetOffSkill(Int(.GetOffSkill(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(0, 10)
                    .SetRecruiting(Int(.GetRecruiting(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(0, 10)
                    .SetScouting(Int(.GetScouting(1) * (1 + (Coach / 100))), 2)
                ElseIf Level = 2 Then
                    Coach = RandomRange(5, 15)
                    .SetDefSkill(Int(.GetDefSkill(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(5, 15)
                    .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(5, 15)
                    .SetOffSkill(Int(.GetOffSkill(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(5, 15)
                    .SetRecruiting(Int(.GetRecruiting(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(5, 15)
                    .SetScouting(Int(.GetScouting(1) * (1 + (Coach / 100))), 2)
                Else
                    Coach = RandomRange(0, 15)
                    .SetDefSkill(Int(.GetDefSkill(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(0, 15)
                    .SetDevPlayer(Int(.GetDevPlayer(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(0, 15)
                    .SetOffSkill(Int(.GetOffSkill(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(0, 15)
                    .SetRecruiting(Int(.GetRecruiting(1) * (1 + (Coach / 100))), 2)
                    Coach = RandomRange(0, 15)
                    .SetScouting(Int(.GetScouting(1) * (1 + (Coach / 100))), 2)
                End If
                If .GetDefSkill(2) > 100 Then .SetDefSkill(100, 2)
                If .GetDevPlayer(2) > 100 Then .SetDevPlayer(100, 2)
                If .GetOffSkill(2) > 100 Then .SetOffSkill(100, 2)
                If .GetRecruiting(2) > 100 Then .SetRecruiting(100, 2)
                If .GetScouting(2) > 100 Then .SetScouting(100, 2)
                ' Weights is reused as the pipeline index. The next coach's split assigns it again
                ' before it is read.
                For Weights = 1 To 50
                    .SetPipeline(0, Weights)
                Next Weights
                .ScoutPoints = 0
                .Sweet16s = 0
                ' TeamID 0 marks the coach as unattached, and the stored-coach path above skips
                ' such coaches.
                .TeamID = 0
                Coach = RandomRange(1, 100)
                If Coach <= 1 Then
                    .Temper = 10
                ElseIf Coach <= 4 Then
                    .Temper = 9
                ElseIf Coach <= 10 Then
                    .Temper = 8
                ElseIf Coach <= 20 Then
                    .Temper = 7
                ElseIf Coach <= 40 Then
                    .Temper = 6
                ElseIf Coach <= 60 Then
                    .Temper = 5
                ElseIf Coach <= 75 Then
                    .Temper = 4
                ElseIf Coach <= 85 Then
                    .Temper = 3
                ElseIf Coach <= 95 Then
                    .Temper = 2
                Else
                    .Temper = 1
                End If
                ' Pool coaches draw rotation from 2 to 9, while team staff draw from 2 to 7.
                .Rotation = RandomRange(2, 9)
                .TransOff = 100 - .NormalOff
                .TwentyWinSeasons = 0
                ' Shares the league-wide counter with team staff, so UniqueCID continues from the
                ' last team coach.
                .UniqueCID = League.TotalCIDs + 1
            End With
            CoachList.Add(TCoach)
            League.TotalCIDs = League.TotalCIDs + 1
            ' Advances the level cycle 4 to 2 to 3 to 4. The next coach's GetPoints budget and
            ' slot-2 increase depend on this level.
            If Level = 4 Then
                Level = 2
            Else
                Level = Level + 1
            End If
        Next Team
    End Sub

End Class
