' Runs an offseason step against the shared lists in ModGlobals, which are indexed from 1.
' InitializeReports sets facility spending for computer-run teams and ranks every team's three
' spends. It then clears report flags, calls CreateRecruitReports, resets questions, and, except
' in the first season, calls GetTransfers before advancing the date and opening a web page.
' CreateRecruitReports sorts recruits by a randomly jittered CreditsPot into seven report slots,
' rewrites each recruit's stored ranks and, on GameDate 1, writes camp assignments. GetTransfers
' removes departing players from rosters, emails coaches, scores destination schools for each
' transfer and saves the top 25 transfers.
Imports ElectricUI.Au.DataAccess

''' <summary>
''' Holds no fields of its own; every method reads and writes ModGlobals directly. Results therefore
''' depend on the call order inside InitializeReports: recruit reports come before transfers, and
''' both come before AdvanceDate.
''' </summary>
Public Class CRecruitReports
    ''' <summary>
    ''' Runs in sequence: facility budgets, facility ranks, report flags, recruit reports, question
    ''' reset, transfers or first-season setup, then navigation. Each step walks the full team list
    ''' from index 1 to Count.
    ''' </summary>
    Public Sub InitializeReports()
        Dim dSoloRecruitList As New List(Of insertParameterSQLite)


        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim p As Integer
        Dim q As Integer
        Dim numTeams As Integer
        Dim recTemp As Integer
        Dim intBudget As Integer
        Dim intTemp As Integer
        Dim intTemp2 As Integer
        Dim intTemp3 As Integer
        ' Indexes 1, 2 and 3 count the rank for training, amenity and wellness spending; index 0
        ' is not used.
        Dim TempFac(3) As Integer

        'UPDATE MISSING TEAM FACILITIES

        numTeams = ModGlobals.TeamList.Count()
        ' First pass: fill in facility spending for teams that no human is managing this
        ' offseason.
        i = 1
        Do Until i > numTeams
            ' Or and OrElse share one precedence level and are evaluated left to right, so this
            ' reads as (A Or B Or C) OrElse D. When the head coach ID is 0, the left side is
            ' already True and CoachList(0) is never read. Teams pass if they are not human owned,
            ' the league auto-runs the offseason, the head coach slot is empty, or the head coach
            ' is not human.
            If ModGlobals.TeamList(i).HumanOwned = False Or ModGlobals.League.AutoOffseason = True Or ModGlobals.TeamList(i).GetCoachID(1) = 0 OrElse ModGlobals.CoachList(ModGlobals.TeamList(i).GetCoachID(1)).IsHuman = False Then
                With ModGlobals.TeamList(i)
                    ' Leftover is CurrentBudget minus the current facility spend figure. A
                    ' leftover of at least 100000 spends everything above a 100000 reserve: budget
                    ' 250000 and spend 80000 gives 150000. A leftover from 35000 to 99999 repeats
                    ' the current spend: budget 150000 gives 80000.
                    If .CurrentBudget - ModGlobals.GetFacilitySpend(.Facilities) >= 100000 Then
                        intBudget = .CurrentBudget - 100000
                    ElseIf .CurrentBudget - ModGlobals.GetFacilitySpend(.Facilities) >= 35000 Then
                        intBudget = ModGlobals.GetFacilitySpend(.Facilities)
                    Else
                        ' A leftover below 35000 spends everything above 35000. Budget 100000 and
                        ' spend 80000 gives 65000; a budget under 35000 gives a negative figure,
                        ' which the next check skips.
                        intBudget = .CurrentBudget - 35000
                    End If
                    ' With a zero or negative amount, the team keeps whatever spend values it
                    ' already had, and its budget is left untouched.
                    If intBudget > 0 Then
                        ' Picks the percentage split for training (intTemp) and amenities
                        ' (intTemp2); wellness gets the rest. Lower facility levels put a larger
                        ' share into training.
                        If .Facilities >= 10 Then
                            intTemp2 = ModGlobals.RandomRange(50, 70)
                            intTemp3 = ModGlobals.RandomRange(40, 60)
                            ' At level 10 or above, amenities take 50 to 70 percent, and training
                            ' takes 40 to 60 percent of what remains. With rolls of 60 and 50,
                            ' training is Int(40*50/100) = 20 percent, which leaves wellness 20
                            ' percent.
                            intTemp = Int((100 - intTemp2) * intTemp3 / 100)
                        ElseIf .Facilities >= 8 Then
                            intTemp = ModGlobals.RandomRange(20, 30)
                            intTemp2 = ModGlobals.RandomRange(40, 60)
                        ElseIf .Facilities >= 4 Then
                            intTemp = ModGlobals.RandomRange(30, 40)
                            intTemp2 = ModGlobals.RandomRange(25, 35)
                        Else
                            intTemp = ModGlobals.RandomRange(45, 55)
                            intTemp2 = ModGlobals.RandomRange(10, 20)
                        End If
                        ' Each share is truncated and then rounded down to a multiple of 10.
                        ' Wellness is computed as the remainder, so the three spends always add up
                        ' to intBudget. Example: 150000 at 20 and 60 percent gives 30000 training,
                        ' 90000 amenity and 30000 wellness.
                        intTemp3 = Int((intTemp / 100) * intBudget)
                        .FacTrainSpend = Int(intTemp3 / 10) * 10
                        intTemp3 = Int((intTemp2 / 100) * intBudget)
                        .FacAmenitySpend = Int(intTemp3 / 10) * 10
                        .FacWellnessSpend = intBudget - .FacTrainSpend - .FacAmenitySpend
                        ' Subtracts exactly intBudget. In the 100000-reserve case, the budget
                        ' therefore ends at 100000 (250000 - 150000).
                        .CurrentBudget = .CurrentBudget - .FacTrainSpend - .FacAmenitySpend - .FacWellnessSpend
                    End If
                End With
            ElseIf ModGlobals.League.IsMPLeague = True And ModGlobals.TeamList(i).HumanOwned = True Then
                With ModGlobals.TeamList(i)
                    .CurrentBudget = .CurrentBudget - .FacTrainSpend - .FacAmenitySpend - .FacWellnessSpend
                End With
            End If
            i = i + 1
        Loop

        'Facilities by rank
        numTeams = ModGlobals.TeamList.Count()
        ' Second pass: each team's rank in each category is 1 plus the number of other teams that
        ' spend strictly more. Ties share a rank, so spends of 500, 300 and 300 rank 1, 2 and 2.
        i = 1

        Do Until i > numTeams
            TempFac(1) = 1
            TempFac(2) = 1
            TempFac(3) = 1
            q = ModGlobals.TeamList.Count()
            j = 1
            Do Until j > q
                ' Skipping i = j stops a team from counting itself. A team at the top of every
                ' category keeps the starting value of 1.
                If i <> j Then
                    If ModGlobals.TeamList(j).FacTrainSpend > ModGlobals.TeamList(i).FacTrainSpend Then
                        TempFac(1) = TempFac(1) + 1
                    End If
                    If ModGlobals.TeamList(j).FacAmenitySpend > ModGlobals.TeamList(i).FacAmenitySpend Then
                        TempFac(2) = TempFac(2) + 1
                    End If
                    If ModGlobals.TeamList(j).FacWellnessSpend > ModGlobals.TeamList(i).FacWellnessSpend Then
                        TempFac(3) = TempFac(3) + 1
                    End If
                End If
                ' These assignments repeat on every pass of the inner loop. Only the values
                ' written after the last j, when every team has been compared, are kept.
                ModGlobals.TeamList(i).FacTrainRank = TempFac(1)
                ModGlobals.TeamList(i).FacAmenityRank = TempFac(2)
                ModGlobals.TeamList(i).FacWellnessRank = TempFac(3)
                j = j + 1
            Loop
            i = i + 1
        Loop

        'RESET REC REPORT VARIABLES

        numTeams = ModGlobals.TeamList.Count()
        i = 1

        ' Clears report flags 1 to 14 for every team, so that no flag set in the previous season
        ' carries over.
        Do Until i > numTeams
            j = 1
            Do
                ModGlobals.TeamList(i).SetRecReport(False, j)
                j = j + 1
            Loop Until j > 14
            i = i + 1
        Loop

        'create recruit reports

        CreateRecruitReports()

        'RESET QUESTIONS

        q = ModGlobals.TeamList.Count()
        i = 1
        Do Until i > q
            ' Each team starts the new period with 20 questions, whatever it had left over.
            ModGlobals.TeamList(i).QuestionsLeft = 20
            i = i + 1
        Loop

        ' Outside the first season, transfers are processed before the date moves. The
        ' Transactions rows that GetTransfers writes therefore carry the current GameDate, while
        ' its emails are stamped with days 21 and 22 directly.
        If ModGlobals.League.SeasonID <> ModGlobals.League.FirstYear Then
            'TRANSFERS
            GetTransfers()
            ModGlobals.AdvanceDate(21)
        Else
            ' The first season has no prior rosters to transfer from, so it jumps further ahead
            ' and sends the summer emails instead.
            ModGlobals.AdvanceDate(55)
            ModGlobals.MakeSummerEmails()
        End If

        ' Linked leagues need one extra export step once the date has advanced.
        If ModGlobals.League.IsLinkedLeague Then
            DumpDDSPBRookies()
        End If

        ' sLastForm copies sActiveForm after it is set, so both end as "NO" and the back stack is
        ' flagged to be emptied.
        ModGlobals.EmptyBackStack = True
        ModGlobals.sActiveForm = "NO"
        ModGlobals.sLastForm = ModGlobals.sActiveForm
        ' With SummerSkip set, no page is opened. A UserLoaded value below 0 also opens nothing.
        If Not ModGlobals.SummerSkip Then
            ' A loaded coach goes to the dashboard if he has a team and to the office otherwise;
            ' UserLoaded 0 is the commissioner.
            If ModGlobals.UserLoaded > 0 Then
                If ModGlobals.CoachList(ModGlobals.UserLoaded).TeamID > 0 Then
                    ModGlobals.g_webUI.GoToPage("dashboard.html", True)
                Else
                    ModGlobals.g_webUI.GoToPage("office.html", True)
                End If
            ElseIf ModGlobals.UserLoaded = 0 Then
                ModGlobals.g_webUI.GoToPage("commishoffice.html", True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills RecruitReportList slots 1 to 5 (regions), 6 (international) and 7 (national), then
    ''' writes per-recruit region, national and WSSN ranks. Every list uses the same method: score
    ''' each recruit as CreditsPot times a small random factor, then sort the parallel arrays in
    ''' descending order. Because every list draws its own random factor, one recruit can score
    ''' differently in different lists.
    ''' </summary>
    Public Sub CreateRecruitReports()

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim o As Integer
        Dim n As Integer
        Dim p As Integer
        Dim q As Integer
        Dim temp As Integer
        Dim temp2 As Integer
        Dim temp3 As Integer
        ' countHome counts places per region, with index 6 for international recruits; countREF
        ' counts places per position 1 to 5; countREC counts both together. Index 0 is not used.
        Dim countHome(6) As Integer
        Dim countREF(6) As Integer
        Dim countREC(6, 5) As Integer
        ' Parallel arrays: sortList holds RecruitList indexes and posList holds their jittered
        ' scores, using slots 1 to maxpos. Slot 0 is not used.
        Dim sortList(1800) As Integer
        Dim posList(1800) As Integer
        Dim sortpos As Integer
        Dim maxpos As Integer
        Dim intTemp As Integer
        Dim dblTemp As Double
        Dim sSQL As String
        ' A fresh parameter list is built for each CampPrev row, so values from one insert never
        ' leak into the next.
        Dim dSoloRecruitList As New List(Of insertParameterSQLite)

        'RECRUIT REPORTS

        '1) Create the Regional Report for each region

        i = 1
        ' Clears all 200 slots of all seven reports. Reports 6 and 7 later fill only 150, so their
        ' slots 151 to 200 stay at 0.
        Do Until i > 7
            j = 1
            Do
                ModGlobals.RecruitReportList(i).SetCredits(0, j)
                ModGlobals.RecruitReportList(i).SetPlayer(0, j)
                ModGlobals.RecruitReportList(i).SetRank(0, j)
                j = j + 1
            Loop Until j > 200
            i = i + 1
        Loop

        ' Builds the five regional reports one after another, reusing the same arrays.
        i = 1
        Do Until i > 5
            ' Both arrays are reset for every region because the copy step below reads the first
            ' 200 slots even when fewer were filled. Without the reset, entries left from the
            ' previous region would show up after maxpos.
            j = 1
            Do
                sortList(j) = 0
                posList(j) = 0
                j = j + 1
            Loop Until j > 1800
            maxpos = 0
            intTemp = ModGlobals.RecruitList.Count()
            j = 1
            Do Until j > intTemp
                With ModGlobals.RecruitList(j)
                    If .Country = 1 Then
                        ' Only home-country recruits (Country 1) are placed into a region, chosen
                        ' by the region of their home state.
                        If ModGlobals.GetRegionByGroup(.GetHomeState()) = i Then
                            maxpos = maxpos + 1
                            ' The factor is 1 plus RandomRange(-3, 3)/100. With a roll of 2, a
                            ' CreditsPot of 800 scores Int(800*1.02) = 816.
                            dblTemp = ((ModGlobals.RandomRange(-3, 3)) / 100) + 1
                            temp3 = Int(.CreditsPot * dblTemp)
                            sortList(maxpos) = j
                            posList(maxpos) = temp3
                        End If
                    End If
                End With
                j = j + 1
            Loop
            ' Bubble sort in descending order over slots 1 to maxpos. Each swap moves the score
            ' and its recruit index together, so the arrays stay paired. It runs maxpos passes,
            ' which is enough to fully sort them. The strict < leaves equal scores in RecruitList
            ' order, and with maxpos 0 the inner loop does not run.
            sortpos = maxpos
            temp = 1
            Do Until temp > sortpos
                n = maxpos - 1
                k = 1
                Do Until k > n
                    If posList(k) < posList(k + 1) Then
                        temp2 = posList(k)
                        posList(k) = posList(k + 1)
                        posList(k + 1) = temp2
                        temp3 = sortList(k)
                        sortList(k) = sortList(k + 1)
                        sortList(k + 1) = temp3
                    End If
                    k = k + 1
                Loop
                temp = temp + 1
            Loop
            ' Copies the top 200. A region with fewer recruits leaves player 0 with credits 0 in
            ' the remaining slots.
            j = 1
            Do
                ModGlobals.RecruitReportList(i).SetCredits(posList(j), j)
                ModGlobals.RecruitReportList(i).SetPlayer(sortList(j), j)
                j = j + 1
            Loop Until j > 200
            i = i + 1
        Loop

        'create international report

        i = 1
        ' International report: the same steps applied to every recruit with Country above 1,
        ' keeping the top 150 in slot 6.
        Do
            sortList(i) = 0
            posList(i) = 0
            i = i + 1
        Loop Until i > 1800
        maxpos = 0
        intTemp = ModGlobals.RecruitList.Count()
        i = 1
        Do Until i > intTemp
            With ModGlobals.RecruitList(i)
                If .Country > 1 Then
                    maxpos = maxpos + 1
                    dblTemp = ((ModGlobals.RandomRange(-3, 3)) / 100) + 1
                    temp3 = Int(.CreditsPot * dblTemp)
                    sortList(maxpos) = i
                    posList(maxpos) = temp3
                End If
            End With
            i = i + 1
        Loop
        sortpos = maxpos
        temp = 1
        Do Until temp > sortpos
            n = maxpos - 1
            k = 1
            Do Until k > n
                If posList(k) < posList(k + 1) Then
                    temp2 = posList(k)
                    posList(k) = posList(k + 1)
                    posList(k + 1) = temp2
                    temp3 = sortList(k)
                    sortList(k) = sortList(k + 1)
                    sortList(k + 1) = temp3
                End If
                k = k + 1
            Loop
            temp = temp + 1
        Loop
        i = 1
        Do
            ModGlobals.RecruitReportList(6).SetCredits(posList(i), i)
            ModGlobals.RecruitReportList(6).SetPlayer(sortList(i), i)
            i = i + 1
        Loop Until i > 150

        'create national report

        i = 1
        ' National report: every Country 1 recruit, from all regions together, scored with a new
        ' random factor and kept as the top 150 in slot 7.
        Do
            sortList(i) = 0
            posList(i) = 0
            i = i + 1
        Loop Until i > 1800
        maxpos = 0
        intTemp = ModGlobals.RecruitList.Count()
        i = 1
        Do Until i > intTemp
            With ModGlobals.RecruitList(i)
                If .Country = 1 Then
                    maxpos = maxpos + 1
                    dblTemp = ((ModGlobals.RandomRange(-3, 3)) / 100) + 1
                    temp3 = Int(.CreditsPot * dblTemp)
                    sortList(maxpos) = i
                    posList(maxpos) = temp3
                End If
            End With
            i = i + 1
        Loop
        sortpos = maxpos
        temp = 1
        Do Until temp > sortpos
            n = maxpos - 1
            k = 1
            Do Until k > n
                If posList(k) < posList(k + 1) Then
                    temp2 = posList(k)
                    posList(k) = posList(k + 1)
                    posList(k + 1) = temp2
                    temp3 = sortList(k)
                    sortList(k) = sortList(k + 1)
                    sortList(k + 1) = temp3
                End If
                k = k + 1
            Loop
            temp = temp + 1
        Loop
        i = 1
        Do
            ModGlobals.RecruitReportList(7).SetCredits(posList(i), i)
            ModGlobals.RecruitReportList(7).SetPlayer(sortList(i), i)
            i = i + 1
        Loop Until i > 150

        'add meat market

        i = 1
        ' Full list of all recruits, both home and international. It is not stored in a report;
        ' its sorted sortList order drives the WSSN ranks and camp selection below.
        Do
            sortList(i) = 0
            posList(i) = 0
            i = i + 1
        Loop Until i > 1800
        maxpos = 0
        intTemp = ModGlobals.RecruitList.Count()
        i = 1
        ' maxpos ends equal to RecruitList.Count, so afterwards sortList holds every recruit
        ' exactly once.
        Do Until i > intTemp
            With ModGlobals.RecruitList(i)
                maxpos = maxpos + 1
                ' Higher-rated recruits get less jitter: plus or minus 1 percent from 1300, 3 from
                ' 600, 5 from 450, and 7 below that. A CreditsPot of 500 with a roll of -5 scores
                ' Int(500*0.95) = 475.
                If .CreditsPot >= 1300 Then
                    dblTemp = ((ModGlobals.RandomRange(-1, 1)) / 100) + 1
                ElseIf .CreditsPot >= 600 Then
                    dblTemp = ((ModGlobals.RandomRange(-3, 3)) / 100) + 1
                ElseIf .CreditsPot >= 450 Then
                    dblTemp = ((ModGlobals.RandomRange(-5, 5)) / 100) + 1
                Else
                    dblTemp = ((ModGlobals.RandomRange(-7, 7)) / 100) + 1
                End If
                temp3 = Int(.CreditsPot * dblTemp)
                sortList(maxpos) = i
                posList(maxpos) = temp3
            End With
            i = i + 1
        Loop

        sortpos = maxpos
        temp = 1
        Do Until temp > sortpos
            n = maxpos - 1
            k = 1
            Do Until k > n
                If posList(k) < posList(k + 1) Then
                    temp2 = posList(k)
                    posList(k) = posList(k + 1)
                    posList(k + 1) = temp2
                    temp3 = sortList(k)
                    sortList(k) = sortList(k + 1)
                    sortList(k + 1) = temp3
                End If
                k = k + 1
            Loop
            temp = temp + 1
        Loop

        'RANK REGIONAL OUTLOOK

        i = 1
        ' Converts each slot's stored credits into a 1 to 5 grade: 930 and up gives 5, 370 gives
        ' 4, 250 gives 3, 150 gives 2, anything lower gives 1. A score of 400 grades 4, and empty
        ' slots with 0 credits grade 1.
        Do Until i > 7
            With ModGlobals.RecruitReportList(i)
                j = 1
                Do
                    If .GetCredits(j) >= 930 Then
                        .SetRank(5, j)
                    ElseIf .GetCredits(j) >= 370 Then
                        .SetRank(4, j)
                    ElseIf .GetCredits(j) >= 250 Then
                        .SetRank(3, j)
                    ElseIf .GetCredits(j) >= 150 Then
                        .SetRank(2, j)
                    Else
                        .SetRank(1, j)
                    End If
                    j = j + 1
                Loop Until j > 200
            End With
            i = i + 1
        Loop

        'SAVE HIGH SCHOOL REGIONAL RANKING and Clear REGIONAL RANK

        j = ModGlobals.RecruitList.Count()
        i = 1
        Do Until i > j
            With ModGlobals.RecruitList(i)
                k = 1
                Do
                    ' Index 1 is the overall place and index 2 the place within the recruit's
                    ' position. The same two-slot layout is used for the region, national and WSSN
                    ' ranks.
                    .SetRegionRankLast(.GetRegionRank(k), k)
                    .SetRegionRank(0, k)
                    .SetNationalRankLast(.GetNationalRank(k), k)
                    .SetNationalRank(0, k)
                    k = k + 1
                Loop Until k > 2
                k = 1
                Do
                    .SetWSSNRankLast(.GetWSSNRank(k), k)
                    .SetWSSNRank(0, k)
                    k = k + 1
                Loop Until k > 4
            End With
            i = i + 1
        Loop

        'RANK REGIONAL HIGH SCHOOL RECRUIT PLAYER POINTS

        i = 1
        ' For each region, index 1 stores the report place j, and index 2 stores how many recruits
        ' of the same position are at or above j. If places 1 and 3 share position 2, the recruit
        ' at place 3 gets a position rank of 2.
        Do
            j = 1
            Do
                ' Position counts restart for every region, so the index 2 values are per region.
                countREF(j) = 0
                j = j + 1
            Loop Until j > 5
            j = 1
            Do
                countREF(ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).Position) = countREF(ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).Position) + 1
                ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).SetRegionRank(j, 1)
                ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).SetRegionRank(countREF(ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).Position), 2)
                j = j + 1
            Loop Until j > 200
            i = i + 1
        Loop Until i > 5

        'RANK INTERNATIONAL HIGH SCHOOL RECRUIT PLAYER POINTS

        i = 6
        j = 1
        Do
            countREF(j) = 0
            j = j + 1
        Loop Until j > 5
        j = 1
        Do
            countREF(ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).Position) = countREF(ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).Position) + 1
            ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).SetRegionRank(j, 1)
            ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).SetRegionRank(countREF(ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).Position), 2)
            j = j + 1
        Loop Until j > 150

        'RANK NATIONAL HIGH SCHOOL RECRUIT PLAYER POINTS

        i = 7
        j = 1
        Do
            countREF(j) = 0
            j = j + 1
        Loop Until j > 5
        j = 1
        Do
            countREF(ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).Position) = countREF(ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).Position) + 1
            ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).SetNationalRank(j, 1)
            ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).SetNationalRank(countREF(ModGlobals.RecruitList(ModGlobals.RecruitReportList(i).GetPlayer(j)).Position), 2)
            j = j + 1
        Loop Until j > 150

        'rank WSSN players

        i = 1
        ' Resets all WSSN counters for the six groups (five regions plus international) and the
        ' five positions.
        Do
            countREF(i) = 0
            countHome(i) = 0
            j = 1
            Do
                countREC(i, j) = 0
                j = j + 1
            Loop Until j > 5
            i = i + 1
        Loop Until i > 6

        ' Walks the full list in sorted order. WSSN index 1 is the overall place and index 2 the
        ' place within position; index 3 is the place within the home region or the international
        ' group, and index 4 is the place within that group and position.
        i = 1
        Do
            countREF(ModGlobals.RecruitList(sortList(i)).Position) = countREF(ModGlobals.RecruitList(sortList(i)).Position) + 1
            If ModGlobals.RecruitList(sortList(i)).Country = 1 Then
                ' The region is looked up again from the home state, so regions 1 to 5 here match
                ' the grouping used for the regional reports.
                countHome(ModGlobals.GetRegionByGroup(ModGlobals.RecruitList(sortList(i)).GetHomeState())) = countHome(ModGlobals.GetRegionByGroup(ModGlobals.RecruitList(sortList(i)).GetHomeState())) + 1
                countREC(ModGlobals.GetRegionByGroup(ModGlobals.RecruitList(sortList(i)).GetHomeState()), ModGlobals.RecruitList(sortList(i)).Position) = countREC(ModGlobals.GetRegionByGroup(ModGlobals.RecruitList(sortList(i)).GetHomeState()), ModGlobals.RecruitList(sortList(i)).Position) + 1
                ModGlobals.RecruitList(sortList(i)).SetWSSNRank(countHome(ModGlobals.GetRegionByGroup(ModGlobals.RecruitList(sortList(i)).GetHomeState())), 3)
                ModGlobals.RecruitList(sortList(i)).SetWSSNRank(countREC(ModGlobals.GetRegionByGroup(ModGlobals.RecruitList(sortList(i)).GetHomeState()), ModGlobals.RecruitList(sortList(i)).Position), 4)
            Else
                ' All non-home recruits share group 6, so their index 3 and 4 ranks are counted
                ' among international recruits only.
                countHome(6) = countHome(6) + 1
                countREC(6, ModGlobals.RecruitList(sortList(i)).Position) = countREC(6, ModGlobals.RecruitList(sortList(i)).Position) + 1
                ModGlobals.RecruitList(sortList(i)).SetWSSNRank(countHome(6), 3)
                ModGlobals.RecruitList(sortList(i)).SetWSSNRank(countREC(6, ModGlobals.RecruitList(sortList(i)).Position), 4)
            End If
            ModGlobals.RecruitList(sortList(i)).SetWSSNRank(i, 1)
            ModGlobals.RecruitList(sortList(i)).SetWSSNRank(countREF(ModGlobals.RecruitList(sortList(i)).Position), 2)
            i = i + 1
        Loop Until i > 1800

        ' Camp assignment happens only when the game date is 1. It walks the full sorted list and
        ' considers home-country recruits with Year 0.
        If ModGlobals.League.GameDate = 1 Then
            m = 0
            n = 0
            j = 0
            ' The first 200 recruits who qualify are split. While fewer than 100 have CampAttend
            ' 1, each has a 90 percent chance of getting it and otherwise gets 2. After 100, the
            ' rest get 2, so camp 1 never holds more than 100.
            Do Until n = 200
                j = j + 1
                If ModGlobals.RecruitList(sortList(j)).Year = 0 And ModGlobals.RecruitList(sortList(j)).Country = 1 Then
                    If m < 100 Then
                        If ModGlobals.RandomRange(1, 100) <= 90 Then
                            ModGlobals.RecruitList(sortList(j)).CampAttend = 1
                            m = m + 1
                            n = n + 1
                        Else
                            ModGlobals.RecruitList(sortList(j)).CampAttend = 2
                            n = n + 1
                        End If
                    Else
                        ModGlobals.RecruitList(sortList(j)).CampAttend = 2
                        n = n + 1
                    End If
                    dSoloRecruitList = New List(Of insertParameterSQLite)
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@CampID", .value = ModGlobals.RecruitList(sortList(j)).CampAttend})
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@RecID", .value = sortList(j)})
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@FirstName", .value = ModGlobals.RecruitList(sortList(j)).GetFirstName()})
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@LastName", .value = ModGlobals.RecruitList(sortList(j)).GetLastName()})
                    sSQL = "INSERT INTO CampPrev (CampID, RecID, FirstName, LastName) " & "VALUES (@CampID, @RecID, @FirstName, @LastName)"
                    ' Each assignment goes to CampPrev with the recruit's list index as RecID.
                    ModGlobals.g_gameDB.preparedInsert(sSQL, dSoloRecruitList)
                End If
            Loop
            ' j carries on from where the first loop stopped, so the next 200 qualifying recruits,
            ' all lower in the order, get CampAttend 3.
            Do Until n = 400
                j = j + 1
                If ModGlobals.RecruitList(sortList(j)).Year = 0 And ModGlobals.RecruitList(sortList(j)).Country = 1 Then
                    ModGlobals.RecruitList(sortList(j)).CampAttend = 3
                    n = n + 1
                    dSoloRecruitList = New List(Of insertParameterSQLite)
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@CampID", .value = ModGlobals.RecruitList(sortList(j)).CampAttend})
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@RecID", .value = sortList(j)})
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@FirstName", .value = ModGlobals.RecruitList(sortList(j)).GetFirstName()})
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@LastName", .value = ModGlobals.RecruitList(sortList(j)).GetLastName()})
                    sSQL = "INSERT INTO CampPrev (CampID, RecID, FirstName, LastName) " & "VALUES (@CampID, @RecID, @FirstName, @LastName)"
                    ModGlobals.g_gameDB.preparedInsert(sSQL, dSoloRecruitList)
                End If
            Loop
            ' Every home-country recruit with Year above 0 gets CampAttend 9 and a CampPrev row.
            ' sortList can be walked to Count because it holds every recruit.
            intTemp = ModGlobals.RecruitList.Count()
            j = 1
            Do Until j > intTemp
                If ModGlobals.RecruitList(sortList(j)).Year > 0 And ModGlobals.RecruitList(sortList(j)).Country = 1 Then
                    ModGlobals.RecruitList(sortList(j)).CampAttend = 9
                    dSoloRecruitList = New List(Of insertParameterSQLite)
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@CampID", .value = ModGlobals.RecruitList(sortList(j)).CampAttend})
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@RecID", .value = sortList(j)})
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@FirstName", .value = ModGlobals.RecruitList(sortList(j)).GetFirstName()})
                    dSoloRecruitList.Add(New insertParameterSQLite() With {.name = "@LastName", .value = ModGlobals.RecruitList(sortList(j)).GetLastName()})
                    sSQL = "INSERT INTO CampPrev (CampID, RecID, FirstName, LastName) " & "VALUES (@CampID, @RecID, @FirstName, @LastName)"
                    ModGlobals.g_gameDB.preparedInsert(sSQL, dSoloRecruitList)
                End If
                j = j + 1
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Handles a transfer round in four stages. First it rolls each eligible player on every
    ''' roster, removes those who leave and emails each human head coach. Next it sends session
    ''' notices to coaches and the commissioner. Then it scores every team as a destination for each
    ''' transfer and keeps the ten best. Last, it saves the 25 highest-Credits transfers to
    ''' TransferPrev.
    ''' </summary>
    Private Sub GetTransfers()

        Dim j As Integer
        Dim i As Integer
        Dim k As Integer
        Dim tempint As Long
        Dim TouchedDepth(25) As Boolean
        Dim TransRoll As Boolean
        Dim NF As clsTransfer
        Dim strTemp1 As String

        Dim NewTrans As New clsTransfer
        Dim q As Integer
        Dim strMsg As String
        Dim dPlayerList As New List(Of insertParameterSQLite)
        Dim sSQL As String
        Dim rosterSetup As New CRosterSetup
        ' One score per TeamList index (1 to 363), cleared for each transfer. 0 means not a
        ' candidate, and -1 marks a team that has already been picked.
        Dim TransferRankList(363) As Integer
        Dim result As Boolean
        Dim highScore As Integer
        Dim rankingPosition As Integer
        ' Holds the PlayerIDs of the top 25 transfers in order, with 0 for an unfilled place.
        Dim tempRank(25) As Integer
        Dim tempStart As Integer
        Dim tempEnd As Integer
        Dim strReason As String
        Dim bCheckPortal As Boolean
        Dim intListCount As Integer
        Dim intListCount2 As Integer
        Dim intListCount3 As Integer
        Dim m As Integer
        Dim intTemp As Integer
        Dim dblTemp As Double
        ' Highest Credits per position (1 to 5) on the current roster, measured before anyone is
        ' removed.
        Dim intHighDepth(5) As Integer
        Dim strTemp As String
        Dim strPrevTemp As New List(Of Dictionary(Of String, Object))

        ' Starts an empty TransferList, so only this run's departures are scored and saved.
        ModGlobals.TransferList = Nothing
        ModGlobals.TransferList = New clsTransferList

        'Get List of All Transfers
        intListCount = ModGlobals.TeamList.Count()
        i = 1
        Do Until i > intListCount
            q = 0
            strMsg = ""
            strReason = ""
            j = 1
            Do
                intHighDepth(j) = 0
                j = j + 1
            Loop Until j > 5
            intListCount2 = ModGlobals.TeamList(i).NumPlayers
            j = 1
            Do Until j > intListCount2
                ' Because the roster includes the player being checked, the best player at a
                ' position never meets Credits < intHighDepth for that position.
                With ModGlobals.PlayerList(ModGlobals.TeamList(i).GetCurrentPlayers(j))
                    If .Credits > intHighDepth(.Position) Then
                        intHighDepth(.Position) = .Credits
                    End If
                End With
                j = j + 1
            Loop
            intListCount2 = ModGlobals.TeamList(i).NumPlayers
            j = 1
            Do Until j > intListCount2
                TransRoll = False
                strReason = ""
                ' An empty roster slot reads 0 and is skipped. This also covers the slots emptied
                ' by the shifts below.
                If ModGlobals.TeamList(i).GetCurrentPlayers(j) > 0 Then
                    With ModGlobals.PlayerList(ModGlobals.TeamList(i).GetCurrentPlayers(j))
                        ' Only players with Experience 2 to 4 who are on scholarship, have not
                        ' transferred before and do not have InjuryID 56 are rolled. A player who
                        ' leaves gets HasTransferred, and without the portal also InjuryID 56, so
                        ' he is never rolled again.
                        If .Experience > 1 And .Experience < 5 And .InjuryID <> 56 And .HasTransferred = False And .Scholarship = True Then
                            TransRoll = False
                            ' At schools with Academics of 4 or more, a GPA of exactly 1.9 leaves
                            ' 50 percent of the time, 1.8 leaves 75 percent of the time, and 1.7
                            ' or lower always leaves. A GPA between these listed values matches
                            ' none of the branches.
                            If .GPA < 2 Then
                                If ModGlobals.TeamList(i).Academics >= 4 Then
                                    If .GPA = 1.9 Then
                                        k = ModGlobals.RandomRange(1, 100)
                                        If k <= 50 Then
                                            TransRoll = True
                                            strReason = " (Academics)"
                                        End If
                                    ElseIf .GPA = 1.8 Then
                                        k = ModGlobals.RandomRange(1, 100)
                                        If k <= 75 Then
                                            TransRoll = True
                                            strReason = " (Academics)"
                                        End If
                                    ElseIf .GPA <= 1.7 Then
                                        TransRoll = True
                                        strReason = " (Academics)"
                                    End If
                                End If
                            End If
                            ' Only the first attitude tier that matches is rolled. A score of 10
                            ' or less always leaves, 20 leaves 85 percent of the time, 30 leaves
                            ' 75 percent, 40 leaves 60 percent, and 50 leaves 50 percent but only
                            ' with the portal on. With AttitudeC 35 and AttitudeT 80, the first
                            ' three tiers fail, the 40 tier rolls at 60 percent, and the reason
                            ' given is the coach.
                            If .AttitudeC <= 10 Or .AttitudeT <= 10 Then
                                TransRoll = True
                                ' A reason is written only if none is set yet, so an academic
                                ' reason takes priority. Within a tier, the coach reason wins
                                ' whenever the coach score meets the threshold.
                                If strReason = "" Then
                                    If .AttitudeC <= 10 Then
                                        strReason = " (Unhappy with coach)"
                                    Else
                                        strReason = " (Does not like teammates)"
                                    End If
                                End If
                            ElseIf .AttitudeC <= 20 Or (.AttitudeT <= 20 And .AttitudeC <= 50) Then
                                k = ModGlobals.RandomRange(1, 100)
                                If k <= 85 Then
                                    TransRoll = True
                                    If strReason = "" Then
                                        If .AttitudeC <= 20 Then
                                            strReason = " (Unhappy with coach)"
                                        Else
                                            strReason = " (Doesn't feel he fits with this program)"
                                        End If
                                    End If
                                End If
                            ElseIf .AttitudeC <= 30 Or (.AttitudeT <= 30 And .AttitudeC <= 60) Then
                                k = ModGlobals.RandomRange(1, 100)
                                If k <= 75 Then
                                    TransRoll = True
                                    If strReason = "" Then
                                        If .AttitudeC <= 30 Then
                                            strReason = " (Unhappy with coach)"
                                        Else
                                            strReason = " (Looking for change of scenery)"
                                        End If
                                    End If
                                End If
                            ElseIf .AttitudeC <= 40 Or (.AttitudeT <= 40 And .AttitudeC <= 60) Then
                                k = ModGlobals.RandomRange(1, 100)
                                If k <= 60 Then
                                    TransRoll = True
                                    If strReason = "" Then
                                        If .AttitudeC <= 40 Then
                                            strReason = " (Unhappy with coach)"
                                        Else
                                            strReason = " (Looking for teammates he gets along with better)"
                                        End If
                                    End If
                                End If
                            ' This tier tests the teammate score with a strict < 50, unlike the <=
                            ' tests above.
                            ElseIf .AttitudeC <= 50 Or (.AttitudeT < 50 And .AttitudeC <= 60) Then
                                k = ModGlobals.RandomRange(1, 100)
                                If k <= 50 And ModGlobals.League.UseTransferPortal = True Then
                                    TransRoll = True
                                    If strReason = "" Then
                                        If .AttitudeC <= 50 Then
                                            strReason = " (Unhappy with coach)"
                                        Else
                                            strReason = " (Wants a new start somewhere else)"
                                        End If
                                    End If
                                End If
                            End If
                            ' These portal-only triggers run after the attitude checks. They only
                            ' set TransRoll to True, so any one trigger is enough for the player
                            ' to leave.
                            If ModGlobals.League.UseTransferPortal = True Then
                                ' A player behind the best Credits at his position leaves on a
                                ' roll of 1 to 20. On 21 to 35, he leaves if his LastSeason row
                                ' shows MPG under 25. A player with no LastSeason row does not
                                ' leave through the minutes check.
                                If .Credits < intHighDepth(.Position) Then
                                    k = ModGlobals.RandomRange(1, 100)
                                    If k <= 20 Then
                                        TransRoll = True
                                        If strReason = "" Then
                                            strReason = " (Too much competition at his natural position)"
                                        End If
                                    ElseIf k <= 35 Then
                                        strPrevTemp = ModGlobals.g_gameDB.loadDataListSQL("SELECT * FROM LastSeason Where PlayerID = " & .UniquePID)
                                        If strPrevTemp.Count > 0 Then
                                            If strPrevTemp(0)("MPG") < 25 Then
                                                TransRoll = True
                                                If strReason = "" Then
                                                    strReason = " (Looking for more opportunity to play at his position)"
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' At a team whose combined current and historical prestige is
                                ' below 50, a player with a LastSeason row leaves 35 percent of
                                ' the time if he scored 20 PPG or has at least 1000 Credits.
                                If .TeamID > 0 Then
                                    If ModGlobals.TeamList(.TeamID).CurrentPrestige + ModGlobals.TeamList(.TeamID).HistoricalPrestige < 50 Then
                                        strPrevTemp = ModGlobals.g_gameDB.loadDataListSQL("SELECT * FROM LastSeason Where PlayerID = " & .UniquePID)
                                        If strPrevTemp.Count > 0 Then
                                            tempint = Int(((.GetScoring(2) - 30) / 70) * 30 + ((.GetPassing(2) - 30) / 70) * 11 + ((.GetOReb(2) - 30) / 70) * 4.5 + ((.GetDReb(2) - 30) / 70) * 11 + ((.GetBlock(2) - 30) / 70) * 3.5 + ((.GetSteal(2) - 30) / 70) * 2.5 - ((.GetScoring(2) / 20) + 2.3))
                                            tempint = Int(tempint * 82)
                                            If .GetDefender(2) >= 85 Then
                                                tempint = Int(tempint + 200 + (.GetDefender(2) - 85) * 15)
                                            End If
                                            If strPrevTemp(0)("PPG") >= 20 Or .Credits >= 1000 Then
                                                k = ModGlobals.RandomRange(1, 100)
                                                If k <= 35 Then
                                                    TransRoll = True
                                                    If strReason = "" Then
                                                        strReason = " (Looking for better school to improve draft stock)"
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            TransRoll = False
                        End If
                    End With
                Else
                    TransRoll = False
                End If
                If TransRoll = True Then
                    ' q counts this team's departures; it decides both the roster step and which
                    ' email the coach gets.
                    q = q + 1
                    With ModGlobals.PlayerList(ModGlobals.TeamList(i).GetCurrentPlayers(j))
                        dPlayerList = New List(Of insertParameterSQLite)
                        dPlayerList.Add(New insertParameterSQLite() With {.name = "@PlayerID", .value = ModGlobals.PlayerList(ModGlobals.TeamList(i).GetCurrentPlayers(j)).UniquePID})
                        dPlayerList.Add(New insertParameterSQLite() With {.name = "@PlayerName", .value = (ModGlobals.PlayerList(ModGlobals.TeamList(i).GetCurrentPlayers(j)).GetFirstName() & " " & ModGlobals.PlayerList(ModGlobals.TeamList(i).GetCurrentPlayers(j)).GetLastName())})
                        dPlayerList.Add(New insertParameterSQLite() With {.name = "@Day", .value = ModGlobals.League.GameDate})
                        dPlayerList.Add(New insertParameterSQLite() With {.name = "@Season", .value = ModGlobals.League.SeasonID})
                        dPlayerList.Add(New insertParameterSQLite() With {.name = "@Transaction", .value = "Transferred from " & ModGlobals.TeamList(i).GetSchoolName() & " on " & ModGlobals.ConvertDate(ModGlobals.League.GameDate)})
                        ' The Transactions row is written with TeamID 0, and the player's own
                        ' TeamID is also set to 0, leaving him unattached.
                        dPlayerList.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = 0})
                        sSQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) " & "VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                        ModGlobals.g_gameDB.preparedInsert(sSQL, dPlayerList)
                        .TeamID = 0
                        ' Both attitude scores go back to 100 for the player's next school.
                        .AttitudeC = 100
                        .AttitudeT = 100
                        If .Scholarship = True Then
                            .Scholarship = False
                            ' The freed scholarship is given back to the team only when
                            ' NoScholYearsLeft is 0 or less.
                            If ModGlobals.TeamList(i).NoScholYearsLeft <= 0 Then
                                ModGlobals.TeamList(i).ScholarshipsAvail = ModGlobals.TeamList(i).ScholarshipsAvail + 1
                            End If
                        End If
                        ' Without the transfer portal, the player is given InjuryID 56 with these
                        ' day values. That also keeps him out of later transfer rolls through the
                        ' eligibility check.
                        If ModGlobals.League.UseTransferPortal = False Then
                            .InjuryID = 56
                            .DayInjured = 36
                            .TimeInjured = 366
                        End If
                        .HasTransferred = True
                        ' Adds a player link and reason line to the text of the coach's email.
                        strMsg = strMsg & "<a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName() & " " & .GetLastName() & "</a>" & strReason & "<br>"
                        ' Shifts slots j+1 through NumPlayers down by one to close the gap. The
                        ' last slot is then set to 0 and the count reduced, keeping the filled
                        ' slots together at the front.
                        intListCount3 = ModGlobals.TeamList(i).NumPlayers - 1
                        m = j
                        Do Until m > intListCount3
                            ModGlobals.TeamList(i).SetCurrentPlayers(ModGlobals.TeamList(i).GetCurrentPlayers(m + 1), m)
                            m = m + 1
                        Loop
                        ' Clears each of the 15 depth chart entries that held this player, so the
                        ' chart does not point at someone no longer on the roster.
                        k = 1
                        Do
                            If ModGlobals.TeamList(i).GetDepthChart(k) = .PlayerID Then
                                ModGlobals.TeamList(i).SetDepthChart(0, k)
                            End If
                            k = k + 1
                        Loop Until k > 15
                        ModGlobals.TeamList(i).SetCurrentPlayers(0, ModGlobals.TeamList(i).NumPlayers)
                        ModGlobals.TeamList(i).NumPlayers = ModGlobals.TeamList(i).NumPlayers - 1
                        NF = New clsTransfer
                        NF.PlayerID = .PlayerID
                        ' TransferFrom stores the TeamID, which later code also uses directly as a
                        ' TeamList index.
                        NF.TransferFrom = ModGlobals.TeamList(i).TeamID
                        ModGlobals.TransferList.Add(NF)
                    End With
                    ' Undoes the coming increment so the player just shifted into slot j is
                    ' checked next. The loop bound stays at the starting roster size; slots that
                    ' now read 0 are skipped by the check above.
                    j = j - 1
                End If
                j = j + 1
            Loop
            ' CRosterSetup is run for the team only when at least one player left.
            If q > 0 Then
                rosterSetup.Initialize(ModGlobals.TeamList(i).TeamID, True)
            End If
            ' AndAlso stops CoachList(0) from being read when there is no head coach. A human head
            ' coach gets an email either way, listing departures or saying there were none.
            If ModGlobals.TeamList(i).GetCoachID(1) > 0 AndAlso ModGlobals.CoachList(ModGlobals.TeamList(i).GetCoachID(1)).IsHuman = True Then
                If q > 0 Then
                    strMsg = "Coach - I'm sorry to inform you that the following player(s) have decided" & " to transfer out of the school.<br><br>" & strMsg & "<br><br><br>Athletic Director" & "<br>" & ModGlobals.TeamList(i).GetSchoolName()
                Else
                    strMsg = "Coach - Good news for you. None of your players have decided to transfer out this year! Good luck this season." & "<br><br>" & strMsg & "<br><br><br>Athletic Director" & "<br>" & ModGlobals.TeamList(i).GetSchoolName()
                End If
                dPlayerList = New List(Of insertParameterSQLite)
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@From", .value = "Athletic Director"})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Subject", .value = "Players Transferring"})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Message", .value = strMsg})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Day", .value = 21})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@CoachID", .value = ModGlobals.CoachList(ModGlobals.TeamList(i).GetCoachID(1)).CoachID})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@ActionNeeded", .value = 0})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Read", .value = 0})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Player", .value = 0})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = ModGlobals.CoachList(ModGlobals.TeamList(i).GetCoachID(1)).TeamID})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Type", .value = "transfers"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, " & "ActionTaken, Read, Player, TeamID, Type) " & "VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded," & " @ActionTaken, @Read, @Player, @TeamID, @Type)"
                ' The email goes into that coach's own database, and the sound plays only if he is
                ' the coach currently loaded.
                ModGlobals.g_ownerDB(ModGlobals.CoachList(ModGlobals.TeamList(i).GetCoachID(1)).CoachID).preparedInsert(sSQL, dPlayerList)
                If ModGlobals.CoachList(ModGlobals.TeamList(i).GetCoachID(1)).CoachID = ModGlobals.League.CoachLoaded Then
                    PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
            i = i + 1
        Loop
        intListCount = ModGlobals.CoachList.Count()
        i = 1
        Do Until i > intListCount
            ' Only human coaches with a team and Level 1 get the session notice. The subject and
            ' text depend on whether the portal is on.
            If ModGlobals.CoachList(i).IsHuman = True And ModGlobals.CoachList(i).TeamID > 0 And ModGlobals.CoachList(i).Level = 1 Then
                If ModGlobals.League.UseTransferPortal = True Then
                    strTemp1 = "Transfer Portal Session #1"
                    strMsg = "Coach - over the next five weeks you will have opportunities to recruit" & " players who have transferred from other schools. Remember under new rules transfers" & " are able to immediately play." & " To begin transfer portal session #1 click the advance button in the left side" & " menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages.<br><br><br>" & "Athletic Director<br>" & ModGlobals.TeamList(ModGlobals.CoachList(i).TeamID).GetSchoolName()
                Else
                    strTemp1 = "Transfer Session #1"
                    strMsg = "Coach - over the next five weeks you will have opportunities to recruit" & " players who have transferred from other schools. Remember players who transfer schools are" & " required to sit out one season." & " To begin transfer recruiting session #1 click the advance button in the left side" & " menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages.<br><br><br>" & "Athletic Director<br>" & ModGlobals.TeamList(ModGlobals.CoachList(i).TeamID).GetSchoolName()
                End If

                dPlayerList = New List(Of insertParameterSQLite)
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@From", .value = "Athletic Director"})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Subject", .value = strTemp1})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Message", .value = strMsg})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Day", .value = 22})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@CoachID", .value = ModGlobals.CoachList(i).CoachID})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@ActionNeeded", .value = 0})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Read", .value = 0})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Player", .value = 0})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = ModGlobals.CoachList(i).TeamID})
                dPlayerList.Add(New insertParameterSQLite() With {.name = "@Type", .value = "transfersession"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, " & "ActionTaken, Read, Player, TeamID, Type) " & "VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded," & " @ActionTaken, @Read, @Player, @TeamID, @Type)"
                ModGlobals.g_ownerDB(ModGlobals.CoachList(i).CoachID).preparedInsert(sSQL, dPlayerList)
                If ModGlobals.CoachList(i).CoachID = ModGlobals.League.CoachLoaded Then
                    PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
            i = i + 1
        Loop

        ' The commissioner's notice goes to the commissioner database with CoachID and TeamID 0.
        ' Its subject reuses strTemp1 from the coach loop above.
        strMsg = "As Commissioner you have the ability to advance through the season. Remember that if you " & "are running a MultiPlayer league make sure you have imported all the team files prior to running any processes " & "from the email. If this is a single player league you can advance through all the " & "stages without entering the commissioner's office." & "<br><br>" & "To run transfer session #1 click the advance button in the left side menu."

        dPlayerList = New List(Of insertParameterSQLite)
        dPlayerList.Add(New insertParameterSQLite() With {.name = "@From", .value = "DDS:CB 2024 Developer"})
        dPlayerList.Add(New insertParameterSQLite() With {.name = "@Subject", .value = strTemp1})
        dPlayerList.Add(New insertParameterSQLite() With {.name = "@Message", .value = strMsg})
        dPlayerList.Add(New insertParameterSQLite() With {.name = "@Day", .value = 22})
        dPlayerList.Add(New insertParameterSQLite() With {.name = "@CoachID", .value = 0})
        dPlayerList.Add(New insertParameterSQLite() With {.name = "@ActionNeeded", .value = 0})
        dPlayerList.Add(New insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
        dPlayerList.Add(New insertParameterSQLite() With {.name = "@Read", .value = 0})
        dPlayerList.Add(New insertParameterSQLite() With {.name = "@Player", .value = 0})
        dPlayerList.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = 0})
        dPlayerList.Add(New insertParameterSQLite() With {.name = "@Type", .value = "transfersessionrun"})
        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, " & "ActionTaken, Read, Player, TeamID, Type) " & "VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded," & " @ActionTaken, @Read, @Player, @TeamID, @Type)"
        ModGlobals.g_commishDB.preparedInsert(sSQL, dPlayerList)
        'Rank and Find Top Ten Schools for Each Transfer
        intListCount = ModGlobals.TransferList.Count()
        i = 1
        ' Scores every team as a destination for each transfer. A score is the combined current
        ' and historical prestige plus RandomRange(0, 9), or that sum scaled by 0.75 or 0.5 with a
        ' smaller random add. A team that is never assigned a score keeps 0 and cannot be chosen.
        Do Until i > intListCount
            j = 1
            Do
                TransferRankList(j) = 0
                ModGlobals.TransferList(i).SetPointsSpent(0, j)
                j = j + 1
            Loop Until j > 363
            ' A high-ceiling transfer (CreditsPot 930 or more) considers any other school with
            ' combined prestige of at least 50. If a player is already in the depth chart slot
            ' matching his Position, the transfer must have more Credits than that player.
            If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).CreditsPot >= 930 Then
                intListCount2 = ModGlobals.TeamList.Count()
                j = 1
                Do Until j > intListCount2
                    If ModGlobals.TransferList(i).TransferFrom <> ModGlobals.TeamList(j).TeamID Then
                        If ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige >= 50 Then
                            ' With a GPA under 2, the destination's Academics must also be at
                            ' least 3 below the origin's. For example, an origin at 7 allows
                            ' destinations at 4 or lower.
                            If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).GPA < 2 Then
                                If ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position) > 0 Then
                                    If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > ModGlobals.PlayerList(ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position)).Credits And ModGlobals.TeamList(j).Academics <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).Academics - 3 Then
                                        TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                    End If
                                Else
                                    If ModGlobals.TeamList(j).Academics <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).Academics - 3 Then
                                        TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                    End If
                                End If
                            Else
                                If ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position) > 0 Then
                                    If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > ModGlobals.PlayerList(ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position)).Credits Then
                                        TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                    End If
                                Else
                                    TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                End If
                            End If
                        End If
                    End If
                    j = j + 1
                Loop
            Else
                intListCount2 = ModGlobals.TeamList.Count()
                j = 1
                Do Until j > intListCount2
                    ' Other transfers only consider schools whose combined prestige is at most 5
                    ' above the origin's. An origin at 60 allows 65 but not 66.
                    If ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).CurrentPrestige + ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).HistoricalPrestige + 5 Then
                        If ModGlobals.TransferList(i).TransferFrom <> ModGlobals.TeamList(j).TeamID Then
                            ' A destination in a state close to the player's home state gets full
                            ' or 0.75 scores. Distant schools get full or 0.5 scores, and if the
                            ' GPA is under 2 they almost always need the 3-point academic gap.
                            If ModGlobals.GetCloseStates(ModGlobals.TeamList(j).GetState(), ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).GetHomeState()) = True Then
                                If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).GPA < 2 Then
                                    If ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position) > 0 Then
                                        If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > ModGlobals.PlayerList(ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position)).Credits And ModGlobals.TeamList(j).Academics <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).Academics - 3 Then
                                            TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                        ElseIf ModGlobals.TeamList(j).GetDepthChart(10) > 0 Then
                                            If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > ModGlobals.PlayerList(ModGlobals.TeamList(j).GetDepthChart(10)).Credits And ModGlobals.TeamList(j).Academics <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).Academics - 3 Then
                                                TransferRankList(j) = Int((ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige) * 0.75) + ModGlobals.RandomRange(0, 7)
                                            End If
                                        Else
                                            If ModGlobals.TeamList(j).Academics <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).Academics - 3 Then
                                                TransferRankList(j) = Int((ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige) * 0.75) + ModGlobals.RandomRange(0, 7)
                                            End If
                                        End If
                                    Else
                                        TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                    End If
                                Else
                                    If ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position) > 0 Then
                                        If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > ModGlobals.PlayerList(ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position)).Credits Then
                                            TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                        Else
                                            If ModGlobals.TeamList(j).GetDepthChart(10) > 0 Then
                                                If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > ModGlobals.PlayerList(ModGlobals.TeamList(j).GetDepthChart(10)).Credits Then
                                                    TransferRankList(j) = Int((ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige) * 0.75) + ModGlobals.RandomRange(0, 7)
                                                End If
                                            Else
                                                TransferRankList(j) = Int((ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige) * 0.75) + ModGlobals.RandomRange(0, 7)
                                            End If
                                        End If
                                    Else
                                        TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                    End If
                                End If
                            Else
                                If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).GPA < 2 Then
                                    If ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position) > 0 Then
                                        If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > ModGlobals.PlayerList(ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position)).Credits And ModGlobals.TeamList(j).Academics <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).Academics - 3 Then
                                            TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                        ElseIf ModGlobals.TeamList(j).GetDepthChart(10) > 0 Then
                                            If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > ModGlobals.PlayerList(ModGlobals.TeamList(j).GetDepthChart(10)).Credits And ModGlobals.TeamList(j).Academics <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).Academics - 3 Then
                                                TransferRankList(j) = Int((ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige) * 0.5) + ModGlobals.RandomRange(0, 6)
                                            End If
                                        Else
                                            If ModGlobals.TeamList(j).Academics <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).Academics - 3 Then
                                                TransferRankList(j) = Int((ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige) * 0.5) + ModGlobals.RandomRange(0, 6)
                                            End If
                                        End If
                                    Else
                                        If ModGlobals.TeamList(j).Academics <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).Academics - 3 Then
                                            TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                        ElseIf ModGlobals.TeamList(j).GetDepthChart(10) > 0 Then
                                            If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > ModGlobals.PlayerList(ModGlobals.TeamList(j).GetDepthChart(10)).Credits And ModGlobals.TeamList(j).Academics <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).Academics - 3 Then
                                                TransferRankList(j) = Int((ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige) * 0.5) + ModGlobals.RandomRange(0, 6)
                                            End If
                                        Else
                                            If ModGlobals.TeamList(j).Academics <= ModGlobals.TeamList(ModGlobals.TransferList(i).TransferFrom).Academics - 3 Then
                                                TransferRankList(j) = Int((ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige) * 0.5) + ModGlobals.RandomRange(0, 6)
                                            End If
                                        End If
                                    End If
                                Else
                                    If ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position) > 0 Then
                                        If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > ModGlobals.PlayerList(ModGlobals.TeamList(j).GetDepthChart(ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Position)).Credits Then
                                            TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                        ElseIf ModGlobals.TeamList(j).GetDepthChart(10) > 0 Then
                                            If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > ModGlobals.PlayerList(ModGlobals.TeamList(j).GetDepthChart(10)).Credits Then
                                                TransferRankList(j) = Int((ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige) * 0.5) + ModGlobals.RandomRange(0, 6)
                                            End If
                                        Else
                                            TransferRankList(j) = Int((ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige) * 0.5) + ModGlobals.RandomRange(0, 6)
                                        End If
                                    Else
                                        TransferRankList(j) = ModGlobals.TeamList(j).CurrentPrestige + ModGlobals.TeamList(j).HistoricalPrestige + ModGlobals.RandomRange(0, 9)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    j = j + 1
                Loop
            End If
            ' Picks ten schools one after another by taking the highest remaining score. Ties go
            ' to the lower index because the test is strict >, and each pick is set to -1 so it is
            ' not picked again.
            j = 1
            Do
                highScore = 0
                rankingPosition = 0
                intListCount3 = ModGlobals.TeamList.Count()
                k = 1
                Do Until k > intListCount3
                    If TransferRankList(k) > highScore Then
                        highScore = TransferRankList(k)
                        rankingPosition = k
                    End If
                    k = k + 1
                Loop
                ' SetTopTen stores the TeamList index. If fewer than ten teams scored above 0, the
                ' remaining picks are 0.
                ModGlobals.TransferList(i).SetTopTen(rankingPosition, j)
                TransferRankList(rankingPosition) = -1
                j = j + 1
            Loop Until j > 10
            i = i + 1
        Loop

        ' Clears the 25 places before the top transfers are picked.
        j = 1
        Do
            tempRank(j) = 0
            j = j + 1
        Loop Until j > 25
        j = 1
        ' Each pass takes the transfer with the highest Credits not already placed. Because the
        ' test is strictly greater than a starting value of 0, a player with 0 Credits is never
        ' placed, and ties go to the earlier transfer.
        Do
            tempStart = 0
            tempEnd = 0
            intListCount = ModGlobals.TransferList.Count()
            i = 1
            Do Until i > intListCount
                If ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits > tempStart Then
                    result = True
                    k = 1
                    ' Checks all 25 places, so a player already placed is skipped even if he still
                    ' has the highest Credits.
                    Do
                        If tempRank(k) = ModGlobals.TransferList(i).PlayerID Then
                            result = False
                        End If
                        k = k + 1
                    Loop Until k > 25
                    If result = True Then
                        tempStart = ModGlobals.PlayerList(ModGlobals.TransferList(i).PlayerID).Credits
                        tempEnd = ModGlobals.TransferList(i).PlayerID
                    End If
                End If
                i = i + 1
            Loop
            ' When no transfer is left to place, the place keeps its 0.
            If tempEnd > 0 Then
                tempRank(j) = tempEnd
            End If
            j = j + 1
        Loop Until j > 25

        'save the transfer rankings
        ModGlobals.g_gameDB.executeSQL("DELETE FROM TransferPrev")
        j = 1
        Do
            intListCount = ModGlobals.TransferList.Count()
            i = 1
            Do Until i > intListCount
                ' tempRank holds PlayerIDs, which are used here as PlayerList indexes, matching
                ' how TransferList entries are looked up above.
                If ModGlobals.TransferList(i).PlayerID = ModGlobals.PlayerList(tempRank(j)).PlayerID Then
                    dPlayerList = New List(Of insertParameterSQLite)
                    ' Only the first five of the ten picked schools are saved with each ranked
                    ' transfer.
                    dPlayerList.Add(New insertParameterSQLite() With {.name = "@Rank", .value = j})
                    dPlayerList.Add(New insertParameterSQLite() With {.name = "@PlayerID", .value = ModGlobals.PlayerList(tempRank(j)).PlayerID})
                    dPlayerList.Add(New insertParameterSQLite() With {.name = "@TransferFrom", .value = ModGlobals.TransferList(i).TransferFrom})
                    dPlayerList.Add(New insertParameterSQLite() With {.name = "@School1", .value = ModGlobals.TransferList(i).GetTopTen(1)})
                    dPlayerList.Add(New insertParameterSQLite() With {.name = "@School2", .value = ModGlobals.TransferList(i).GetTopTen(2)})
                    dPlayerList.Add(New insertParameterSQLite() With {.name = "@School3", .value = ModGlobals.TransferList(i).GetTopTen(3)})
                    dPlayerList.Add(New insertParameterSQLite() With {.name = "@School4", .value = ModGlobals.TransferList(i).GetTopTen(4)})
                    dPlayerList.Add(New insertParameterSQLite() With {.name = "@School5", .value = ModGlobals.TransferList(i).GetTopTen(5)})
                    sSQL = "INSERT INTO TransferPrev (Rank, PlayerID, TransferFrom, School1, School2, School3, School4, School5) " & "VALUES (@Rank, @PlayerID, @TransferFrom, @School1, @School2, @School3, @School4, @School5)"
                    ModGlobals.g_gameDB.preparedInsert(sSQL, dPlayerList)
                End If
                i = i + 1
            Loop
            j = j + 1
        Loop Until j > 25

    End Sub
End Class
