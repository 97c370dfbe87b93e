' Runs the end-of-season rollover for a league kept in the shared TeamList, CoachList,
' ConferenceList, ScheduleList, RecruitList and PlayerList collections, all inside the single
' UpdateTeams routine of the yearawards page class. Team prestige is first moved to a working
' scale, adjusted by each team's postseason result and record, used to rebuild conference
' prestige, and then moved back with a fresh coach bonus. Each team's season goals are then scored
' into its head coach's FireRating and a review email, SetGoals runs, and contracts, firings,
' extensions, retirements and lineage offers follow. The passes must keep this order, because each
' one reads the prestige, reputation or ratings written by the ones before it.
Imports ElectricUI
Imports ElectricUI.Au.DataAccess


Partial Public Class yearawards
    Inherits BasePageHandler
    Implements ICustomPageBackground


    ''' <summary>
    ''' Takes no arguments and returns nothing; every result is written in place on the shared lists
    ''' or stored through preparedInsert on g_gameDB or on the g_ownerDB entry keyed by a coach's
    ''' CoachID. Throughout, GetCoachID(1) is the head coach slot, slots 2 to 4 are the rest of the
    ''' staff, and 0 means an empty slot, which every staff access below checks before indexing
    ''' CoachList.
    ''' </summary>
    Private Sub UpdateTeams()
        Dim i%
        Dim j%
        Dim x%
        Dim y%
        Dim z As Integer, sumrec As Integer, Supported As Boolean
        ' ConfLeaders and rec hold one value per conference member and cover conferences of up to
        ' 18 teams; PreviousPrestige is indexed by TeamList position up to 363, and ConfP is
        ' indexed by ConferenceID up to 33 and holds the team that won that conference's
        ' tournament, or 0 when there is none.
        Dim TitleTeam%, ConfLeaders%(18), PreviousPrestige%(363), ConfP%(33), confOP%, HoldSteam%, rec%(18), hn%
        Dim detString As String, newgoal As Boolean, adTeam As clsTeam, postT%
        ' EmailParameters is replaced with a New list before every insert below, so parameters
        ' from one message or story are not carried into the next.
        Dim query As String, EmailParameters As New List(Of insertParameterSQLite)

        ' First pass: snapshots each team's combined prestige for goals 16 and 17, then removes a
        ' coach-based bonus of the same kind the final prestige pass of this method adds, and
        ' stretches HistoricalPrestige from a 75-point to an 80-point scale so the tier rewards
        ' below work on that range.
        For i = 1 To TeamList.Count
            ' Taken before any change, so the snapshot still carries the old bonus and scaling;
            ' goals 16 and 17 later compare it with the value reached after the final rescale and
            ' the new bonus.
            PreviousPrestige(i) = (TeamList.Item(i).HistoricalPrestige + TeamList.Item(i).CurrentPrestige)
            ' The bonus band comes from the head coach's CurrentRep plus HistoricalRep as they
            ' stood before this season's updates; a team with no head coach, or with negative
            ' HistoricalPrestige, uses 1. Example: reps 30 and 35 sum to 65, which falls in the 60
            ' to 74 band, so sumrec is 3.
            If TeamList.Item(i).GetCoachID(1) > 0 And TeamList.Item(i).HistoricalPrestige >= 0 Then
                sumrec = CoachList.Item(TeamList.Item(i).GetCoachID(1)).CurrentRep + CoachList.Item(TeamList.Item(i).GetCoachID(1)).HistoricalRep
                If sumrec >= 85 Then
                    sumrec = 5
                ElseIf sumrec >= 75 Then
                    sumrec = 4
                ElseIf sumrec >= 60 Then
                    sumrec = 3
                ElseIf sumrec >= 40 Then
                    sumrec = 2
                Else
                    sumrec = 1
                End If
            Else
                sumrec = 1
            End If
            ' Example: HistoricalPrestige 50 with sumrec 3 becomes 47, then Int(47 / 75 * 80) =
            ' Int(50.13) = 50. Int rounds down, so the stretch can lose a fraction of a point but
            ' never gains one.
            TeamList.Item(i).HistoricalPrestige = TeamList.Item(i).HistoricalPrestige - sumrec 'do this to all teams
            TeamList.Item(i).HistoricalPrestige = Int(TeamList.Item(i).HistoricalPrestige / 75 * 80)
            ' After this clamp every team enters the tier pass with HistoricalPrestige of 0 or
            ' more.
            If TeamList.Item(i).HistoricalPrestige < 0 Then
                TeamList.Item(i).HistoricalPrestige = 0
            End If
        Next i

        ' Second pass: each team falls into exactly one tier, tested from the best result
        ' downward: title game, Final Four round, sweet 16 rounds, round of 32 rounds, then 20
        ' wins, a winning record and two win percentage bands. The tier sets CurrentPrestige
        ' outright, nudges HistoricalPrestige and adjusts staff reputation. ConferenceList
        ' Prestige read here is still last season's value, because conference prestige is only
        ' rebuilt after this loop ends.
        For i = 1 To TeamList.Count
            With TeamList.Item(i)
                ' Supported marks a team whose HistoricalPrestige is negative; such a team skips
                ' the conference floor and the 0 bound further down and is only held at -10, and
                ' the over-10 guards in the losing tiers do not stop its decline.
                If .HistoricalPrestige < 0 Then
                    Supported = True
                Else
                    Supported = False
                End If
                ' The title game is the first game of ScheduleList(142). The winner is picked by
                ' comparing HomeScore with VisitorScore, so an equal score takes the Else branch
                ' and counts the visitor as the winner.
                If .TeamID = ScheduleList(142).Item(1).Home Or .TeamID = ScheduleList(142).Item(1).Visitor Then 'Team played in title game
                    If ScheduleList(142).Item(1).HomeScore > ScheduleList(142).Item(1).VisitorScore Then
                        If .TeamID = ScheduleList(142).Item(1).Home Then
                            ' TitleTeam is only written for the winner and is read later by goal
                            ' 1; if no team matches, it keeps its initial 0.
                            TitleTeam = .TeamID
                            ' Champion rewards: CurrentPrestige 20 and +5 history, the head coach
                            ' gains 10 HistoricalRep and 10 FireRating, and staff slots 2 to 4
                            ' gain 5, 3 and 3 HistoricalRep.
                            .CurrentPrestige = 20
                            .HistoricalPrestige = .HistoricalPrestige + 5
                            If .GetCoachID(1) > 0 Then
                                CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep + 10
                                CoachList.Item(.GetCoachID(1)).FireRating = CoachList.Item(.GetCoachID(1)).FireRating + 10
                            End If
                            If .GetCoachID(2) > 0 Then CoachList.Item(.GetCoachID(2)).HistoricalRep = CoachList.Item(.GetCoachID(2)).HistoricalRep + 5
                            If .GetCoachID(3) > 0 Then CoachList.Item(.GetCoachID(3)).HistoricalRep = CoachList.Item(.GetCoachID(3)).HistoricalRep + 3
                            If .GetCoachID(4) > 0 Then CoachList.Item(.GetCoachID(4)).HistoricalRep = CoachList.Item(.GetCoachID(4)).HistoricalRep + 3
                        Else
                            ' Runner-up rewards: CurrentPrestige 19 and +4 history, the head coach
                            ' gains 5 HistoricalRep and 5 FireRating, and slots 2 to 4 gain 3, 2
                            ' and 2.
                            .CurrentPrestige = 19
                            .HistoricalPrestige = .HistoricalPrestige + 4
                            If .GetCoachID(1) > 0 Then
                                CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep + 5
                                CoachList.Item(.GetCoachID(1)).FireRating = CoachList.Item(.GetCoachID(1)).FireRating + 5
                            End If
                            If .GetCoachID(2) > 0 Then CoachList.Item(.GetCoachID(2)).HistoricalRep = CoachList.Item(.GetCoachID(2)).HistoricalRep + 3
                            If .GetCoachID(3) > 0 Then CoachList.Item(.GetCoachID(3)).HistoricalRep = CoachList.Item(.GetCoachID(3)).HistoricalRep + 2
                            If .GetCoachID(4) > 0 Then CoachList.Item(.GetCoachID(4)).HistoricalRep = CoachList.Item(.GetCoachID(4)).HistoricalRep + 2
                        End If
                    Else
                        ' Mirror of the home branch for the case where the home side did not
                        ' outscore the visitor: the visitor gets the champion rewards and the home
                        ' side the runner-up rewards.
                        If .TeamID = ScheduleList(142).Item(1).Visitor Then
                            TitleTeam = .TeamID
                            .CurrentPrestige = 20
                            .HistoricalPrestige = .HistoricalPrestige + 5
                            If .GetCoachID(1) > 0 Then
                                CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep + 10
                                CoachList.Item(.GetCoachID(1)).FireRating = CoachList.Item(.GetCoachID(1)).FireRating + 10
                            End If
                            If .GetCoachID(2) > 0 Then CoachList.Item(.GetCoachID(2)).HistoricalRep = CoachList.Item(.GetCoachID(2)).HistoricalRep + 5
                            If .GetCoachID(3) > 0 Then CoachList.Item(.GetCoachID(3)).HistoricalRep = CoachList.Item(.GetCoachID(3)).HistoricalRep + 3
                            If .GetCoachID(4) > 0 Then CoachList.Item(.GetCoachID(4)).HistoricalRep = CoachList.Item(.GetCoachID(4)).HistoricalRep + 3
                        Else
                            .CurrentPrestige = 19
                            .HistoricalPrestige = .HistoricalPrestige + 4
                            If .GetCoachID(1) > 0 Then
                                CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep + 5
                                CoachList.Item(.GetCoachID(1)).FireRating = CoachList.Item(.GetCoachID(1)).FireRating + 5
                            End If
                            If .GetCoachID(2) > 0 Then CoachList.Item(.GetCoachID(2)).HistoricalRep = CoachList.Item(.GetCoachID(2)).HistoricalRep + 3
                            If .GetCoachID(3) > 0 Then CoachList.Item(.GetCoachID(3)).HistoricalRep = CoachList.Item(.GetCoachID(3)).HistoricalRep + 2
                            If .GetCoachID(4) > 0 Then CoachList.Item(.GetCoachID(4)).HistoricalRep = CoachList.Item(.GetCoachID(4)).HistoricalRep + 2
                        End If
                    End If
                ' Reached only by teams not in the title game, since that branch is tested first;
                ' both games of ScheduleList(140) are checked. This tier raises reputation (8 for
                ' the head coach) but, unlike the title tiers, leaves FireRating alone.
                ElseIf .TeamID = ScheduleList(140).Item(1).Home Or .TeamID = ScheduleList(140).Item(1).Visitor Or .TeamID = ScheduleList(140).Item(2).Home Or .TeamID = ScheduleList(140).Item(2).Visitor Then 'Team made final 4
                    .CurrentPrestige = 18
                    .HistoricalPrestige = .HistoricalPrestige + 4
                    If .GetCoachID(1) > 0 Then CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep + 8
                    If .GetCoachID(2) > 0 Then CoachList.Item(.GetCoachID(2)).HistoricalRep = CoachList.Item(.GetCoachID(2)).HistoricalRep + 3
                    If .GetCoachID(3) > 0 Then CoachList.Item(.GetCoachID(3)).HistoricalRep = CoachList.Item(.GetCoachID(3)).HistoricalRep + 2
                    If .GetCoachID(4) > 0 Then CoachList.Item(.GetCoachID(4)).HistoricalRep = CoachList.Item(.GetCoachID(4)).HistoricalRep + 1
                ' Sweet 16 membership is any side of the first two games of rounds 133 and 134.
                ElseIf .TeamID = ScheduleList(133).Item(1).Home Or .TeamID = ScheduleList(133).Item(1).Visitor Or .TeamID = ScheduleList(133).Item(2).Home Or .TeamID = ScheduleList(133).Item(2).Visitor _
                        Or .TeamID = ScheduleList(134).Item(1).Home Or .TeamID = ScheduleList(134).Item(1).Visitor Or .TeamID = ScheduleList(134).Item(2).Home Or .TeamID = ScheduleList(134).Item(2).Visitor Then 'Team made sweet 16
                    .CurrentPrestige = 16
                    ' The +3 applies only at 70 or below, so a team at 70 reaches 73 while one at
                    ' 71 stays put; the cap of 80 applied later still holds.
                    If .HistoricalPrestige <= 70 Then .HistoricalPrestige = .HistoricalPrestige + 3
                    If .GetCoachID(1) > 0 Then CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep + 6
                    If .GetCoachID(2) > 0 Then CoachList.Item(.GetCoachID(2)).HistoricalRep = CoachList.Item(.GetCoachID(2)).HistoricalRep + 3
                    If .GetCoachID(3) > 0 Then CoachList.Item(.GetCoachID(3)).HistoricalRep = CoachList.Item(.GetCoachID(3)).HistoricalRep + 2
                    If .GetCoachID(4) > 0 Then CoachList.Item(.GetCoachID(4)).HistoricalRep = CoachList.Item(.GetCoachID(4)).HistoricalRep + 1
                ' Round of 32 membership is any side of the first four games of rounds 131 and
                ' 132; the reward is CurrentPrestige 14 with the same 70 ceiling on the +3
                ' history.
                ElseIf .TeamID = ScheduleList(131).Item(1).Home Or .TeamID = ScheduleList(131).Item(1).Visitor Or .TeamID = ScheduleList(131).Item(2).Home Or .TeamID = ScheduleList(131).Item(2).Visitor _
                        Or .TeamID = ScheduleList(131).Item(3).Home Or .TeamID = ScheduleList(131).Item(3).Visitor Or .TeamID = ScheduleList(131).Item(4).Home Or .TeamID = ScheduleList(131).Item(4).Visitor _
                            Or .TeamID = ScheduleList(132).Item(1).Home Or .TeamID = ScheduleList(132).Item(1).Visitor Or .TeamID = ScheduleList(132).Item(2).Home Or .TeamID = ScheduleList(132).Item(2).Visitor _
                            Or .TeamID = ScheduleList(132).Item(3).Home Or .TeamID = ScheduleList(132).Item(3).Visitor Or .TeamID = ScheduleList(132).Item(4).Home Or .TeamID = ScheduleList(132).Item(4).Visitor Then 'Team made round of 32
                    .CurrentPrestige = 14
                    If .HistoricalPrestige <= 70 Then .HistoricalPrestige = .HistoricalPrestige + 3
                    If .GetCoachID(1) > 0 Then CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep + 4
                    If .GetCoachID(2) > 0 Then CoachList.Item(.GetCoachID(2)).HistoricalRep = CoachList.Item(.GetCoachID(2)).HistoricalRep + 2
                    If .GetCoachID(3) > 0 Then CoachList.Item(.GetCoachID(3)).HistoricalRep = CoachList.Item(.GetCoachID(3)).HistoricalRep + 1
                    If .GetCoachID(4) > 0 Then CoachList.Item(.GetCoachID(4)).HistoricalRep = CoachList.Item(.GetCoachID(4)).HistoricalRep + 1
                ' Teams outside the bracket tiers are split by conference strength: Prestige of 60
                ' or more gives the higher CurrentPrestige in each record band. Twenty or more
                ' wins gives 12 or 10, with +2 history only while at or below 65 or 60.
                ElseIf .Wins >= 20 Then
                    If ConferenceList.Item(.ConferenceID).Prestige >= 60 Then
                        .CurrentPrestige = 12
                        If .HistoricalPrestige <= 65 Then .HistoricalPrestige = .HistoricalPrestige + 2
                        If .GetCoachID(1) > 0 Then CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep + 3
                        If .GetCoachID(2) > 0 Then CoachList.Item(.GetCoachID(2)).HistoricalRep = CoachList.Item(.GetCoachID(2)).HistoricalRep + 2
                        If .GetCoachID(3) > 0 Then CoachList.Item(.GetCoachID(3)).HistoricalRep = CoachList.Item(.GetCoachID(3)).HistoricalRep + 1
                        If .GetCoachID(4) > 0 Then CoachList.Item(.GetCoachID(4)).HistoricalRep = CoachList.Item(.GetCoachID(4)).HistoricalRep + 1
                    Else
                        .CurrentPrestige = 10
                        If .HistoricalPrestige <= 60 Then .HistoricalPrestige = .HistoricalPrestige + 2
                        If .GetCoachID(1) > 0 Then CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep + 3
                        If .GetCoachID(2) > 0 Then CoachList.Item(.GetCoachID(2)).HistoricalRep = CoachList.Item(.GetCoachID(2)).HistoricalRep + 2
                        If .GetCoachID(3) > 0 Then CoachList.Item(.GetCoachID(3)).HistoricalRep = CoachList.Item(.GetCoachID(3)).HistoricalRep + 1
                        If .GetCoachID(4) > 0 Then CoachList.Item(.GetCoachID(4)).HistoricalRep = CoachList.Item(.GetCoachID(4)).HistoricalRep + 1
                    End If
                ' A winning record gives 7 or 5, +1 history only at or below 60 or 55, and only
                ' the head coach gains reputation.
                ElseIf .Wins > .Losses Then
                    If ConferenceList.Item(.ConferenceID).Prestige >= 60 Then
                        .CurrentPrestige = 7
                        If .HistoricalPrestige <= 60 Then .HistoricalPrestige = .HistoricalPrestige + 1
                        If .GetCoachID(1) > 0 Then CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep + 1
                    Else
                        .CurrentPrestige = 5
                        If .HistoricalPrestige <= 55 Then .HistoricalPrestige = .HistoricalPrestige + 1
                        If .GetCoachID(1) > 0 Then CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep + 1
                    End If
                ' WinPct of 450 or more in this band only sets CurrentPrestige; history and
                ' reputation stay as they are.
                ElseIf .WinPct >= 450 Then
                    If ConferenceList.Item(.ConferenceID).Prestige >= 60 Then
                        .CurrentPrestige = 5
                    Else
                        .CurrentPrestige = 3
                    End If
                ' WinPct from 200 up to the 450 mark: CurrentPrestige 4 or 2 and history drops by
                ' 1.
                ElseIf .WinPct >= 200 Then
                    If ConferenceList.Item(.ConferenceID).Prestige >= 60 Then
                        .CurrentPrestige = 4
                    Else
                        .CurrentPrestige = 2
                    End If
                    ' History drops only above 10, unless Supported, so a team at 10 or lower
                    ' keeps its value in the losing bands.
                    If (.HistoricalPrestige > 10 Or Supported = True) Then .HistoricalPrestige = .HistoricalPrestige - 1
                    ' Only a head coach in a conference of Prestige 60 or more loses a point of
                    ' HistoricalRep here.
                    If .GetCoachID(1) > 0 Then 'hc loses a little rep
                        If ConferenceList.Item(.ConferenceID).Prestige >= 60 Then
                            CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep - 1
                        Else
                            CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep - 0
                        End If
                    End If
                Else
                    ' Below 200 WinPct: CurrentPrestige 3 or 1; in a strong conference history
                    ' falls by 2 and the head coach loses 2 rep, otherwise both fall by 1. With
                    ' the over-10 guard, a team at 11 in a strong conference can drop to 9 but no
                    ' further in that season.
                    If ConferenceList.Item(.ConferenceID).Prestige >= 60 Then
                        .CurrentPrestige = 3
                    Else
                        .CurrentPrestige = 1
                    End If
                    If (.HistoricalPrestige > 10 Or Supported = True) Then
                        If ConferenceList.Item(.ConferenceID).Prestige >= 60 Then
                            .HistoricalPrestige = .HistoricalPrestige - 2
                        Else
                            .HistoricalPrestige = .HistoricalPrestige - 1
                        End If
                    End If
                    If .GetCoachID(1) > 0 Then
                        If ConferenceList.Item(.ConferenceID).Prestige >= 60 Then
                            CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep - 2
                        Else
                            CoachList.Item(.GetCoachID(1)).HistoricalRep = CoachList.Item(.GetCoachID(1)).HistoricalRep - 1
                        End If
                    End If
                End If
                ' CurrentRep for every filled staff slot is rebuilt from the five level-1 skills
                ' as Int(sum / 500 * 20). Example: skills totalling 300 give Int(12) = 12. The
                ' final prestige pass reads this fresh value to choose each team's new bonus.
                For j = 1 To 4
                    If .GetCoachID(j) > 0 Then 'set current rep for coaches
                        With CoachList.Item(.GetCoachID(j))
                            sumrec = .GetOffSkill(1) + .GetDefSkill(1) + .GetRecruiting(1) + .GetScouting(1) + .GetDevPlayer(1)
                            .CurrentRep = Int(sumrec / 500 * 20)
                        End With
                    End If
                Next j
                ' Conference floor: a non-Supported team is raised to Int(conference Prestige / 2
                ' - 10). Example: conference 60 gives 20, so a team at 15 becomes 20. Conference
                ' prestige under 20 gives a negative floor, which has no effect on a team already
                ' at 0 or more.
                If .HistoricalPrestige < Int(ConferenceList.Item(.ConferenceID).Prestige / 2 - 10) And Supported = False Then .HistoricalPrestige = Int(ConferenceList.Item(.ConferenceID).Prestige / 2 - 10)
                ' Final bounds: 80 at most; 0 at least for normal teams and -10 for Supported
                ' ones. The ElseIf order matters, since a Supported team below 0 skips the 0 check
                ' and falls through to the -10 check.
                If .HistoricalPrestige > 80 Then
                    .HistoricalPrestige = 80
                ElseIf .HistoricalPrestige < 0 And Supported = False Then
                    .HistoricalPrestige = 0
                ElseIf .HistoricalPrestige < -10 Then
                    .HistoricalPrestige = -10
                End If
                ' HistoricalRep is held between 1 and 80 here only for the head coach and slot 2;
                ' slots 3 and 4 keep whatever the tier adjustments produced.
                If .GetCoachID(1) > 0 Then
                    If CoachList.Item(.GetCoachID(1)).HistoricalRep > 80 Then
                        CoachList.Item(.GetCoachID(1)).HistoricalRep = 80
                    ElseIf CoachList.Item(.GetCoachID(1)).HistoricalRep < 1 Then
                        CoachList.Item(.GetCoachID(1)).HistoricalRep = 1
                    End If
                End If
                If .GetCoachID(2) > 0 Then
                    If CoachList.Item(.GetCoachID(2)).HistoricalRep > 80 Then
                        CoachList.Item(.GetCoachID(2)).HistoricalRep = 80
                    ElseIf CoachList.Item(.GetCoachID(2)).HistoricalRep < 1 Then
                        CoachList.Item(.GetCoachID(2)).HistoricalRep = 1
                    End If
                End If
            End With
        Next i

        ' Third pass rebuilds conference Prestige from the team values just set, so it must run
        ' after the tier pass and before the final rescale; a conference whose GetConfAbbrev is
        ' "Ind" simply gets 0.
        For i = 1 To ConferenceList.Count
            If ConferenceList.Item(i).GetConfAbbrev = "Ind" Then
                ConferenceList.Item(i).Prestige = 0
            Else

                'count up total prestige for conference
                For x = 1 To 18
                    ' The reset leaves entries past NumTeams at 0, so a conference with fewer than
                    ' five teams still divides its top-five sum by 5, with the zeros pulling the
                    ' average down.
                    ConfLeaders(x) = 0
                Next x
                For y = 1 To ConferenceList.Item(i).NumTeams
                    ' Each member's value is CurrentPrestige plus HistoricalPrestige, both on the
                    ' working 20 and 80 scales at this point.
                    ConfLeaders(y) = TeamList.Item(ConferenceList.Item(i).GetTeams(y)).CurrentPrestige + TeamList.Item(ConferenceList.Item(i).GetTeams(y)).HistoricalPrestige
                Next y

                'sort teams by prestige
                For y = 1 To ConferenceList.Item(i).NumTeams
                    ' Bubble sort into descending order: NumTeams passes of adjacent swaps are
                    ' enough to order the whole list, leaving the strongest five in ConfLeaders(1)
                    ' to ConfLeaders(5).
                    For x = 1 To ConferenceList.Item(i).NumTeams - 1
                        If ConfLeaders(x) < ConfLeaders(x + 1) Then
                            HoldSteam = ConfLeaders(x)
                            ConfLeaders(x) = ConfLeaders(x + 1)
                            ConfLeaders(x + 1) = HoldSteam
                        End If
                    Next x
                Next y
                'take top 5 and find their average
                HoldSteam = 0
                ' Conference prestige weights the top five at 80 percent and the remaining teams
                ' at 20 percent, then multiplies by 1.1. Example: a top-five average of 70 gives
                ' Int(0.7 * 80) = 56; seven others averaging 40 add Int(0.4 * 20) = 8; 64 * 1.1 =
                ' 70.4 gives 70.
                For x = 1 To 5
                    HoldSteam = HoldSteam + ConfLeaders(x)
                Next x
                HoldSteam = Int(((HoldSteam / 5) / 100) * 80)
                ConferenceList.Item(i).Prestige = HoldSteam
                'take other teams and find their average
                HoldSteam = 0
                ' With five or fewer teams this loop does not run and the guard below skips the
                ' division, so HoldSteam stays 0, nothing is added, and NumTeams - 5 is never used
                ' as a divisor when it would be 0 or less.
                For x = 6 To ConferenceList.Item(i).NumTeams
                    HoldSteam = HoldSteam + ConfLeaders(x)
                Next x
                If ConferenceList.Item(i).NumTeams > 5 Then HoldSteam = Int(((HoldSteam / (ConferenceList.Item(i).NumTeams - 5)) / 100) * 20)
                ConferenceList.Item(i).Prestige = ConferenceList.Item(i).Prestige + HoldSteam

                ' The 1.1 factor is applied to the combined value, and Int drops the fraction
                ' again.
                ConferenceList.Item(i).Prestige = Int(ConferenceList.Item(i).Prestige * 1.1)
            End If
        Next i

        ' Fourth pass reverses the first: HistoricalPrestige shrinks from an 80 to a 75 scale and
        ' CurrentPrestige from 20 to 15, and each gains a bonus of 1 to 5 from the head coach's
        ' updated reputation. Example: HistoricalPrestige 50 and CurrentPrestige 20 with bonus 4
        ' become Int(46.875) + 4 = 50 and 15 + 4 = 19. Because reputations changed in the tier
        ' pass, the bonus added here can differ from the one removed at the start.
        For i = 1 To TeamList.Count
            If TeamList.Item(i).GetCoachID(1) > 0 And TeamList.Item(i).HistoricalPrestige >= 0 Then
                sumrec = CoachList.Item(TeamList.Item(i).GetCoachID(1)).CurrentRep + CoachList.Item(TeamList.Item(i).GetCoachID(1)).HistoricalRep
                If sumrec >= 85 Then
                    sumrec = 5
                ElseIf sumrec >= 75 Then
                    sumrec = 4
                ElseIf sumrec >= 60 Then
                    sumrec = 3
                ElseIf sumrec >= 40 Then
                    sumrec = 2
                Else
                    sumrec = 1
                End If
            Else
                sumrec = 1
            End If
            'now setup prestige numbers for reset
            TeamList.Item(i).HistoricalPrestige = Int(TeamList.Item(i).HistoricalPrestige / 80 * 75) + sumrec
            TeamList.Item(i).CurrentPrestige = Int(TeamList.Item(i).CurrentPrestige / 20 * 15) + sumrec
            ' Only HistoricalPrestige is clamped here; a Supported team's negative history is
            ' raised to 0 before the bonus-free values are read by the goal review.
            If TeamList.Item(i).HistoricalPrestige < 0 Then
                TeamList.Item(i).HistoricalPrestige = 0
            End If
        Next i

        ' Fifth pass finds each conference tournament champion for goal 6. Rounds 109 to 120 are
        ' scanned for games whose TournamentNumber equals ConferenceID + 19, and confOP keeps the
        ' last round in which such a game was found.
        For i = 1 To ConferenceList.Count
            If ConferenceList.Item(i).ConfTourn = True Then
                For j = 109 To 120 't1 thru t12
                    For x = 1 To ScheduleList(j).Count
                        If ScheduleList(j).Item(x).TournamentNumber = ConferenceList.Item(i).ConferenceID + 19 Then confOP = j
                    Next x
                Next j
                ' Within that round, the winner of the matching game is taken by score, with an
                ' equal score going to the visitor as in the title game check.
                For j = 1 To ScheduleList(confOP).Count
                    If ScheduleList(confOP).Item(j).TournamentNumber = ConferenceList.Item(i).ConferenceID + 19 Then
                        If ScheduleList(confOP).Item(j).HomeScore > ScheduleList(confOP).Item(j).VisitorScore Then
                            ConfP(ConferenceList.Item(i).ConferenceID) = ScheduleList(confOP).Item(j).Home
                        Else
                            ConfP(ConferenceList.Item(i).ConferenceID) = ScheduleList(confOP).Item(j).Visitor
                        End If
                    End If
                Next j
            Else
                ' ConfP of 0 marks a conference without a tournament champion.
                ConfP(ConferenceList.Item(i).ConferenceID) = 0
            End If
        Next i

        ' Sixth pass: for every team, builds the season-review text in detString and a goal score
        ' in sumrec. Each of up to five goal slots adds 1 on success and subtracts 1 or 2 on
        ' failure, and the final score later moves the head coach's FireRating.
        For x = 1 To TeamList.Count
            detString = "Now that we've reached the end of the season let's review how you did on your goals.<br><br>"
            adTeam = TeamList.Item(x)

            ' sumrec is reused here as the running goal score for the current team and starts from
            ' 0 for each one.
            sumrec = 0
            'sort team list by wins so that it can be used later
            For y = 1 To ConferenceList.Item(adTeam.ConferenceID).NumTeams
                ' rec receives the ConfWins of every team in adTeam's conference and is sorted
                ' descending, so rec(1) is the best ConfWins, rec(3) the third best and
                ' rec(NumTeams) the lowest; goals 7 to 10 compare against these positions. It is
                ' rebuilt for each team.
                rec(y) = TeamList.Item(ConferenceList.Item(adTeam.ConferenceID).GetTeams(y)).ConfWins
            Next y
            'sort teams by conference wins
            For y = 1 To ConferenceList.Item(adTeam.ConferenceID).NumTeams
                For i = 1 To ConferenceList.Item(adTeam.ConferenceID).NumTeams - 1
                    If rec(i) < rec(i + 1) Then
                        HoldSteam = rec(i)
                        rec(i) = rec(i + 1)
                        rec(i + 1) = HoldSteam
                    End If
                Next i
            Next y
            For y = 1 To 5
                ' A goal code of 0 leaves the slot out of the text and the score entirely.
                If adTeam.GetTeamGoals(y) > 0 Then
                    detString = detString & ShowGoal(adTeam.GetTeamGoals(y)) & " : "
                    ' Goal 1 succeeds only for TitleTeam. A failed team loses 1 if it played any
                    ' game tagged TournamentNumber 90 in rounds 122 to 125, otherwise 2; the same
                    ' tagged-game search recurs in goals 2 to 5 and in the FireRating step further
                    ' down.
                    If adTeam.GetTeamGoals(y) = 1 Then
                        If adTeam.TeamID = TitleTeam Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Congrats on the championship coach!<br><br>"
                        Else
                            newgoal = False
                            For i = 122 To 125
                                For z = 1 To ScheduleList(i).Count
                                    If (ScheduleList(i).Item(z).Home = adTeam.TeamID Or ScheduleList(i).Item(z).Visitor = adTeam.TeamID) And ScheduleList(i).Item(z).TournamentNumber = 90 Then
                                        newgoal = True
                                    End If
                                Next z
                            Next i
                            If newgoal = True Then
                                sumrec = sumrec - 1
                                detString = detString & "Failed - Where's our title coach?<br><br>"
                            Else
                                sumrec = sumrec - 2
                                detString = detString & "Failed - And horribly at that!<br><br>"
                            End If
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 2 Then
                        ' Goal 2 succeeds for any side of the two games in ScheduleList(140), the
                        ' same games that define the Final Four tier; failure is graded by the
                        ' tagged-game search as in goal 1.
                        If adTeam.TeamID = ScheduleList(140).Item(1).Home Or adTeam.TeamID = ScheduleList(140).Item(1).Visitor Or adTeam.TeamID = ScheduleList(140).Item(2).Home Or adTeam.TeamID = ScheduleList(140).Item(2).Visitor Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Nice season coach!<br><br>"
                        Else
                            newgoal = False
                            For i = 122 To 125
                                For z = 1 To ScheduleList(i).Count
                                    If (ScheduleList(i).Item(z).Home = adTeam.TeamID Or ScheduleList(i).Item(z).Visitor = adTeam.TeamID) And ScheduleList(i).Item(z).TournamentNumber = 90 Then
                                        newgoal = True
                                    End If
                                Next z
                            Next i
                            If newgoal = True Then
                                sumrec = sumrec - 1
                                detString = detString & "Failed - We expected better from you coach!<br><br>"
                            Else
                                sumrec = sumrec - 2
                                detString = detString & "Failed - And horribly at that!<br><br>"
                            End If
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 3 Then
                        ' Goal 3 uses the same eight games of rounds 131 and 132 that define the
                        ' round of 32 tier above, with the same graded failure.
                        If adTeam.TeamID = ScheduleList(131).Item(1).Home Or adTeam.TeamID = ScheduleList(131).Item(1).Visitor Or adTeam.TeamID = ScheduleList(131).Item(2).Home Or adTeam.TeamID = ScheduleList(131).Item(2).Visitor _
                        Or adTeam.TeamID = ScheduleList(131).Item(3).Home Or adTeam.TeamID = ScheduleList(131).Item(3).Visitor Or adTeam.TeamID = ScheduleList(131).Item(4).Home Or adTeam.TeamID = ScheduleList(131).Item(4).Visitor _
                            Or adTeam.TeamID = ScheduleList(132).Item(1).Home Or adTeam.TeamID = ScheduleList(132).Item(1).Visitor Or adTeam.TeamID = ScheduleList(132).Item(2).Home Or adTeam.TeamID = ScheduleList(132).Item(2).Visitor _
                            Or adTeam.TeamID = ScheduleList(132).Item(3).Home Or adTeam.TeamID = ScheduleList(132).Item(3).Visitor Or adTeam.TeamID = ScheduleList(132).Item(4).Home Or adTeam.TeamID = ScheduleList(132).Item(4).Visitor Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Nice season coach!<br><br>"
                        Else
                            newgoal = False
                            For i = 122 To 125
                                For z = 1 To ScheduleList(i).Count
                                    If (ScheduleList(i).Item(z).Home = adTeam.TeamID Or ScheduleList(i).Item(z).Visitor = adTeam.TeamID) And ScheduleList(i).Item(z).TournamentNumber = 90 Then
                                        newgoal = True
                                    End If
                                Next z
                            Next i
                            If newgoal = True Then
                                sumrec = sumrec - 1
                                detString = detString & "Failed - We expected better from you coach!<br><br>"
                            Else
                                sumrec = sumrec - 2
                                detString = detString & "Failed - And horribly at that!<br><br>"
                            End If
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 4 Then
                        ' Goal 4 is the tagged-game search on its own; failing it costs only 1
                        ' rather than the 1 or 2 of goals 1 to 3.
                        newgoal = False
                        For i = 122 To 125
                            For z = 1 To ScheduleList(i).Count
                                If (ScheduleList(i).Item(z).Home = adTeam.TeamID Or ScheduleList(i).Item(z).Visitor = adTeam.TeamID) And ScheduleList(i).Item(z).TournamentNumber = 90 Then
                                    newgoal = True
                                End If
                            Next z
                        Next i
                        If newgoal = True Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Nice season coach!<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Hopefully we'll be there next season<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 5 Then
                        ' Goal 5 succeeds on either a TournamentNumber 91 game in rounds 121 to
                        ' 123 or a TournamentNumber 90 game in rounds 122 to 125; newgoal is not
                        ' reset between the two searches, so a match in either counts.
                        newgoal = False
                        For i = 121 To 123
                            For z = 1 To ScheduleList(i).Count
                                If (ScheduleList(i).Item(z).Home = adTeam.TeamID Or ScheduleList(i).Item(z).Visitor = adTeam.TeamID) And ScheduleList(i).Item(z).TournamentNumber = 91 Then
                                    newgoal = True
                                End If
                            Next z
                        Next i
                        For i = 122 To 125
                            For z = 1 To ScheduleList(i).Count
                                If (ScheduleList(i).Item(z).Home = adTeam.TeamID Or ScheduleList(i).Item(z).Visitor = adTeam.TeamID) And ScheduleList(i).Item(z).TournamentNumber = 90 Then
                                    newgoal = True
                                End If
                            Next z
                        Next i
                        If newgoal = True Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Nice season coach!<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Hopefully we'll be there next season<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 6 Then
                        ' Goal 6 compares the team with the champion stored in ConfP by the fifth
                        ' pass.
                        If adTeam.TeamID = ConfP(adTeam.ConferenceID) Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Another banner to hang for us!<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Let's get that automatic bid next year<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 7 Then
                        ' Goal 7 uses >=, so a team tied with the best ConfWins also counts as
                        ' finishing first.
                        If adTeam.ConfWins >= rec(1) Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - It's great to finish first!<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Try to get 'em next year, coach<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 8 Then
                        ' Goal 8 needs ConfWins at or above the third-best value; with ties, more
                        ' than three teams can meet it.
                        If adTeam.ConfWins >= rec(3) Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Nice job, coach!<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Try to get 'em next year, coach<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 9 Then
                        ' Goal 9 compares with the middle entry rec(Int(NumTeams / 2)): for 12
                        ' teams that is rec(6), and for 11 teams Int(5.5) = 5 gives rec(5).
                        If adTeam.ConfWins >= rec(Int(ConferenceList.Item(adTeam.ConferenceID).NumTeams / 2)) Then
                            detString = detString & "Succeeded - Well done, coach<br><br>"
                            sumrec = sumrec + 1
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Come on coach, we don't want to be in the bottom half<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 10 Then
                        ' Goal 10 needs strictly more conference wins than the lowest value, so a
                        ' team tied for last fails.
                        If adTeam.ConfWins > rec(ConferenceList.Item(adTeam.ConferenceID).NumTeams) Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - We'll be expecting more now<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Last place coach. Tsk, tsk, tsk.<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 11 Then
                        ' Goals 11 and 12 grade failure: at least 10 (or 5) wins short of the
                        ' target costs 1, fewer costs 2.
                        If adTeam.Wins >= 20 Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Great job, coach!<br><br>"
                        ElseIf adTeam.Wins >= 10 Then
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Would have really liked to get to 20, coach<br><br>"
                        Else
                            sumrec = sumrec - 2
                            detString = detString & "Failed - Horrible, just plain horrible<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 12 Then
                        If adTeam.Wins >= 15 Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Good job, coach!<br><br>"
                        ElseIf adTeam.Wins >= 5 Then
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Would have really liked to get to 15, coach<br><br>"
                        Else
                            sumrec = sumrec - 2
                            detString = detString & "Failed - Horrible, just plain horrible<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 13 Then
                        ' Goal 13 needs more wins than losses; an even record fails.
                        If adTeam.Wins > adTeam.Losses Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Can't ask for much more than that<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - I want to see a winning program here, coach!<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 14 Then
                        If adTeam.Wins >= 10 Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Now let's do better next season!<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Can't even win 10 for us coach?<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 15 Then
                        ' Goal 15 starts true and any player with GPA under 2 makes it false, so a
                        ' team with NumPlayers of 0 succeeds.
                        newgoal = True
                        For i = 1 To adTeam.NumPlayers
                            If PlayerList.Item(adTeam.GetCurrentPlayers(i)).GPA < 2 Then newgoal = False
                        Next i
                        If newgoal = True Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - You're a fine mentor, coach<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Get those kids hitting the books too coach!<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 16 Then
                        ' Goal 16 needs a strict rise of combined prestige over the
                        ' PreviousPrestige snapshot; the new value printed and compared is the one
                        ' after the final rescale and bonus.
                        If adTeam.CurrentPrestige + adTeam.HistoricalPrestige > PreviousPrestige(x) Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Let's keep up the good work. Increased from " & PreviousPrestige(x) & " to " & adTeam.CurrentPrestige + adTeam.HistoricalPrestige & "<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Coach, you're moving us in the wrong direction! Changed from " & PreviousPrestige(x) & " to " & adTeam.CurrentPrestige + adTeam.HistoricalPrestige & "<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 17 Then
                        ' Goal 17 accepts an unchanged value as success, unlike goal 16.
                        If adTeam.CurrentPrestige + adTeam.HistoricalPrestige >= PreviousPrestige(x) Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Now lets really start building this thing. Changed from " & PreviousPrestige(x) & " to " & adTeam.CurrentPrestige + adTeam.HistoricalPrestige & "<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Coach, you're moving us in the wrong direction! Decreased from " & PreviousPrestige(x) & " to " & adTeam.CurrentPrestige + adTeam.HistoricalPrestige & "<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 18 Then
                        ' Goals 18 and 19 succeed if any recruit committed to this team meets
                        ' either test: CreditsPot of at least 1600 or GetWSSNRank(1) of 25 or
                        ' better for goal 18, and 930 or 125 for goal 19. The whole RecruitList is
                        ' scanned each time.
                        newgoal = False
                        For i = 1 To RecruitList.Count
                            If RecruitList.Item(i).CommittedTeam = adTeam.TeamID Then
                                If RecruitList.Item(i).CreditsPot >= 1600 Then newgoal = True
                                If RecruitList.Item(i).GetWSSNRank(1) <= 25 Then newgoal = True
                            End If
                        Next i
                        If newgoal = True Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Can't wait to see our team next year!<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Coach, we need those marquee players here!<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 19 Then
                        newgoal = False
                        For i = 1 To RecruitList.Count
                            If RecruitList.Item(i).CommittedTeam = adTeam.TeamID Then
                                If RecruitList.Item(i).CreditsPot >= 930 Then newgoal = True
                                If RecruitList.Item(i).GetWSSNRank(1) <= 125 Then newgoal = True
                            End If
                        Next i
                        If newgoal = True Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Can't wait to see our team next year!<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Coach, we need those calibur players here!<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 20 Then
                        ' Goals 20 and 21 require Rank above 0, so a Rank of 0 fails even though
                        ' it is below 10 and 25.
                        If adTeam.Rank > 0 And adTeam.Rank <= 10 Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Love being ranked in the top ten!<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - The polls don't lie coach!<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 21 Then
                        If adTeam.Rank > 0 And adTeam.Rank <= 25 Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - Way to go coach!<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - The polls don't lie coach!<br><br>"
                        End If
                    ElseIf adTeam.GetTeamGoals(y) = 22 Then
                        ' Goal 22 needs every player's AttitudeC at 80 or more; as with goal 15,
                        ' an empty roster passes.
                        newgoal = True
                        For i = 1 To adTeam.NumPlayers
                            If PlayerList.Item(adTeam.GetCurrentPlayers(i)).AttitudeC < 80 Then newgoal = False
                        Next i
                        If newgoal = True Then
                            sumrec = sumrec + 1
                            detString = detString & "Succeeded - I'm proud of the program, coach!<br><br>"
                        Else
                            sumrec = sumrec - 1
                            detString = detString & "Failed - Better start putting the hammer down coach!<br><br>"
                        End If
                    End If
                End If
            Next y

            ' Everything below applies only to teams with a head coach; for a team without one the
            ' goal score is dropped.
            If adTeam.GetCoachID(1) > 0 Then

                hn = adTeam.GetCoachID(1)
                ' Only a human head coach receives the review, stored through the g_ownerDB entry
                ' for that coach's CoachID; the message is the accumulated detString followed by a
                ' signature with the school name.
                If CoachList.Item(hn).IsHuman Then
                    EmailParameters = New List(Of insertParameterSQLite)
                    EmailParameters.Add(New insertParameterSQLite With {
                    .name = "@From", .value = "Athletic Director"})
                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@Subject",
                                        .value = "Season Review"})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@Message",
                        .value = detString & "<br><br><br>Athletic Director<br>" & TeamList.Item(x).GetSchoolName})
                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@Day",
                                        .value = 344})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@CoachID",
                        .value = TeamList.Item(x).GetCoachID(1)})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@ActionNeeded",
                        .value = 0})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@ActionTaken",
                        .value = 0})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@Read",
                        .value = 0})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@Player",
                        .value = 0})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@TeamID",
                        .value = CoachList.Item(hn).TeamID})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@Type",
                        .value = "seasonreview"})

                    query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB(CoachList.Item(hn).CoachID).preparedInsert(query, EmailParameters, Nothing)
                End If

                ' postT is the team's combined prestige after the final rescale and bonus.
                postT = adTeam.CurrentPrestige + adTeam.HistoricalPrestige

                ' Low-prestige programs soften a negative score by 1. Example: a score of -2 with
                ' postT of 20 becomes -1; a score of 0 or more, or postT of 25 or more, is applied
                ' as is.
                If sumrec < 0 And postT < 25 Then sumrec = sumrec + 1
                CoachList.Item(adTeam.GetCoachID(1)).FireRating = CoachList.Item(adTeam.GetCoachID(1)).FireRating + sumrec
                ' If no goal slot holds a code of 4 or less, a team that still played a
                ' TournamentNumber 90 game earns extra FireRating: ratings under 3 jump to 5,
                ' others gain 3. A slot holding 0 also counts as 4 or less and so blocks this
                ' bonus.
                newgoal = False
                For i = 1 To 5
                    If adTeam.GetTeamGoals(i) <= 4 Then newgoal = True
                Next i
                If newgoal = False Then
                    newgoal = False
                    For i = 122 To 125
                        For z = 1 To ScheduleList(i).Count
                            If (ScheduleList(i).Item(z).Home = adTeam.TeamID Or ScheduleList(i).Item(z).Visitor = adTeam.TeamID) And ScheduleList(i).Item(z).TournamentNumber = 90 Then
                                newgoal = True
                            End If
                        Next z
                    Next i
                    If newgoal = True Then
                        If CoachList.Item(adTeam.GetCoachID(1)).FireRating < 3 Then
                            CoachList.Item(adTeam.GetCoachID(1)).FireRating = 5
                        Else
                            CoachList.Item(adTeam.GetCoachID(1)).FireRating = CoachList.Item(adTeam.GetCoachID(1)).FireRating + 3
                        End If
                    End If
                End If
                ' FireRating gets only an upper bound of 100 at this point.
                If CoachList.Item(adTeam.GetCoachID(1)).FireRating > 100 Then CoachList.Item(adTeam.GetCoachID(1)).FireRating = 100
            End If

        Next x
        ' SetGoals is called only after every team's current goals have been reviewed above.
        SetGoals()

        '- Next year is last year of contract due to deduction
        For i = 1 To TeamList.Count
            ' Seventh pass, per team: every filled staff slot's contract counts down a year and
            ' this year's ContractPerYear is added to CareerEarnings, before the firing, extension
            ' and release checks read ContractYears.
            For y = 1 To 4
                If TeamList.Item(i).GetCoachID(y) > 0 Then
                    CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractYears = CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractYears - 1
                    CoachList.Item(TeamList.Item(i).GetCoachID(y)).CareerEarnings = CoachList.Item(TeamList.Item(i).GetCoachID(y)).CareerEarnings + CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractPerYear
                End If
            Next y
            ' postT is read after the final rescale, so the 25 cutoff below works on the 75 and 15
            ' scales plus bonus.
            postT = TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige
            If TeamList.Item(i).GetCoachID(1) > 0 Then
                ' JobPressure picks the firing threshold z: 0 gives 2, 1 gives 4 and 2 gives 7.
                If League.JobPressure = 0 Then
                    z = 2
                ElseIf League.JobPressure = 1 Then
                    z = 4
                ElseIf League.JobPressure = 2 Then
                    z = 7
                End If
                ' With League.NoFire on, a human head coach's threshold becomes -1000, far below
                ' the ratings this method produces, so the firing branch is skipped and the
                ' extension branch is tried instead.
                If CoachList.Item(TeamList.Item(i).GetCoachID(1)).IsHuman = True And League.NoFire = True Then
                    z = -1000
                End If
                ' A head coach becomes eligible at FireRating <= z, or <= z - 2 when postT is
                ' under 25, so weaker programs are more lenient. A roll then decides: at exactly z
                ' the coach is fired on hn >= 80, at z - 1 on 62, z - 2 on 44, z - 3 on 26, z - 4
                ' on 10, and lower always. Example: z = 4 and rating 2 is z - 2, fired when hn is
                ' 44 or more.
                If (postT >= 25 And CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating <= z) Or (postT < 25 And CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating <= z - 2) Then
                    hn = RandomRange(1, 100)
                    ' Supported is reused here as the firing decision.
                    Supported = False
                    If CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating = z Then
                        If hn >= 80 Then Supported = True
                    ElseIf CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating = z - 1 Then
                        If hn >= 62 Then Supported = True
                    ElseIf CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating = z - 2 Then
                        If hn >= 44 Then Supported = True
                    ElseIf CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating = z - 3 Then
                        If hn >= 26 Then Supported = True
                    ElseIf CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating = z - 4 Then
                        If hn >= 10 Then Supported = True
                    Else
                        Supported = True
                    End If

                    If Supported = True Then 'coach fired

                        'New code for news story
                        EmailParameters = New List(Of insertParameterSQLite)
                        ' The firing is first recorded as a MediaNews story in g_gameDB with
                        ' StoryType 6 and RefID the coach's CoachID; the coach's name and school
                        ' are read while the coach is still attached to the team.
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@Day",
                                            .value = League.GameDate + 1})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@StoryType",
                                            .value = 6})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@Title",
                                            .value = CoachList.Item(TeamList.Item(i).GetCoachID(1)).GetFirstName _
                                                     & " " & CoachList.Item(TeamList.Item(i).GetCoachID(1)).GetLastName _
                                                     & " - HC - " & TeamList.Item(i).GetSchoolName})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@Story",
                                            .value = CoachList.Item(TeamList.Item(i).GetCoachID(1)).GetFirstName _
                                                     & " " & CoachList.Item(TeamList.Item(i).GetCoachID(1)).GetLastName _
                                                     & " has been fired as head coach of " & TeamList.Item(i).GetSchoolName})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@RefID",
                                            .value = CoachList.Item(TeamList.Item(i).GetCoachID(1)).CoachID})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@MainTeam",
                                            .value = TeamList.Item(i).TeamID})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@Conf",
                                            .value = TeamList.Item(i).ConferenceID})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@Conf2",
                                            .value = TeamList.Item(i).ConferenceID})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@StoryValue",
                                            .value = 50})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@PersonType",
                                            .value = "C"})
                        query = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, Conf, " _
                                & "Conf2, StoryValue, PersonType) VALUES (@Day, @StoryType, @Title, @Story, @RefID, " _
                                & "@MainTeam, @Conf, @Conf2, @StoryValue, @PersonType)"
                        g_gameDB.preparedInsert(query, EmailParameters, Nothing)

                        ' The coach's own TeamID, ContractYears and FireRating go to 0 while the
                        ' team slot still points at them, so the email below can still reach the
                        ' coach through GetCoachID(1). Because TeamID is already 0, the email's
                        ' @TeamID parameter stores 0.
                        CoachList.Item(TeamList.Item(i).GetCoachID(1)).TeamID = 0
                        CoachList.Item(TeamList.Item(i).GetCoachID(1)).ContractYears = 0
                        CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating = 0

                        If CoachList.Item(TeamList.Item(i).GetCoachID(1)).IsHuman Then
                            detString = "Coach - I'm sorry to have to do this but the board feels that it is time for our school to go in another direction so I regret to inform you that as of today you are no longer our head basketball coach. Good luck to you and I'm sure you will be able to find another job." & "<br><br><br>" & "Athletic Director" & "<br>" & TeamList.Item(i).GetSchoolName
                            EmailParameters = New List(Of insertParameterSQLite)
                            EmailParameters.Add(New insertParameterSQLite With {
                                .name = "@From", .value = "Athletic Director"})
                            EmailParameters.Add(New insertParameterSQLite With {
                                                .name = "@Subject",
                                                .value = "Removal as Head Basketball Coach"})
                            EmailParameters.Add(New insertParameterSQLite With {
                                                .name = "@Message",
                                                .value = detString})
                            EmailParameters.Add(New insertParameterSQLite With {
                                                .name = "@Day",
                                                .value = 344})
                            EmailParameters.Add(New insertParameterSQLite With {
                                .name = "@CoachID",
                                .value = CoachList.Item(TeamList.Item(i).GetCoachID(1)).CoachID})
                            EmailParameters.Add(New insertParameterSQLite With {
                                .name = "@ActionNeeded",
                                .value = 0})
                            EmailParameters.Add(New insertParameterSQLite With {
                                .name = "@ActionTaken",
                                .value = 0})
                            EmailParameters.Add(New insertParameterSQLite With {
                                .name = "@Read",
                                .value = 0})
                            EmailParameters.Add(New insertParameterSQLite With {
                                .name = "@Player",
                                .value = 0})
                            EmailParameters.Add(New insertParameterSQLite With {
                                .name = "@TeamID",
                                .value = CoachList.Item(TeamList.Item(i).GetCoachID(1)).TeamID})
                            EmailParameters.Add(New insertParameterSQLite With {
                                .name = "@Type",
                                .value = "headcoachfired"})
                            query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                            g_ownerDB(CoachList.Item(TeamList.Item(i).GetCoachID(1)).CoachID).preparedInsert(query, EmailParameters, Nothing)

                            ' When the fired coach is the one currently loaded, the email sound
                            ' plays and League.TeamLoaded is set to -1.
                            If CoachList.Item(TeamList.Item(i).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                modAudio.PlayNonLoopSound("app\sound\email.wav")
                                League.TeamLoaded = -1
                            End If
                        End If
                        ' The head coach slot is cleared only after all messages are written;
                        ' HumanOwned is then rebuilt from slots 2 to 4 and stays true only if a
                        ' human still holds one of them.
                        TeamList.Item(i).SetCoachID(0, 1)
                        TeamList.Item(i).HumanOwned = False
                        For y = 2 To 4
                            If TeamList.Item(i).GetCoachID(y) > 0 Then
                                If CoachList.Item(TeamList.Item(i).GetCoachID(y)).IsHuman = True Then
                                    TeamList.Item(i).HumanOwned = True
                                End If
                            End If
                        Next y
                    End If
                ElseIf CoachList.Item(TeamList.Item(i).GetCoachID(1)).ContractYears <= 1 Then 'time for a contract extension
                    ' Extension path for a head coach who was not fired and has at most one
                    ' contract year left after the decrement. x is the number of staff slots
                    ' extended: only the head coach when human, all four slots for a computer head
                    ' coach.
                    newgoal = False
                    If CoachList.Item(TeamList.Item(i).GetCoachID(1)).IsHuman = True Then
                        x = 1
                    Else
                        x = 4
                    End If
                    ' Length and raise follow the head coach's FireRating: exactly 6 gives 2 years
                    ' at +3 percent; any other rating up to 8, including those below 6, gives 3
                    ' years; up to 10 gives 4, up to 12 gives 5, and above 12 gives 6, each at +5
                    ' percent. Salary is rounded down to a thousand: 250000 * 1.05 = 262500,
                    ' divided by 1000 is 262.5, Int gives 262, so 262000.
                    If CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating = 6 Then
                        For y = 1 To x
                            If TeamList.Item(i).GetCoachID(y) > 0 Then
                                CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractYears = 2
                                CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractPerYear = Int((CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractPerYear * 1.03) / 1000) * 1000
                            End If
                        Next y
                    ElseIf CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating <= 8 Then
                        For y = 1 To x
                            If TeamList.Item(i).GetCoachID(y) > 0 Then
                                CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractYears = 3
                                CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractPerYear = Int((CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractPerYear * 1.05) / 1000) * 1000
                            End If
                        Next y
                    ElseIf CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating <= 10 Then
                        For y = 1 To x
                            If TeamList.Item(i).GetCoachID(y) > 0 Then
                                CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractYears = 4
                                CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractPerYear = Int((CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractPerYear * 1.05) / 1000) * 1000
                            End If
                        Next y
                    ElseIf CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating <= 12 Then
                        For y = 1 To x
                            If TeamList.Item(i).GetCoachID(y) > 0 Then
                                CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractYears = 5
                                CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractPerYear = Int((CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractPerYear * 1.05) / 1000) * 1000
                            End If
                        Next y
                    ElseIf CoachList.Item(TeamList.Item(i).GetCoachID(1)).FireRating > 12 Then
                        For y = 1 To x
                            If TeamList.Item(i).GetCoachID(y) > 0 Then
                                CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractYears = 6
                                CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractPerYear = Int((CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractPerYear * 1.05) / 1000) * 1000
                            End If
                        Next y
                    End If
                    ' Extension emails go out only when the head coach is human and League.NoFire
                    ' is on; each human on the staff then gets one, and the head coach's text also
                    ' mentions extending the assistants.
                    If CoachList.Item(TeamList.Item(i).GetCoachID(1)).IsHuman = True And League.NoFire = True Then
                        newgoal = True
                    End If
                    If newgoal = True Then
                        For y = 1 To 4
                            If TeamList.Item(i).GetCoachID(y) > 0 Then
                                If CoachList.Item(TeamList.Item(i).GetCoachID(y)).IsHuman = True Then
                                    If y = 1 Then
                                        detString = "Coach - the board and I have reviewed your performance to date as coach here and we've decided to offer you an extension and feel you should extend your assistants as well. Congratulations and keep up the good work." & "<br><br><br>" & "Athletic Director" & "<br>" & TeamList.Item(i).GetSchoolName
                                    Else
                                        detString = "Coach - the board and I have reviewed your performance to date as coach here and we've decided to offer you an extension. Congratulations and keep up the good work." & "<br><br><br>" & "Athletic Director" & "<br>" & TeamList.Item(i).GetSchoolName
                                    End If
                                    EmailParameters = New List(Of insertParameterSQLite)
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@From", .value = "Athletic Director"})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                                        .name = "@Subject",
                                                        .value = "Contract Extension"})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                                        .name = "@Message",
                                                        .value = detString})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                                        .name = "@Day",
                                                        .value = 344})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@CoachID",
                                        .value = CoachList.Item(TeamList.Item(i).GetCoachID(y)).CoachID})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@ActionNeeded",
                                        .value = 0})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@ActionTaken",
                                        .value = 0})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@Read",
                                        .value = 0})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@Player",
                                        .value = 0})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@TeamID",
                                        .value = CoachList.Item(TeamList.Item(i).GetCoachID(y)).TeamID})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@Type",
                                        .value = "coachextension"})
                                    query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                    ' Each message is stored in the g_ownerDB entry of the
                                    ' receiving staff member's CoachID, and the sound plays only
                                    ' when that coach is the one loaded.
                                    g_ownerDB(CoachList.Item(TeamList.Item(i).GetCoachID(y)).CoachID).preparedInsert(query, EmailParameters, Nothing)
                                    If CoachList.Item(TeamList.Item(i).GetCoachID(y)).CoachID = League.CoachLoaded Then
                                        modAudio.PlayNonLoopSound("app\sound\email.wav")
                                    End If
                                End If
                            End If
                        Next y
                    End If
                End If
            End If
            ' Any staff member whose ContractYears has reached 0 or less is released: their TeamID
            ' becomes 0, the slot is cleared, and HumanOwned is dropped if the released coach was
            ' human. A head coach fired above already has ContractYears 0 but their slot was
            ' cleared, so this loop skips them.
            For y = 1 To 4
                If TeamList.Item(i).GetCoachID(y) > 0 Then
                    If CoachList.Item(TeamList.Item(i).GetCoachID(y)).ContractYears <= 0 Then
                        CoachList.Item(TeamList.Item(i).GetCoachID(y)).TeamID = 0
                        If CoachList.Item(TeamList.Item(i).GetCoachID(y)).IsHuman Then
                            TeamList.Item(i).HumanOwned = False
                        End If
                        TeamList.Item(i).SetCoachID(0, y)
                    End If
                End If
            Next y
            ' HumanOwned is set back to true if any remaining slot holds a human, so releasing one
            ' human does not clear ownership while another human is still on staff.
            For y = 1 To 4
                If TeamList.Item(i).GetCoachID(y) > 0 Then
                    If CoachList.Item(TeamList.Item(i).GetCoachID(y)).IsHuman = True Then
                        TeamList.Item(i).HumanOwned = True
                    End If
                End If
            Next y

        Next i

        '- Random coach retirement
        For i = 1 To CoachList.Count
            ' Eighth pass: computer coaches aged 65 or more may retire. Below age 75, z = 101 -
            ' (75 - age) * 10, otherwise 101, and the coach retires when hn is below z. Example:
            ' age 70 gives z = 51, so hn of 50 or less retires; age 65 gives z = 1.
            If CoachList.Item(i).CoachAge >= 65 And CoachList.Item(i).IsHuman = False Then
                hn = RandomRange(1, 100)
                If CoachList.Item(i).CoachAge < 75 Then
                    z = 101 - ((75 - CoachList.Item(i).CoachAge) * 10)
                Else
                    z = 101
                End If
                If hn < z Then
                    With CoachList.Item(i)

                        ' The career record goes into RetiredCoaches under the coach's current
                        ' UniqueCID; this insert must come before the reset further down, which
                        ' reuses the same CoachList entry for a new coach and overwrites these
                        ' values.
                        EmailParameters = New List(Of insertParameterSQLite)
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@CoachID",
                                            .value = CoachList.Item(i).UniqueCID})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@FirstName",
                                            .value = CoachList.Item(i).GetFirstName})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@LastName",
                                            .value = CoachList.Item(i).GetLastName})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@Mentor",
                                            .value = CoachList.Item(i).Mentor})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@Wins",
                                            .value = CoachList.Item(i).CoachWins})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@Losses",
                                            .value = CoachList.Item(i).CoachLosses})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@ConfChamps",
                                            .value = CoachList.Item(i).ConfChamps})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@MainAppear",
                                            .value = CoachList.Item(i).MainTournAppear})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@MainChamps",
                                            .value = CoachList.Item(i).Championships})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@Sweet16s",
                                            .value = CoachList.Item(i).Sweet16s})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@Final4s",
                                            .value = CoachList.Item(i).Final4s})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@SecondAppear",
                                            .value = CoachList.Item(i).SecondTournAppear})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@SecondChamps",
                                            .value = CoachList.Item(i).SecondTournChamps})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@ThirdAppear",
                                            .value = CoachList.Item(i).ThirdTournAppear})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@ThirdChamps",
                                            .value = CoachList.Item(i).ThirdTournChamps})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@FourthAppear",
                                            .value = CoachList.Item(i).FourthTournAppear})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@FourthChamps",
                                            .value = CoachList.Item(i).FourthTournChamps})
                        EmailParameters.Add(New insertParameterSQLite With {
                                            .name = "@TwentyWins",
                                            .value = CoachList.Item(i).TwentyWinSeasons})
                        query = "INSERT INTO RetiredCoaches (CoachID, FirstName, LastName, Mentor, Wins, Losses, " _
                                & "ConfChamps, MainAppear, MainChamps, Sweet16s, Final4s, SecondAppear, SecondChamps, " _
                                & "ThirdAppear, ThirdChamps, FourthAppear, FourthChamps ,TwentyWins) VALUES (@CoachID, " _
                                & "@FirstName, @LastName, @Mentor, @Wins, @Losses, @ConfChamps, @MainAppear, " _
                                & "@MainChamps, @Sweet16s, @Final4s, @SecondAppear, @SecondChamps, @ThirdAppear, " _
                                & "@ThirdChamps, @FourthAppear, @FourthChamps, @TwentyWins)"
                        g_gameDB.preparedInsert(query, EmailParameters, Nothing)

                        ' The team link is read before .TeamID is cleared by the reset. Every
                        ' staff slot on that team holding this CoachID is emptied.
                        If .TeamID > 0 Then
                            For y = 1 To 4
                                If TeamList.Item(.TeamID).GetCoachID(y) = .CoachID Then
                                    TeamList.Item(.TeamID).SetCoachID(0, y)
                                End If
                            Next y

                            ' The notice goes only when the team is HumanOwned and its head coach
                            ' is human; it is addressed to that head coach, with the retiring
                            ' coach's name in From. If the retiring coach was the head coach, slot
                            ' 1 was just cleared, so no notice is sent.
                            If TeamList.Item(.TeamID).HumanOwned = True And TeamList.Item(.TeamID).GetCoachID(1) > 0 Then
                                If CoachList.Item(TeamList.Item(.TeamID).GetCoachID(1)).IsHuman = True Then
                                    detString = "Coach - I want to thank you for the opportunity to be a part of your staff but I've decided its time for me to retire. Thanks again and good luck with your career." & "<br><br><br>" & "Assistant Coach" & "<br>" & .GetFirstName & " " & .GetLastName
                                    EmailParameters = New List(Of insertParameterSQLite)
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@From",
                                        .value = CoachList.Item(i).GetFirstName & " " & CoachList.Item(i).GetLastName})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                                        .name = "@Subject",
                                                        .value = "Retirement"})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                                        .name = "@Message",
                                                        .value = detString})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                                        .name = "@Day",
                                                        .value = 344})
                                    ' The recipient is found through the retiring coach's TeamID,
                                    ' which still holds the old team at this point.
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@CoachID",
                                        .value = CoachList.Item(TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1)).CoachID})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@ActionNeeded",
                                        .value = 0})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@ActionTaken",
                                        .value = 0})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@Read",
                                        .value = 0})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@Player",
                                        .value = 0})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@TeamID",
                                        .value = CoachList.Item(TeamList.Item(CoachList.Item(i).TeamID).GetCoachID(1)).TeamID})
                                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@Type",
                                        .value = "coachretire"})
                                    query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, " _
                                            & "ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, " _
                                            & "@Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                    g_ownerDB(CoachList.Item(TeamList.Item(.TeamID).GetCoachID(1)).CoachID).preparedInsert(query, EmailParameters, Nothing)
                                    If CoachList.Item(TeamList.Item(.TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                        modAudio.PlayNonLoopSound("app\sound\email.wav")
                                    End If
                                End If
                            End If
                        End If
                        'now setup a new random coach with a new random name and new skills
                        .Academics = RandomRange(1, 5) 'academic view
                        ' The retiring coach's entry is reused for a fresh computer coach: career
                        ' totals go to 0, tendencies are drawn at random, FireRating starts at 10,
                        ' and TeamID and ContractYears stay 0, so the new coach begins without a
                        ' team. CoachID is left unchanged while UniqueCID is replaced at the end.
                        .AllAmericanPlayers = 0 'number of all americans coached
                        .AllConfPlayers = 0 'number of all conference players coached
                        .AlmaMater = 0 'college that coach played for/the asst coach was 
                        .Ambition = RandomRange(1, 5) 'player devel to red shirt
                        .CareerEarnings = 0
                        .Championships = 0 'number of nat titles won
                        .CoachAge = RandomRange(35, 65) 'coach's age
                        .CoachExperience = 0 'coach's years coaching
                        .CoachLosses = 0 'number of losses
                        .CoachWins = 0 'number of wins
                        .ConfChamps = 0 'number of conference championships won
                        .ConfCOY = 0 'number of conference coach of the years
                        .ContractPerYear = 0 'this years salary
                        .ContractYears = 0 'year remaining on contract
                        .CrashDefReb = RandomRange(2, 9) 'opponent off rebounds
                        .CrashOffReb = RandomRange(2, 9) 'own off rebounds
                        .DefIntensity = RandomRange(1, 10) 'pressure defense
                        .Destiny = RandomRange(1, 200) 'legacy deterioration
                        .DevPoints = 0 'current dev points
                        .Discipline = RandomRange(1, 5) 'fan attendance/gpas
                        .DraftedPlayers = 0 'players drafted
                        .Final4s = 0 'num final 4s
                        .FireRating = 10 'fire rating
                        ' Integrity is weighted over hn: 1 to 2 gives 1, 3 to 7 gives 2, 8 to 70
                        ' gives 3, 71 to 90 gives 4 and the rest give 5, so 3 is by far the most
                        ' common.
                        hn = RandomRange(1, 100)
                        If hn <= 2 Then
                            .Integrity = 1 'recruit cheat resist
                        ElseIf hn <= 7 Then
                            .Integrity = 2
                        ElseIf hn <= 70 Then
                            .Integrity = 3
                        ElseIf hn <= 90 Then
                            .Integrity = 4
                        Else
                            .Integrity = 5
                        End If
                        .IsHuman = False 'is computer or human
                        .Level = 4 'coaching level/ability to move
                        ' MainDef 1 takes hn up to 80 and pairs with ZoneD from 1 to 4; each other
                        ' defence gets ZoneD from 4 to 10.
                        hn = RandomRange(1, 100)
                        If hn <= 80 Then
                            .MainDef = 1 'man to man
                            .ZoneD = RandomRange(1, 4) 'zone disguise
                        ElseIf hn <= 90 Then
                            .MainDef = 2 '1-3-1
                            .ZoneD = RandomRange(4, 10) 'zone disguise
                        ElseIf hn <= 94 Then
                            .MainDef = 3 '2-2-1
                            .ZoneD = RandomRange(4, 10) 'zone disguise
                        ElseIf hn <= 97 Then
                            .MainDef = 4 '2-3
                            .ZoneD = RandomRange(4, 10) 'zone disguise
                        ElseIf hn <= 100 Then
                            .MainDef = 5 'box & 1
                            .ZoneD = RandomRange(4, 10) 'zone disguise
                        End If
                        ' MainPress uses the same 80, 90, 94, 97 and 100 cut points as MainDef.
                        hn = RandomRange(1, 100)
                        If hn <= 80 Then 'main press to play
                            .MainPress = 1 'full court press man
                        ElseIf hn <= 90 Then
                            .MainPress = 2 'full court trap
                        ElseIf hn <= 94 Then
                            .MainPress = 3 'three quarter press man
                        ElseIf hn <= 97 Then
                            .MainPress = 4 'press zone
                        ElseIf hn <= 100 Then
                            .MainPress = 5 'two-two-one zone
                        End If
                        .MainTournAppear = 0 'num appearances
                        .Mentor = 0 'experience that mentors others
                        .NationalCOY = 0 'nat coach of the year won
                        .NationalPOYs = 0 'nat player of the year players coached
                        ' NormalOff is drawn from one of four ranges, then snapped down to a
                        ' multiple of 5 by Int(value / 100 * 20) * 5. Example: 67 gives Int(13.4)
                        ' * 5 = 65.
                        hn = RandomRange(1, 100)
                        If hn <= 80 Then
                            .NormalOff = RandomRange(60, 75)
                        ElseIf hn <= 90 Then
                            .NormalOff = RandomRange(30, 60)
                        ElseIf hn <= 95 Then
                            .NormalOff = RandomRange(70, 100)
                        ElseIf hn <= 100 Then
                            .NormalOff = RandomRange(20, 40)
                        End If
                        .NormalOff = Int(.NormalOff / 100 * 20) * 5
                        ' OffFocus weights: 3 for hn up to 70, 4 and 2 for ten values each, 1 and
                        ' 5 for five values each.
                        hn = RandomRange(1, 100)
                        If hn <= 70 Then
                            .OffFocus = 3
                        ElseIf hn <= 80 Then
                            .OffFocus = 4
                        ElseIf hn <= 90 Then
                            .OffFocus = 2
                        ElseIf hn <= 95 Then
                            .OffFocus = 1
                        Else
                            .OffFocus = 5
                        End If
                        .OffPace = RandomRange(2, 9) 'fast pace vs slow pace
                        .PlayerPref = RandomRange(2, 9) 'high profile player vs high regard for player
                        ' FullCtD is skewed low: 3 covers hn 51 to 80 and is the most likely
                        ' result, while 10 comes only from hn of 1.
                        hn = RandomRange(1, 100)
                        If hn <= 1 Then
                            .FullCtD = 10
                        ElseIf hn <= 3 Then
                            .FullCtD = 9
                        ElseIf hn <= 5 Then
                            .FullCtD = 8
                        ElseIf hn <= 10 Then
                            .FullCtD = 7
                        ElseIf hn <= 15 Then
                            .FullCtD = 6
                        ElseIf hn <= 25 Then
                            .FullCtD = 5
                        ElseIf hn <= 50 Then
                            .FullCtD = 4
                        ElseIf hn <= 80 Then
                            .FullCtD = 3
                        ElseIf hn <= 95 Then
                            .FullCtD = 2
                        Else
                            .FullCtD = 1
                        End If
                        ' The protege list (100 entries) and pipeline list (50 entries) are
                        ' cleared so the new coach carries no links from the retired one.
                        For y = 1 To 100
                            .SetProteges(0, y)
                        Next y
                        For y = 1 To 50
                            .SetPipeline(0, y)
                        Next y
                        .IsProtege = False
                        .RecPoints = 0 'current rec points
                        .SecondTournAppear = 0 'human only
                        .SecondTournChamps = 0 'human only
                        .ThirdTournAppear = 0 'human only
                        .ThirdTournChamps = 0 'human only
                        .FourthTournAppear = 0 'human only
                        .FourthTournChamps = 0 'human only
                        .SetFirstName(GetFirstName(True, "US")) 'first name
                        .SetLastName(GetLastName(True, "US")) 'last name
                        .SetCoachPassword("password") 'password for login on server
                        ' The photo name is a random number from 1 to CoachEnd with ".png"
                        ' appended; CoachStyle is drawn from 1 to ClothesEnd.
                        hn = RandomRange(1, CoachEnd)
                        .SetCoachPhoto(hn & ".png")
                        .CoachStyle = RandomRange(1, ClothesEnd)
                        .Rotation = RandomRange(2, 9) 'who is preferred to rotate on/off
                        .ScoutPoints = 0 'current scouting points position
                        .Sweet16s = 0 'number sweet 16s history
                        .TeamID = 0 'what team their coaching
                        ' Temper is weighted toward the middle: 5 and 6 cover hn 21 to 60, while
                        ' 10 and 1 are the rarest.
                        hn = RandomRange(1, 100)
                        If hn <= 1 Then 'temper where lost control
                            .Temper = 10
                        ElseIf hn <= 4 Then
                            .Temper = 9
                        ElseIf hn <= 10 Then
                            .Temper = 8
                        ElseIf hn <= 20 Then
                            .Temper = 7
                        ElseIf hn <= 40 Then
                            .Temper = 6
                        ElseIf hn <= 60 Then
                            .Temper = 5
                        ElseIf hn <= 75 Then
                            .Temper = 4
                        ElseIf hn <= 85 Then
                            .Temper = 3
                        ElseIf hn <= 95 Then
                            .Temper = 2
                        Else
                            .Temper = 1
                        End If
                        ' TransOff is the remainder of NormalOff, so the two always sum to 100; in
                        ' the 65 example TransOff is 35.
                        .TransOff = 100 - .NormalOff
                        .TwentyWinSeasons = 0 'number twentiy win seasons

                        ' Each level-1 skill is a random 11 to 50 percent of the same skill's
                        ' level-2 value, then raised to at least 20. Example: GetDefSkill(2) of 80
                        ' with hn 30 gives Int(24) = 24; with hn 20 it gives 16, which the floor
                        ' raises to 20.
                        hn = RandomRange(11, 50) ' percent of original total talent for random coach
                        .SetDefSkill(Int(.GetDefSkill(2) * (hn / 100)), 1)
                        hn = RandomRange(11, 50) ' percent of original total talent for random coach
                        .SetDevPlayer(Int(.GetDevPlayer(2) * (hn / 100)), 1)
                        hn = RandomRange(11, 50) ' percent of original total talent for random coach
                        .SetOffSkill(Int(.GetOffSkill(2) * (hn / 100)), 1)
                        hn = RandomRange(11, 50) ' percent of original total talent for random coach
                        .SetRecruiting(Int(.GetRecruiting(2) * (hn / 100)), 1)
                        hn = RandomRange(11, 50) ' percent of original total talent for random coach
                        .SetScouting(Int(.GetScouting(2) * (hn / 100)), 1)

                        If .GetDefSkill(1) < 20 Then .SetDefSkill(20, 1)
                        If .GetDevPlayer(1) < 20 Then .SetDevPlayer(20, 1)
                        If .GetOffSkill(1) < 20 Then .SetOffSkill(20, 1)
                        If .GetRecruiting(1) < 20 Then .SetRecruiting(20, 1)
                        If .GetScouting(1) < 20 Then .SetScouting(20, 1)

                        ' Reputation follows the skill total: CurrentRep = Int(sum / 500 * 20),
                        ' the same formula as in the tier pass, and HistoricalRep comes from the
                        ' bands below. Example: a total of 250 gives CurrentRep 10 and
                        ' HistoricalRep 29.
                        sumrec = .GetOffSkill(1) + .GetDefSkill(1) + .GetRecruiting(1) + .GetScouting(1) + .GetDevPlayer(1)
                        .CurrentRep = Int(sumrec / 500 * 20)
                        If sumrec <= 150 Then
                            .HistoricalRep = 4
                        ElseIf sumrec <= 200 Then
                            .HistoricalRep = 12
                        ElseIf sumrec <= 275 Then
                            .HistoricalRep = 29
                        ElseIf sumrec <= 325 Then
                            .HistoricalRep = 37
                        ElseIf sumrec <= 375 Then
                            .HistoricalRep = 50
                        ElseIf sumrec <= 425 Then
                            .HistoricalRep = 63
                        Else
                            .HistoricalRep = 70
                        End If
                        ' The new coach takes League.TotalCIDs + 1 as UniqueCID and the counter is
                        ' advanced, while the RetiredCoaches row keeps the old id.
                        .UniqueCID = League.TotalCIDs + 1
                        League.TotalCIDs = League.TotalCIDs + 1
                    End With
                End If
            ElseIf CoachList.Item(i).IsHuman = True And CoachList.Item(i).GetProteges(1) > 0 Then
                ' Human coaches whose first protege slot is filled may be offered lineage
                ' retirement. The scan reads GetProteges in order and stops at the first 0 by
                ' setting y to 100; each id is matched against UniqueCID across CoachList, and
                ' setting j to Count ends the inner search at the first match. The offer is made
                ' if any matched coach has IsProtege set.
                Supported = False
                For y = 1 To 100
                    If CoachList.Item(i).GetProteges(y) > 0 Then
                        For j = 1 To CoachList.Count
                            If CoachList.Item(j).UniqueCID = CoachList.Item(i).GetProteges(y) Then
                                If CoachList.Item(j).IsProtege = True Then 'Can retire now and promote protege
                                    Supported = True
                                End If
                                j = CoachList.Count
                            End If
                        Next j
                    Else
                        y = 100
                    End If
                Next y
                ' Unlike every other message in this method, the offer is stored with ActionNeeded
                ' 1 and type "lineageoption", in the g_ownerDB entry for the coach's own CoachID.
                If Supported = True Then 'Give him the option to retire
                    detString = "Coach - you have the option of retiring now and taking over as one of your lineage coaches. If you wish to retire and promote a lineage coach to the head coaching position click <b>retire</b> otherwise you can click <b>continue</b> to continue as head coach."

                    EmailParameters = New List(Of insertParameterSQLite)
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@From",
                        .value = "DDS:CB 2024 Developer"})
                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@Subject",
                                        .value = "Lineage Option"})
                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@Message",
                                        .value = detString})
                    EmailParameters.Add(New insertParameterSQLite With {
                                        .name = "@Day",
                                        .value = 344})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@CoachID",
                        .value = CoachList.Item(i).CoachID})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@ActionNeeded",
                        .value = 1})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@ActionTaken",
                        .value = 0})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@Read",
                        .value = 0})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@Player",
                        .value = 0})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@TeamID",
                        .value = CoachList.Item(i).TeamID})
                    EmailParameters.Add(New insertParameterSQLite With {
                        .name = "@Type",
                        .value = "lineageoption"})
                    query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, " _
                            & "Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, " _
                            & "@ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(query, EmailParameters, Nothing)
                    If CoachList.Item(i).CoachID = League.CoachLoaded Then
                        modAudio.PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            End If
        Next i
    End Sub
End Class
