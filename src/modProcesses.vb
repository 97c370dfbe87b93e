' Advances the simulated calendar and keeps season-wide standings, working entirely through shared
' globals such as League, TeamList, ConferenceList, ScheduleList and PlayerList rather than
' parameters. AdvanceClick reads League.GameDate and hands the day to a matching offseason,
' transfer, recruiting, camp, practice, board or end-of-season routine. The goal setter reads each
' team's prestige against the top of its conference, and a region routine draws a host city per
' region. The ranking routine recomputes RPI, ranks it and rebuilds two top-25 polls. Each poll's
' current column is copied into its previous column before the new one is written, so the ranking
' routine should run once per poll update.
Option Strict Off
Option Explicit On

Imports QlmLicenseLib
Imports ElectricUI
Imports System.Data.SQLite
Partial Module modProcesses
    'Contains the major function calls for processing the next day (and running the majority of the simulation)

    Function AdvanceClick(ByVal webui As WebUI) As Boolean
        ' Dispatches one calendar day. The If chain is checked in order, so a date listed in an
        ' earlier branch never reaches the general practice branch for days up to 190. The result
        ' is True only when a branch set Advance. A False result means the day was held: for
        ' example, day 1 for a user coach without AutoOffseason, or a day above 190 that is not
        ' listed below, such as 200. A fresh handler object is created for each routine on every
        ' call, though at most one is used.
        Dim cScout As New CRecruitReports
        Dim cRecruitTravel As New CSummerTravel
        Dim cRecruiting As New CRecruiting
        Dim cPractice As New CPractice
        Dim cSummerCamp As New CSummerCamp
        Dim cSchedule As New CSchedule
        Dim cEndSeason As New CEndSeason
        Dim cTransfer As New CTransfers
        Dim Advance As Boolean = False

        ' The user counts as a coach only when a coach is loaded, that coach has a team and its
        ' Level is 1. In that case TeamLoaded is also pointed at the coach's team as a side
        ' effect.
        Dim bUserIsCoach As Boolean
        If (League.CoachLoaded > 0) Then
            If (CoachList(League.CoachLoaded).TeamID > 0) And (CoachList(League.CoachLoaded).Level = 1) Then
                bUserIsCoach = True
                league.TeamLoaded = CoachList(league.CoachLoaded).TeamID
            Else
                bUserIsCoach = False
            End If
        Else
            bUserIsCoach = False
        End If

        If (League.GameDate = 1) Then
            ' Offseason days wait for the user when they coach a team and AutoOffseason is off.
            ' Any other combination advances.
            If Not (bUserIsCoach And Not (League.AutoOffseason)) Then
                Advance = True
                cScout.InitializeReports()
            End If
        ElseIf (League.GameDate = 22 Or league.GameDate = 26 Or league.GameDate = 29 Or League.GameDate = 33 Or League.GameDate = 36 _
            Or league.GameDate = 40 Or league.GameDate = 43 Or league.GameDate = 47 Or league.GameDate = 50 Or league.GameDate = 53) Then
            If Not (bUserIsCoach And Not (League.AutoOffseason)) Then
                Advance = True
                cTransfer.InitializeTransfers()
            End If
        ElseIf (League.GameDate = 56) Then
            If Not (bUserIsCoach And Not (league.AutoOffseason)) Then
                Advance = True
                cRecruitTravel.InitializeTravel()
            End If
        ElseIf (league.GameDate = 57 Or league.GameDate = 78 Or league.GameDate = 92 Or League.GameDate = 99 _
            Or league.GameDate = 106 Or league.GameDate = 113 Or league.GameDate = 120 Or league.GameDate = 127 _
            Or league.GameDate = 134 Or league.GameDate = 148) Then
            ' These recruiting days advance whether or not the user coaches. They pass True to
            ' InitializeRecruiting, while the camp days below pass False.
            Advance = True
            cRecruiting.InitializeRecruiting(True)
        ElseIf (league.GameDate = 70 Or league.GameDate = 77 Or league.GameDate = 91) Then 'camp days
            Advance = True
            cRecruiting.InitializeRecruiting(False)
        ElseIf (league.GameDate = 65 Or league.GameDate = 68 Or league.GameDate = 72 Or league.GameDate = 75 Or league.GameDate = 86 Or league.GameDate = 89) Then
            Advance = True
            cSummerCamp.InitializeCamp()
        ElseIf (league.GameDate = 141) Then
            'summer skip
            If Not ((bUserIsCoach Or UserLoaded = 0) And Not SummerSkip) Then
                ' Day 141 is held when the user coaches or no user is loaded, unless SummerSkip is
                ' set. Otherwise it runs a recruiting day with True.
                Advance = True
                cRecruiting.InitializeRecruiting(True)
            End If
        ElseIf (League.GameDate <= 190) Then
            ' Catch-all for every remaining day up to 190. Day 60 matches none of the lists above
            ' and runs practice, while day 57 never gets here.
            Advance = True
            cPractice.InitializePractice()
        ElseIf (League.GameDate = 316 Or league.GameDate = 339 Or league.GameDate = 344 Or league.GameDate = 351) Then
            'do nothing
        ElseIf (League.GameDate = 358) And (League.IsMPLeague) And (UserLoaded = 0) Then
            ' Day 358 has three outcomes. A multiplayer league with no user loaded runs
            ' MPBoardRun. A single-player league simply advances when the user isn't a coach. A
            ' coaching user advances with BoardActions(2) only under AutoOffseason. A multiplayer
            ' league with a user loaded, or a coach without AutoOffseason, returns False.
            Advance = True
            MPBoardRun()
        ElseIf (League.GameDate = 358) And Not (League.IsMPLeague) And Not (bUserIsCoach) Then
            Advance = True

        ElseIf (League.GameDate = 358) And Not (League.IsMPLeague) And (bUserIsCoach) And (League.AutoOffseason) Then
            Advance = True
            BoardActions(2)
        ElseIf (League.GameDate = 365) Then
            Advance = True
            cEndSeason.InitializeEnd()
        End If

        AdvanceClick = Advance

    End Function

    ''' <summary>
    ''' For each team, clears the five goal slots and refills them in order through NumGoals, each
    ''' block below adding at most one goal. The first five blocks can use every slot, and the last
    ''' two run only while a slot is free. SetTeamGoals takes the goal code first and the slot
    ''' second.
    ''' </summary>
    Sub SetGoals()
        Dim i As Integer
        Dim k As Integer
        ' TmpPrest(1 to 4) holds the four highest current prestige values in the team's
        ' conference, highest first. Element 5 serves only as the swap temporary for the sort.
        Dim TmpPrest(5) As Integer
        Dim NumGoals As Integer
        Dim Temp As Integer
        Dim CurrentPrestHC As Integer
        Dim HistPrest As Integer
        Dim TotalPrest As Integer
        Dim QueryString As String
        For i = 1 To TeamList.Count
            'reset
            NumGoals = 0
            ' Resetting here matters because TmpPrest is reused from team to team, and conferences
            ' with fewer than four members skip the refill below.
            For k = 1 To 5
                TeamList(i).SetTeamGoals(0, k)
                TmpPrest(k) = 0
            Next k

            ' In conferences of fewer than four teams the values stay 0, so the top-two and
            ' top-four tests below match only a team whose current prestige is 0.
            If ConferenceList(TeamList(i).ConferenceID).NumTeams >= 4 Then
                For k = 1 To ConferenceList(TeamList(i).ConferenceID).NumTeams
                    Temp = 4
                    ' The slots are kept in descending order, so slot 4 is the smallest. A member
                    ' above it replaces it, and setting Temp to 1 ends the loop after that one
                    ' replacement. A member not above slot 4 is above no other slot either, so
                    ' nothing changes.
                    Do
                        If TeamList(ConferenceList(TeamList(i).ConferenceID).GetTeams(k)).CurrentPrestige > TmpPrest(Temp) Then
                            TmpPrest(Temp) = TeamList(ConferenceList(TeamList(i).ConferenceID).GetTeams(k)).CurrentPrestige
                            Temp = 1
                        End If
                        Temp = Temp - 1
                    Loop Until Temp < 1
                    'sort
                    For Temp = 1 To 3
                        ' Exchange sort of slots 1 to 4 into descending order after each
                        ' insertion. CurrentPrestHC is only the inner counter here and is
                        ' overwritten with the team's own prestige right after the conference
                        ' scan. Example: members with prestige 9, 14, 3, 11, 6 leave 14, 11, 9, 6.
                        For CurrentPrestHC = Temp + 1 To 4
                            If TmpPrest(Temp) < TmpPrest(CurrentPrestHC) Then
                                TmpPrest(5) = TmpPrest(Temp)
                                TmpPrest(Temp) = TmpPrest(CurrentPrestHC)
                                TmpPrest(CurrentPrestHC) = TmpPrest(5)
                            End If
                        Next CurrentPrestHC
                    Next Temp
                Next k
            End If


            CurrentPrestHC = TeamList(i).CurrentPrestige
            HistPrest = TeamList(i).HistoricalPrestige
            TotalPrest = CurrentPrestHC + HistPrest

            ' Normal goals are offered only when no NoTournYearsLeft or NoScholYearsLeft years
            ' remain. Below current 16 and total 85 the tests in effect depend only on the total.
            ' A team at 10 current and 70 historical (total 80) gets goal 3, and one at 4 and 28
            ' (total 32) gets goal 5.
            If TeamList(i).NoTournYearsLeft <= 0 And TeamList(i).NoScholYearsLeft <= 0 Then
                'normal
                If CurrentPrestHC >= 18 Or TotalPrest >= 90 Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(1, NumGoals)
                ElseIf CurrentPrestHC >= 16 Or TotalPrest >= 85 Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(2, NumGoals)
                ElseIf (CurrentPrestHC >= 12 And TotalPrest >= 75) Or TotalPrest >= 75 Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(3, NumGoals)
                ElseIf (CurrentPrestHC >= 7 And TotalPrest >= 50) Or TotalPrest >= 50 Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(4, NumGoals)
                ElseIf (CurrentPrestHC >= 5 And TotalPrest >= 30) Or TotalPrest >= 30 Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(5, NumGoals)
                End If
            End If
            'tourn goal?
            If ConferenceList(TeamList(i).ConferenceID).GetConfAbbrev <> "Ind" Then
                ' Conference goals are skipped for the conference abbreviated "Ind". Matching is
                ' by prestige value, so teams tied with a top value all qualify. The two highest
                ' get goal 6 when the conference holds a tournament and goal 7 when it doesn't.
                ' The top four, or any team with historical prestige of at least 65, get goal 8.
                ' ConferenceID below 32 is the last fallback, for goal 10.
                If (CurrentPrestHC = TmpPrest(1) Or CurrentPrestHC = TmpPrest(2)) And ConferenceList(TeamList(i).ConferenceID).ConfTourn Then
                    'regular season champ goal
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(6, NumGoals)
                ElseIf (CurrentPrestHC = TmpPrest(1) Or CurrentPrestHC = TmpPrest(2)) And Not (ConferenceList(TeamList(i).ConferenceID).ConfTourn) Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(7, NumGoals)
                ElseIf CurrentPrestHC = TmpPrest(1) Or CurrentPrestHC = TmpPrest(2) Or CurrentPrestHC = TmpPrest(3) Or CurrentPrestHC = TmpPrest(4) Or HistPrest >= 65 Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(8, NumGoals)
                ElseIf CurrentPrestHC >= 5 Or (CurrentPrestHC >= 3 And HistPrest >= 35) Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(9, NumGoals)
                ElseIf TeamList(i).ConferenceID < 32 Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(10, NumGoals)
                End If
            End If

            'Final Four
            If CurrentPrestHC >= 12 Then
                ' Exactly one of goals 11 to 14 can be added here. The last branch's NumGoals = 0
                ' test gives goal 14 to a team with no goal so far, so every team leaves with at
                ' least one goal.
                NumGoals = NumGoals + 1
                TeamList(i).SetTeamGoals(11, NumGoals)
                'regional goal
            ElseIf CurrentPrestHC >= 7 Then
                NumGoals = NumGoals + 1
                TeamList(i).SetTeamGoals(12, NumGoals)
            ElseIf (CurrentPrestHC >= 3 And HistPrest >= 20) Then
                NumGoals = NumGoals + 1
                TeamList(i).SetTeamGoals(13, NumGoals)
            ElseIf (CurrentPrestHC >= 1 And HistPrest >= 10) Or NumGoals = 0 Then
                NumGoals = NumGoals + 1
                TeamList(i).SetTeamGoals(14, NumGoals)
            End If
            'ACADEMIC
            If TeamList(i).Academics >= 10 Then
                NumGoals = NumGoals + 1
                TeamList(i).SetTeamGoals(15, NumGoals)
            End If
            'Academic from Acad Standpoint
            If TotalPrest >= 30 And TotalPrest < 80 Then
                ' Every team with a total of at least 30 gets exactly one of goals 16 or 17, split
                ' at a total of 80.
                NumGoals = NumGoals + 1
                TeamList(i).SetTeamGoals(16, NumGoals)
            ElseIf TotalPrest >= 80 Then
                NumGoals = NumGoals + 1
                TeamList(i).SetTeamGoals(17, NumGoals)
            End If
            'Academic Top Alumni
            If NumGoals < 5 And TeamList(i).NoScholYearsLeft <= 0 Then
                ' A team that already filled all five slots gets neither 18/19 nor 20/21. For
                ' example, current 18 and total 90 with no penalties, a top-two conference spot,
                ' academics of 10 and goal 17 uses all five.
                If TotalPrest >= 85 Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(18, NumGoals)
                ElseIf TotalPrest >= 70 Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(19, NumGoals)
                End If
            End If
            'Academic low ranked teams
            If NumGoals < 5 Then
                ' Checked after the alumni block, so a team that reached five goals there gets no
                ' goal 20 or 21.
                If CurrentPrestHC >= 14 And HistPrest >= 60 Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(20, NumGoals)
                ElseIf CurrentPrestHC >= 12 And HistPrest >= 50 Then
                    NumGoals = NumGoals + 1
                    TeamList(i).SetTeamGoals(21, NumGoals)
                End If
            End If

        Next i

    End Sub

    ''' <summary>
    ''' Picks one of ten fixed cities for region 1 to 4 from a RandomRange(1, 10) draw. The city is
    ''' stored through League.SetRegions with the region number. A region number outside 1 to 4
    ''' stores the single-space default.
    ''' </summary>
    Sub ChooseRegion(ByVal iRegion As Integer)
        Dim sTemp As String
        Dim iPick As Integer
        sTemp = " "
        iPick = RandomRange(1, 10)

        If (iRegion = 1) Then
            If (iPick = 1) Then
                sTemp = "Charlotte"
            ElseIf (iPick = 2) Then
                sTemp = "Washington D.C."
            ElseIf (iPick = 3) Then
                sTemp = "East Rutherford"
            ElseIf (iPick = 4) Then
                sTemp = "Philadelphia"
            ElseIf (iPick = 5) Then
                sTemp = "Syracuse"
            ElseIf (iPick = 6) Then
                sTemp = "Greensboro"
            ElseIf (iPick = 7) Then
                sTemp = "Buffalo"
            ElseIf (iPick = 8) Then
                sTemp = "Raleigh"
            ElseIf (iPick = 9) Then
                sTemp = "Pittsburgh"
            ElseIf (iPick = 10) Then
                sTemp = "Boston"
            End If
        ElseIf (iRegion = 2) Then
            If (iPick = 1) Then
                sTemp = "St. Louis"
            ElseIf (iPick = 2) Then
                sTemp = "Indianapolis"
            ElseIf (iPick = 3) Then
                sTemp = "Detroit"
            ElseIf (iPick = 4) Then
                sTemp = "Minneapolis"
            ElseIf (iPick = 5) Then
                sTemp = "Milwaukee"
            ElseIf (iPick = 6) Then
                sTemp = "Chicago"
            ElseIf (iPick = 7) Then
                sTemp = "Cleveland"
            ElseIf (iPick = 8) Then
                sTemp = "Kansas City"
            ElseIf (iPick = 9) Then
                sTemp = "Lexington"
            ElseIf (iPick = 10) Then
                sTemp = "Columbus"
            End If
        ElseIf (iRegion = 3) Then
            If (iPick = 1) Then
                sTemp = "San Antonio"
            ElseIf (iPick = 2) Then
                sTemp = "Atlanta"
            ElseIf (iPick = 3) Then
                sTemp = "Houston"
            ElseIf (iPick = 4) Then
                sTemp = "Austin"
            ElseIf (iPick = 5) Then
                sTemp = "Nashville"
            ElseIf (iPick = 6) Then
                sTemp = "Orlando"
            ElseIf (iPick = 7) Then
                sTemp = "Oklahoma City"
            ElseIf (iPick = 8) Then
                sTemp = "Dallas"
            ElseIf (iPick = 9) Then
                sTemp = "New Orleans"
            ElseIf (iPick = 10) Then
                sTemp = "Tampa"
            End If
        ElseIf (iRegion = 4) Then
            If (iPick = 1) Then
                sTemp = "San Jose"
            ElseIf (iPick = 2) Then
                sTemp = "Phoenix"
            ElseIf (iPick = 3) Then
                sTemp = "Oakland"
            ElseIf (iPick = 4) Then
                sTemp = "Albuquerque"
            ElseIf (iPick = 5) Then
                sTemp = "Spokane"
            ElseIf (iPick = 6) Then
                sTemp = "Seattle"
            ElseIf (iPick = 7) Then
                sTemp = "Denver"
            ElseIf (iPick = 8) Then
                sTemp = "Boise"
            ElseIf (iPick = 9) Then
                sTemp = "Salt Lake City"
            ElseIf (iPick = 10) Then
                sTemp = "Anaheim"
            End If
        End If
        League.SetRegions(sTemp, iRegion)
    End Sub

    ''' <summary>
    ''' The local arrays run from 0 to 363 and are indexed by team number from 1, so they hold at
    ''' most 363 teams. Being locals, they start at zero on each call, which the depth totals below
    ''' rely on.
    ''' </summary>
    Sub UpdateRankings()
        'handle rpi calc first
        Dim iRPINumOpps(363) As Integer
        ' Element (a, b) of these pair arrays is team a's view of opponent b: whether they met,
        ' and the opponent's accumulated wins and losses.
        Dim bHasOppBeenPlayed(363, 363) As Boolean
        Dim iOppWins(363, 363) As Integer
        Dim iOppLosses(363, 363) As Integer
        Dim dOppWinPct(363) As Double
        Dim dOwnRecord(363) As Double
        Dim dOppOppWinPct(363) As Double

        'for polls
        Dim i As Integer
        Dim t As Integer
        Dim k As Integer
        Dim iSortIndex(363) As Integer
        Dim dSortValue(363) As Double
        Dim iDepthChc(363) As Integer
        Dim iHighestDepth As Integer
        Dim iHighestWins As Integer
        Dim iHighestRPI As Double
        Dim iRPIWeight As Integer
        Dim iWinsWeight As Integer
        Dim iDepthHC As Integer
        Dim iRankHC As Integer
        Dim dValuetemp As Double
        Dim iTeamtemp As Integer
        Dim iPrestHC As Integer
        Dim iHalf As Integer
        Dim iPollHC As Integer
        Dim dTmpRPI As Double
        Dim QueryRankString As String
        ' Before day 197 the stored RPI values are kept and only re-ranked and used in the polls.
        If League.GameDate >= 197 Then
            'calc rpi when necessary
            For t = 1 To TeamList.Count
                For k = 1 To TeamList.Count
                    bHasOppBeenPlayed(t, k) = False
                    iOppWins(t, k) = 0
                    iOppLosses(t, k) = 0
                Next k
                iRPINumOpps(t) = 0
                dOppWinPct(t) = 0
                dOwnRecord(t) = 0
                dOppOppWinPct(t) = 0
            Next t
            ' Scans schedule days 1 to 142 and treats a game as played when HomeScore is above 0.
            ' For each played game, each side adds the opponent's full season wins and losses to
            ' its tally, and each distinct opponent is counted once in iRPINumOpps. An opponent
            ' met twice adds its record twice.
            For t = 1 To 142
                For i = 1 To ScheduleList(t).Count
                    If ScheduleList(t).Item(i).HomeScore > 0 Then
                        'if first time opp has been played, incr #opps and set bHasOppBeenPlayed = true
                        If bHasOppBeenPlayed(ScheduleList(t).Item(i).Home, ScheduleList(t).Item(i).Visitor) = False Then
                            bHasOppBeenPlayed(ScheduleList(t).Item(i).Home, ScheduleList(t).Item(i).Visitor) = True
                            iRPINumOpps(ScheduleList(t).Item(i).Home) = iRPINumOpps(ScheduleList(t).Item(i).Home) + 1
                        End If
                        iOppWins(ScheduleList(t).Item(i).Home, ScheduleList(t).Item(i).Visitor) = iOppWins(ScheduleList(t).Item(i).Home, ScheduleList(t).Item(i).Visitor) + _
                            TeamList(ScheduleList(t).Item(i).Visitor).Wins
                        iOppLosses(ScheduleList(t).Item(i).Home, ScheduleList(t).Item(i).Visitor) = iOppLosses(ScheduleList(t).Item(i).Home, ScheduleList(t).Item(i).Visitor) + _
                            TeamList(ScheduleList(t).Item(i).Visitor).Losses
                        If bHasOppBeenPlayed(ScheduleList(t).Item(i).Visitor, ScheduleList(t).Item(i).Home) = False Then
                            bHasOppBeenPlayed(ScheduleList(t).Item(i).Visitor, ScheduleList(t).Item(i).Home) = True
                            iRPINumOpps(ScheduleList(t).Item(i).Visitor) = iRPINumOpps(ScheduleList(t).Item(i).Visitor) + 1
                        End If
                        iOppWins(ScheduleList(t).Item(i).Visitor, ScheduleList(t).Item(i).Home) = iOppWins(ScheduleList(t).Item(i).Visitor, ScheduleList(t).Item(i).Home) + _
                            TeamList(ScheduleList(t).Item(i).Home).Wins
                        iOppLosses(ScheduleList(t).Item(i).Visitor, ScheduleList(t).Item(i).Home) = iOppLosses(ScheduleList(t).Item(i).Visitor, ScheduleList(t).Item(i).Home) + _
                            TeamList(ScheduleList(t).Item(i).Home).Losses
                        ' Removes this game from each side's view of the other's record. A visitor
                        ' at 10-5 that lost here counts as 10-4 for the home team, and the home
                        ' team's win is taken off the visitor's view of it.
                        If (ScheduleList(t).Item(i).HomeScore > ScheduleList(t).Item(i).VisitorScore) Then
                            iOppLosses(ScheduleList(t).Item(i).Home, ScheduleList(t).Item(i).Visitor) = iOppLosses(ScheduleList(t).Item(i).Home, ScheduleList(t).Item(i).Visitor) - 1
                            iOppWins(ScheduleList(t).Item(i).Visitor, ScheduleList(t).Item(i).Home) = iOppWins(ScheduleList(t).Item(i).Visitor, ScheduleList(t).Item(i).Home) - 1
                        Else
                            iOppWins(ScheduleList(t).Item(i).Home, ScheduleList(t).Item(i).Visitor) = iOppWins(ScheduleList(t).Item(i).Home, ScheduleList(t).Item(i).Visitor) - 1
                            iOppLosses(ScheduleList(t).Item(i).Visitor, ScheduleList(t).Item(i).Home) = iOppLosses(ScheduleList(t).Item(i).Visitor, ScheduleList(t).Item(i).Home) - 1
                        End If
                    End If
                Next i
            Next t
            ' The opponents' winning percentage is the mean of per-opponent ratios over distinct
            ' opponents. An opponent whose adjusted record is empty adds 0 but still counts in the
            ' divisor.
            For t = 1 To TeamList.Count
                For k = 1 To TeamList.Count
                    If bHasOppBeenPlayed(t, k) Then
                        If (iOppWins(t, k) + iOppLosses(t, k)) > 0 Then
                            'RPI = ((wins/(losses+wins)) * wt) + sum (numopps) collect and divide by sum of numopps (for each team)
                            dOppWinPct(t) = dOppWinPct(t) + (iOppWins(t, k) / (iOppWins(t, k) + iOppLosses(t, k)))
                        Else
                            dOppWinPct(t) = dOppWinPct(t) + 0
                        End If
                    End If
                Next k
                If iRPINumOpps(t) > 0 Then
                    dOppWinPct(t) = dOppWinPct(t) / iRPINumOpps(t)
                End If
            Next t

            'reset
            For t = 1 To TeamList.Count
                ' From here iRPINumOpps counts games rather than distinct opponents, so an
                ' opponent met twice weighs twice in the opponents' opponents average.
                iRPINumOpps(t) = 0
            Next t

            For t = 1 To 142
                For i = 1 To ScheduleList(t).Count
                    If ScheduleList(t).Item(i).HomeScore > 0 Then
                        iRPINumOpps(ScheduleList(t).Item(i).Home) = iRPINumOpps(ScheduleList(t).Item(i).Home) + 1
                        dOppOppWinPct(ScheduleList(t).Item(i).Home) = dOppOppWinPct(ScheduleList(t).Item(i).Home) + dOppWinPct(ScheduleList(t).Item(i).Visitor)
                        iRPINumOpps(ScheduleList(t).Item(i).Visitor) = iRPINumOpps(ScheduleList(t).Item(i).Visitor) + 1
                        dOppOppWinPct(ScheduleList(t).Item(i).Visitor) = dOppOppWinPct(ScheduleList(t).Item(i).Visitor) + _
                            dOppWinPct(ScheduleList(t).Item(i).Home)
                    End If
                Next i
            Next t
            ' Own record weights away wins and home losses by 1.4, and home wins and away losses
            ' by 0.6. Example: 3 home wins, 1 away win, 1 home loss and 1 away loss give 3.2 /
            ' 5.2, about 0.615. RPI then weights own record 25%, opponents 50% and opponents'
            ' opponents 25%.
            For t = 1 To TeamList.Count
                If TeamList(t).Wins + TeamList(t).Losses > 0 Then
                    dOwnRecord(t) = ((TeamList(t).HomeWins * 0.6) + (TeamList(t).AwayWins * 1.4)) / _
                        ((TeamList(t).HomeWins * 0.6) + (TeamList(t).AwayWins * 1.4) _
                        + (TeamList(t).HomeLosses * 1.4) + (TeamList(t).AwayLosses * 0.6))
                Else
                    dOwnRecord(t) = 0
                End If
                If iRPINumOpps(t) > 0 Then
                    dOppOppWinPct(t) = dOppOppWinPct(t) / iRPINumOpps(t)
                Else
                    dOppOppWinPct(t) = 0
                End If
                TeamList(t).RPI = (dOwnRecord(t) * 0.25) + (dOppWinPct(t) * 0.5) + (dOppOppWinPct(t) * 0.25)
            Next t
        End If


        'initialize
        For t = 1 To TeamList.Count
            iSortIndex(t) = 0
            dSortValue(t) = 0
        Next t
        ' The RPI sort stores TeamID and later uses it to address TeamList, so TeamID must equal
        ' the team's position in TeamList.
        For t = 1 To TeamList.Count
            iSortIndex(t) = TeamList(t).TeamID
            dSortValue(t) = CDbl(TeamList(t).RPI)
        Next
        'sort
        For t = 1 To TeamList.Count
            ' Bubble sort, highest first. Ties keep their current order because only a strictly
            ' smaller value moves down. RPIRank is the resulting 1-based position.
            For i = 1 To TeamList.Count - 1
                If dSortValue(i) < dSortValue(i + 1) Then
                    iTeamtemp = iSortIndex(i)
                    iSortIndex(i) = iSortIndex(i + 1)
                    iSortIndex(i + 1) = iTeamtemp
                    dValuetemp = dSortValue(i)
                    dSortValue(i) = dSortValue(i + 1)
                    dSortValue(i + 1) = dValuetemp
                End If
            Next i
        Next t
        For t = 1 To TeamList.Count
            TeamList(iSortIndex(t)).RPIRank = t
        Next t

        'set last week's ranking
        For t = 1 To 25
            ' Copies this week's column 1 of each poll into column 2 before the new polls
            ' overwrite column 1.
            League.SetAPPoll(League.GetAPPoll(t, 1), t, 2)
            League.SetWSPoll(League.GetWSPoll(t, 1), t, 2)
        Next

        iHighestDepth = 0
        iHighestRPI = 0
        iHighestWins = 0
        ' iDepthChc totals the Credits of the five depth chart players, adding 100 for an empty
        ' slot. The maxima of depth, RPI and wins become the denominators for the poll scores.
        For t = 1 To TeamList.Count
            For i = 1 To 5
                If TeamList(t).GetDepthChart(i) > 0 Then
                    iDepthChc(t) = iDepthChc(t) + PlayerList(TeamList(t).GetDepthChart(i)).Credits
                Else
                    iDepthChc(t) = iDepthChc(t) + 100
                End If
            Next i
            If iDepthChc(t) > iHighestDepth Then
                iHighestDepth = iDepthChc(t)
            End If
            If TeamList(t).RPI > iHighestRPI Then
                iHighestRPI = TeamList(t).RPI
            End If
            If TeamList(t).Wins > iHighestWins Then
                iHighestWins = TeamList(t).Wins
            End If
        Next t
        ' k = 1 builds the AP poll and k = 2 the WS poll. Each score adds shares of top RPI, of
        ' top wins (worth 35), of top depth, and of combined prestige out of 100, plus a rank
        ' bonus (rank 1 gives 10, rank 25 gives 0.4). iRPIWeight actually scales the prestige
        ' term. Up to day 245 RPI is worth 20 and prestige gets 10 extra. Up to day 276 RPI is
        ' worth 27. Later, RPI is worth 35 and the prestige and depth weights drop by 5.
        For k = 1 To 2
            For t = 1 To TeamList.Count
                iSortIndex(t) = 0
                dSortValue(t) = 0
                If k = 1 Then
                    iRPIWeight = 10
                    iDepthHC = 15
                Else
                    iRPIWeight = 15
                    iDepthHC = 10
                End If
                If (League.GameDate <= 245) Then
                    If iHighestRPI > 0 Then
                        dSortValue(t) = (TeamList(t).RPI / iHighestRPI) * 20
                    Else
                        dSortValue(t) = 0
                    End If
                    iRPIWeight = iRPIWeight + 10
                ElseIf (League.GameDate <= 276) Then
                    If iHighestRPI > 0 Then
                        dSortValue(t) = (TeamList(t).RPI / iHighestRPI) * 27
                    Else
                        dSortValue(t) = 0
                    End If
                Else
                    If iHighestRPI > 0 Then
                        dSortValue(t) = (TeamList(t).RPI / iHighestRPI) * 35
                    Else
                        dSortValue(t) = 0
                    End If
                    iRPIWeight = iRPIWeight - 5
                    iDepthHC = iDepthHC - 5
                End If
                If iHighestWins > 0 Then
                    dSortValue(t) = dSortValue(t) + ((TeamList(t).Wins / iHighestWins) * 35)
                Else
                    dSortValue(t) = dSortValue(t) + 0
                End If
                If TeamList(t).Rank > 0 Then
                    dSortValue(t) = dSortValue(t) + (((26 - TeamList(t).Rank) / 25) * 10)
                Else
                    dSortValue(t) = dSortValue(t) + 0
                End If

                ' Example on day 200 in the AP pass: top RPI gives 20, half the top wins 17.5,
                ' rank 5 gives 8.4, top depth 15, and combined prestige 50 at weight 20 gives 10,
                ' for a total of 70.9.
                dSortValue(t) = dSortValue(t) + ((iDepthChc(t) / iHighestDepth) * iDepthHC)
                dSortValue(t) = dSortValue(t) + (((TeamList(t).CurrentPrestige + TeamList(t).HistoricalPrestige) / 100) * iRPIWeight)
                iSortIndex(t) = t
            Next
            For t = 1 To TeamList.Count
                For i = 1 To TeamList.Count - 1
                    If dSortValue(i) < dSortValue(i + 1) Then
                        iTeamtemp = iSortIndex(i)
                        iSortIndex(i) = iSortIndex(i + 1)
                        iSortIndex(i + 1) = iTeamtemp
                        dValuetemp = dSortValue(i)
                        dSortValue(i) = dSortValue(i + 1)
                        dSortValue(i + 1) = dValuetemp
                    End If
                Next i
            Next t
            ' Rank is cleared and rewritten in the AP pass before the WS pass runs. The WS score's
            ' rank term therefore uses the new AP rank, while the AP pass used the previous Rank.
            ' Teams outside the top 25 end with Rank 0, which adds nothing next time.
            If k = 1 Then
                For t = 1 To TeamList.Count
                    TeamList(t).Rank = 0
                Next t
            End If
            For t = 1 To 25
                If k = 1 Then
                    League.SetAPPoll(iSortIndex(t), t, 1)
                    TeamList(iSortIndex(t)).Rank = t
                Else
                    League.SetWSPoll(iSortIndex(t), t, 1)
                End If

            Next t
        Next k
    End Sub

End Module
