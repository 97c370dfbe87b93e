Option Explicit On

Imports System.Drawing

Partial Public Class dayschedule
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Builds the user's conference table as a three-column HTML grid and writes it into the sim
    ''' area. Before game date 239 it shows overall records; from then on it shows conference
    ''' records.
    ''' </summary>
    Private Sub SetupConfStandings()
        Dim strRank As String
        Dim intRank As Integer
        ' strTeam collects the markup for the whole grid, and it is written to the page in one
        ' call at the end.
        Dim strTeam As String
        ' strColor holds the HTML form of each team's stored primary color. It is rebuilt for
        ' every team row.
        Dim strColor As String
        ' iDivCount counts the teams found in the division being built, and it is also the sort
        ' length passed to OrderTeams.
        Dim iDivCount As Integer

        ' The conference comes from the loaded user's coach, through that coach's team.
        ' ConferenceLoaded is not read here, so this table always shows the user's own conference.
        Dim iConf As Integer = TeamList.Item(CoachList.Item(UserLoaded).TeamID).ConferenceID

        ' The same GameDate test repeats wherever records are read or printed, so the header, the
        ' sort keys and the printed numbers all switch together. Changing the threshold means
        ' changing every one of those tests.
        If League.GameDate < 239 Then
            g_webUI.html("#simareastandingsheader", "TEAM RECORDS", False)
        Else
            g_webUI.html("#simareastandingsheader", "CONF STANDINGS", False)
        End If

        ' Each team adds exactly three cells (name, W, L), so the grid wraps after every third
        ' cell into one row per team. Any added cell must come with two others, or every later row
        ' shifts.
        strTeam = "<div class='ui three column grid'>"

        ' The header uses the same three cells as a team row, so it fills the first grid row.
        strTeam += "<div class='ui column' style='width:165px'><h5 style='color:white'>TEAM</h5></div>"
        strTeam += "<div class='ui column' style='width:30px; margin-left:-5px'><h5 style='color:white'>W</h5></div>"
        strTeam += "<div class='ui column' style='width:30px'><h5 style='color:white'>L</h5></div>"

        ' A team with no conference gets only the header row.
        If iConf > 0 Then

            ' With more than one division, only divisions 1 and 2 are drawn, so teams with any
            ' other DivisionID are left out.
            If ConferenceList.Item(iConf).NumDiv = 1 Then

                ' intTeamID, intWins, intLosses and intWinPct are class-level arrays shared with
                ' OrderTeams. This loop loads them from slot 1 in conference order, and OrderTeams
                ' then reorders them in place.
                For iCount = 1 To ConferenceList.Item(iConf).NumTeams
                    ' The stored TeamID is what the display loop later uses as the TeamList key.
                    intTeamID(iCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).TeamID
                    If League.GameDate < 239 Then
                        intWins(iCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).Wins
                        intLosses(iCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).Losses
                    Else
                        intWins(iCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).ConfWins
                        intLosses(iCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).ConfLosses
                    End If
                    ' This guards the division for a team with no games. That team gets a win
                    ' percentage of 0 for the tie-break.
                    If intWins(iCount) + intLosses(iCount) > 0 Then
                        ' CInt rounds halves to even, so 7-5 gives 58 and 1-7 (12.5) gives 12.
                        intWinPct(iCount) = CInt(intWins(iCount) / (intWins(iCount) + intLosses(iCount)) * 100)
                    Else
                        intWinPct(iCount) = 0
                    End If
                Next iCount

                ' Sorting starts at slot 1, matching the slots filled above.
                OrderTeams(ConferenceList.Item(iConf).NumTeams, 1)

                ' This walks the slots in the order OrderTeams left them, so slot 1 is the leader.
                For iCount = 1 To ConferenceList.Item(iConf).NumTeams
                    ' Only the ID comes from the sorted arrays. The printed wins and losses are
                    ' read again from the team record, using the same GameDate switch as the sort
                    ' keys.
                    With TeamList.Item(intTeamID(iCount))
                        ' A Rank above 0 adds a prefix. For example, rank 7 gives "#7 " before the
                        ' school name.
                        If .Rank > 0 Then
                            strRank = "#" & .Rank & " " & .GetSchoolName
                        Else
                            strRank = .GetSchoolName
                        End If
                        ' FromOle reads the stored OLE color, and ToHtml can return a known name
                        ' such as "Black" instead of hex, so both forms are checked below.
                        strColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle((.PrimeColor)))
                        If strColor = "Black" Or strColor = "black" Or strColor = "#000000" Then
                            ' Pure black becomes dark grey before it is passed to LightenColor.
                            strColor = "#333333"
                        End If

                        strTeam += "<div class='ui column' style='width:165px; margin-top:-20px'>"
                        ' The label background is the team color after LightenColor with 0.15. The
                        ' returned string goes into the style attribute unchanged.
                        strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:" & LightenColor(strColor, 0.15) & "'><b>" & strRank & "</b></div>"
                        strTeam += "</div>"

                        If League.GameDate < 239 Then
                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px; margin-left:-10px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .Wins & "</b></div>"
                            strTeam += "</div>"

                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .Losses & "</b></div>"
                            strTeam += "</div>"
                        Else
                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px; margin-left:-10px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .ConfWins & "</b></div>"
                            strTeam += "</div>"

                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .ConfLosses & "</b></div>"
                            strTeam += "</div>"
                        End If

                    End With
                Next

            Else
                ' The two empty cells after the division name keep the three-column grid aligned
                ' for the rows that follow.
                strTeam += "<div class='ui column' style='width:165px; margin-top:-20px'>"
                ' Division 1's name is drawn as its own three-cell row above that division's
                ' teams.
                strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & ConferenceList.Item(iConf).GetDivName(1) & "</b></div>"
                strTeam += "</div>"
                strTeam += "<div class='ui column' style='width:30px; margin-top:-20px; margin-left:-10px'>"
                strTeam += "</div>"
                strTeam += "<div class='ui column' style='width:30px; margin-top:-20px'>"
                strTeam += "</div>"

                ' The arrays are reused for each division. Only slots 1 to iDivCount are refilled
                ' and sorted, so entries past that count are stale.
                iDivCount = 0
                ' This scans every conference team and packs those with DivisionID 1 into slots
                ' from 1, in conference order. For example, teams in divisions 2, 1, 1, 2 fill
                ' slots 1 and 2 with the second and third teams.
                For iCount = 1 To ConferenceList.Item(iConf).NumTeams
                    If TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).DivisionID = 1 Then
                        iDivCount += 1
                        intTeamID(iDivCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).TeamID
                        If League.GameDate < 239 Then
                            intWins(iDivCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).Wins
                            intLosses(iDivCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).Losses
                        Else
                            intWins(iDivCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).ConfWins
                            intLosses(iDivCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).ConfLosses
                        End If
                        If intWins(iDivCount) + intLosses(iDivCount) > 0 Then
                            intWinPct(iDivCount) = CInt(intWins(iDivCount) / (intWins(iDivCount) + intLosses(iDivCount)) * 100)
                        Else
                            intWinPct(iDivCount) = 0
                        End If
                    End If
                Next iCount

                ' Only iDivCount slots are sorted. With no teams in the division the count is 0,
                ' OrderTeams loops over nothing, and only the heading row is drawn.
                OrderTeams(iDivCount, 1)

                ' These rows are drawn before division 2 is gathered, because the next pass
                ' overwrites the same slots.
                For iCount = 1 To iDivCount
                    With TeamList.Item(intTeamID(iCount))
                        If .Rank > 0 Then
                            strRank = "#" & .Rank & " " & .GetSchoolName
                        Else
                            strRank = .GetSchoolName
                        End If
                        ' In this branch the translated color goes to LightenColor without the
                        ' black-to-grey swap used in the single-division branch.
                        strColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle((.PrimeColor)))

                        strTeam += "<div class='ui column' style='width:165px; margin-top:-20px'>"
                        strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:" & LightenColor(strColor, 0.15) & "'><b>" & strRank & "</b></div>"
                        strTeam += "</div>"

                        If League.GameDate < 239 Then
                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px; margin-left:-10px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .Wins & "</b></div>"
                            strTeam += "</div>"

                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .Losses & "</b></div>"
                            strTeam += "</div>"
                        Else
                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px; margin-left:-10px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .ConfWins & "</b></div>"
                            strTeam += "</div>"

                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .ConfLosses & "</b></div>"
                            strTeam += "</div>"
                        End If

                    End With
                Next

                ' Division 2's heading row follows the last division 1 team row.
                strTeam += "<div class='ui column' style='width:165px; margin-top:-20px'>"
                strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & ConferenceList.Item(iConf).GetDivName(2) & "</b></div>"
                strTeam += "</div>"
                strTeam += "<div class='ui column' style='width:30px; margin-top:-20px; margin-left:-10px'>"
                strTeam += "</div>"
                strTeam += "<div class='ui column' style='width:30px; margin-top:-20px'>"
                strTeam += "</div>"

                ' Counting restarts so division 2 overwrites the slots division 1 used.
                iDivCount = 0
                ' This packs teams the same way as division 1, now keeping those with DivisionID
                ' 2.
                For iCount = 1 To ConferenceList.Item(iConf).NumTeams
                    If TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).DivisionID = 2 Then
                        iDivCount += 1
                        intTeamID(iDivCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).TeamID
                        If League.GameDate < 239 Then
                            intWins(iDivCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).Wins
                            intLosses(iDivCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).Losses
                        Else
                            intWins(iDivCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).ConfWins
                            intLosses(iDivCount) = TeamList.Item(ConferenceList.Item(iConf).GetTeams(iCount)).ConfLosses
                        End If
                        If intWins(iDivCount) + intLosses(iDivCount) > 0 Then
                            intWinPct(iDivCount) = CInt(intWins(iDivCount) / (intWins(iDivCount) + intLosses(iDivCount)) * 100)
                        Else
                            intWinPct(iDivCount) = 0
                        End If
                    End If
                Next iCount

                ' Division 2 is sorted on its own, so its games behind are measured against its
                ' own leader.
                OrderTeams(iDivCount, 1)

                For iCount = 1 To iDivCount
                    With TeamList.Item(intTeamID(iCount))
                        If .Rank > 0 Then
                            strRank = "#" & .Rank & " " & .GetSchoolName
                        Else
                            strRank = .GetSchoolName
                        End If
                        strColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle((.PrimeColor)))

                        strTeam += "<div class='ui column' style='width:165px; margin-top:-20px'>"
                        strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:" & LightenColor(strColor, 0.15) & "'><b>" & strRank & "</b></div>"
                        strTeam += "</div>"

                        If League.GameDate < 239 Then
                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px; margin-left:-10px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .Wins & "</b></div>"
                            strTeam += "</div>"

                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .Losses & "</b></div>"
                            strTeam += "</div>"
                        Else
                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px; margin-left:-10px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .ConfWins & "</b></div>"
                            strTeam += "</div>"

                            strTeam += "<div class='ui column' style='width:30px; margin-top:-20px'>"
                            strTeam += "<div class='ui tiny fluid label' style='color:white; background-color:transparent'><b>" & .ConfLosses & "</b></div>"
                            strTeam += "</div>"
                        End If

                    End With
                Next
            End If
        End If

        ' This closes the grid div opened before the header row, on every path, including a team
        ' with no conference.
        strTeam += "</div>"

        ' The finished markup replaces the contents of #simareastandings in one call.
        g_webUI.html("#simareastandings", strTeam, False)
    End Sub

    ''' <summary>
    ''' Orders slots intFirstNum onward by games behind. Ties go to the higher win percentage, then
    ''' the larger wins-minus-losses margin, then head-to-head points. varGB holds each team's games
    ''' behind the team in the first slot.
    ''' </summary>
    Private Sub OrderTeams(intTotalNum As Integer, intFirstNum As Integer)
        ' iTemp holds the size of a tied group during the tie-breaker stage.
        Dim iTemp As Integer
        Dim iOne As Integer
        Dim iTwo As Integer

        ' Games behind is measured against whoever currently sits in the first slot.
        varGB(intFirstNum) = 0
        '
        ' FIND GAMES BEHIND
        '
        For iOne = intFirstNum + 1 To intFirstNum + intTotalNum - 1
            ' Example: leader 10-2, team 7-5 gives (10-7)/2 + (5-2)/2 = 3.0 games behind.
            varGB(iOne) = (intWins(intFirstNum) - intWins(iOne)) / 2 + (intLosses(iOne) - intLosses(intFirstNum)) / 2
        Next iOne
        '
        ' ORDER BY GAMES BEHIND
        '
        For iOne = 1 To intTotalNum
            ' One bubble pass, comparing each adjacent pair. All five arrays must be swapped
            ' together, or a team's ID drifts away from its record.
            For iTwo = intFirstNum To (intFirstNum + intTotalNum - 2)
                ' A team with strictly more games behind moves down. Running intTotalNum passes
                ' over adjacent pairs is enough for a bubble sort of that many slots, so the order
                ' ends from fewest to most games behind.
                If varGB(iTwo) > varGB(iTwo + 1) Then
                    ' Slot 50 of each array is scratch space for swaps. The shared arrays must
                    ' reach index 50, and real teams must stay below slot 50 or a swap overwrites
                    ' one.
                    varGB(50) = varGB(iTwo)
                    varGB(iTwo) = varGB(iTwo + 1)
                    varGB(iTwo + 1) = varGB(50)
                    intWinPct(50) = intWinPct(iTwo)
                    intWinPct(iTwo) = intWinPct(iTwo + 1)
                    intWinPct(iTwo + 1) = intWinPct(50)
                    intTeamID(50) = intTeamID(iTwo)
                    intTeamID(iTwo) = intTeamID(iTwo + 1)
                    intTeamID(iTwo + 1) = intTeamID(50)
                    intLosses(50) = intLosses(iTwo)
                    intLosses(iTwo) = intLosses(iTwo + 1)
                    intLosses(iTwo + 1) = intLosses(50)
                    intWins(50) = intWins(iTwo)
                    intWins(iTwo) = intWins(iTwo + 1)
                    intWins(iTwo + 1) = intWins(50)
                ElseIf varGB(iTwo) = varGB(iTwo + 1) Then
                    ' Among teams with equal games behind, the lower win percentage moves down.
                    If intWinPct(iTwo) < intWinPct(iTwo + 1) Then
                        varGB(50) = varGB(iTwo)
                        varGB(iTwo) = varGB(iTwo + 1)
                        varGB(iTwo + 1) = varGB(50)
                        intWinPct(50) = intWinPct(iTwo)
                        intWinPct(iTwo) = intWinPct(iTwo + 1)
                        intWinPct(iTwo + 1) = intWinPct(50)
                        intTeamID(50) = intTeamID(iTwo)
                        intTeamID(iTwo) = intTeamID(iTwo + 1)
                        intTeamID(iTwo + 1) = intTeamID(50)
                        intLosses(50) = intLosses(iTwo)
                        intLosses(iTwo) = intLosses(iTwo + 1)
                        intLosses(iTwo + 1) = intLosses(50)
                        intWins(50) = intWins(iTwo)
                        intWins(iTwo) = intWins(iTwo + 1)
                        intWins(iTwo + 1) = intWins(50)
                    End If
                End If

                ' This runs after the swaps above on the same pair, so a pair with equal win
                ' percentage is then ordered by the larger wins-minus-losses margin.
                If intWinPct(iTwo) = intWinPct(iTwo + 1) Then
                    ' For example, 6-2 and 9-3 both give 75, with margins of 4 and 6, so the 9-3
                    ' team moves up.
                    If intWins(iTwo) - intLosses(iTwo) < intWins(iTwo + 1) - intLosses(iTwo + 1) Then
                        varGB(50) = varGB(iTwo)
                        varGB(iTwo) = varGB(iTwo + 1)
                        varGB(iTwo + 1) = varGB(50)
                        intWinPct(50) = intWinPct(iTwo)
                        intWinPct(iTwo) = intWinPct(iTwo + 1)
                        intWinPct(iTwo + 1) = intWinPct(50)
                        intTeamID(50) = intTeamID(iTwo)
                        intTeamID(iTwo) = intTeamID(iTwo + 1)
                        intTeamID(iTwo + 1) = intTeamID(50)
                        intLosses(50) = intLosses(iTwo)
                        intLosses(iTwo) = intLosses(iTwo + 1)
                        intLosses(iTwo + 1) = intLosses(50)
                        intWins(50) = intWins(iTwo)
                        intWins(iTwo) = intWins(iTwo + 1)
                        intWins(iTwo + 1) = intWins(50)
                    End If
                End If

            Next iTwo
        Next iOne

        ' The leader may have changed during sorting, so games behind are measured again from the
        ' new first slot before ties are detected.
        varGB(intFirstNum) = 0
        '
        ' FIND GAMES BEHIND
        '
        For iOne = intFirstNum + 1 To intFirstNum + intTotalNum - 1
            ' These values are measured from the sorted slot 1. If the sort moved a 9-3 team ahead
            ' of a 10-4 team, the 10-4 team is now (9-10)/2 + (4-3)/2 = 0 behind, which makes it a
            ' tie for the next stage.
            varGB(iOne) = (intWins(intFirstNum) - intWins(iOne)) / 2 + (intLosses(iOne) - intLosses(intFirstNum)) / 2
        Next iOne
        '
        ' order by tie-breaker record
        '
        For iOne = 1 To intTotalNum - 1
            ' Teams with equal games behind are adjacent after the sort, so iTemp counts the tied
            ' group starting at iOne, including iOne.
            If varGB(iOne) = varGB(iOne + 1) Then
                ' iTemp starts at 1 to count slot iOne itself.
                iTemp = 1
                ' This stage indexes from slot 1 up to intTotalNum, which lines up with the filled
                ' slots when intFirstNum is 1, as every call in this class passes. Every later
                ' slot whose games behind equal slot iOne's is counted, and the group is then
                ' taken as slots iOne to iOne + iTemp - 1.
                For iTwo = iOne + 1 To intTotalNum
                    If varGB(iOne) = varGB(iTwo) Then
                        iTemp = iTemp + 1
                    End If
                Next iTwo
                '
                ' calc pts
                '
                For iTwo = 1 To 50
                    ' Every slot is cleared, including scratch slot 50, so points from an earlier
                    ' tied group or an earlier call don't carry over.
                    iTiePoints(iTwo) = 0
                Next iTwo

                ' iFour is the position within the group, so slot iOne + iFour - 1 is the team
                ' whose points are being summed.
                For iFour = 1 To iTemp
                    ' Only schedule days 43 to 112 count toward head-to-head points.
                    For iFive = 43 To 112
                        ' ScheduleList(day) holds that day's games, indexed from 1.
                        For iSix = 1 To ScheduleList(iFive).Count
                            ' A tied team earns its own score from each game it played against
                            ' another team in the same tied group. Games against teams outside the
                            ' group add nothing.
                            If ScheduleList(iFive).Item(iSix).Home = intTeamID(iOne + iFour - 1) Then
                                ' iSeven runs over the group's members. Skipping iSeven = iFour
                                ' stops a team from being matched against itself.
                                For iSeven = 1 To iTemp
                                    If iSeven <> iFour Then
                                        If ScheduleList(iFive).Item(iSix).Visitor = intTeamID(iOne + iSeven - 1) Then
                                            ' Points are points scored, not wins. If A beats B
                                            ' 70-65 at home and loses 60-62 away, A gets 70 + 60 =
                                            ' 130 and B gets 65 + 62 = 127, so A is placed first.
                                            iTiePoints(iOne + iFour - 1) += ScheduleList(iFive).Item(iSix).HomeScore
                                        End If
                                    End If
                                Next iSeven
                            ElseIf ScheduleList(iFive).Item(iSix).Visitor = intTeamID(iOne + iFour - 1) Then
                                For iSeven = 1 To iTemp
                                    If iSeven <> iFour Then
                                        If ScheduleList(iFive).Item(iSix).Home = intTeamID(iOne + iSeven - 1) Then
                                            ' The visitor branch mirrors the home branch and adds
                                            ' the visitor's own score.
                                            iTiePoints(iOne + iFour - 1) += ScheduleList(iFive).Item(iSix).VisitorScore
                                        End If
                                    End If
                                Next iSeven
                            End If
                        Next iSix
                    Next iFive
                Next iFour

                ' Sorts the tied group by tie points, highest first. Each team's points move with
                ' its record and ID.
                For iThree = iOne To iOne + iTemp - 1
                    ' Slot iThree is compared with each group slot up to itself and swapped when
                    ' it has strictly more points. This leaves slots iOne to iThree in descending
                    ' order after each pass, and teams with equal points are never swapped with
                    ' each other.
                    For iFour = iOne To iThree
                        If iTiePoints(iThree) > iTiePoints(iFour) Then
                            ' Slot 50 is scratch here too, so iTiePoints must also reach index 50.
                            iTiePoints(50) = iTiePoints(iThree)
                            iTiePoints(iThree) = iTiePoints(iFour)
                            iTiePoints(iFour) = iTiePoints(50)
                            varGB(50) = varGB(iThree)
                            varGB(iThree) = varGB(iFour)
                            varGB(iFour) = varGB(50)
                            intWinPct(50) = intWinPct(iThree)
                            intWinPct(iThree) = intWinPct(iFour)
                            intWinPct(iFour) = intWinPct(50)
                            intTeamID(50) = intTeamID(iThree)
                            intTeamID(iThree) = intTeamID(iFour)
                            intTeamID(iFour) = intTeamID(50)
                            intLosses(50) = intLosses(iThree)
                            intLosses(iThree) = intLosses(iFour)
                            intLosses(iFour) = intLosses(50)
                            intWins(50) = intWins(iThree)
                            intWins(iThree) = intWins(iFour)
                            intWins(iFour) = intWins(50)
                        End If
                    Next iFour
                Next iThree
                ' Skips the rest of the tied group. The For loop then adds one more, so the next
                ' check starts just past the group.
                iOne = iOne + iTemp - 1
            End If
        Next iOne

        ' The tie-breaker can reorder the first slot, so games behind are measured once more for
        ' display.
        varGB(intFirstNum) = 0
        '
        ' FIND GAMES BEHIND
        '
        For iOne = intFirstNum + 1 To intFirstNum + intTotalNum - 1
            ' This final set of values is what the arrays hold on return. SetupConfStandings reads
            ' only the team IDs from the sorted arrays, not varGB.
            varGB(iOne) = (intWins(intFirstNum) - intWins(iOne)) / 2 + (intLosses(iOne) - intLosses(intFirstNum)) / 2
        Next iOne

    End Sub

End Class
