' Reassigns teams among conferences at season end, in one of two modes, and emails the result to
' every human coach. If conference movement is allowed and the league has no relegation, a team
' whose combined current and historical prestige reaches twice its conference's prestige moves to
' the most prestigious conference it qualifies for. It moves either outright or by swapping places
' with a same-region independent, and afterwards the strongest independent may also move up. In a
' relegation league, each conference is ranked by wins, ties are broken by head-to-head results,
' points and RPI, and the top and bottom finishers shift one conference ID up or down.
' ConferenceList and TeamList are changed in place and are looked up both by loop position and by
' ID, so an ID must equal its list position. Each move adds one line ending in "<br>" to msg
' before any email row is written.
Option Strict Off
Option Explicit On
Imports ElectricUI.Au.DataAccess
Partial Public Class CEndSeason

    Private Sub MoveTeams()

        Dim i, j, h, k, m, NewPrestige, NewConference, SchoolRegion, Team As Integer
        Dim SameRegionCount, Independent As Integer
        Dim Located As Boolean
        Dim bPrestigeOK As Boolean
        ' Replaced with a fresh list for each human coach before that coach's email parameters are
        ' added, so parameters never carry over between coaches.
        Dim InsertList As New List(Of insertParameterSQLite)
        Dim msg As String
        msg = ""
        ' Standings work arrays, 1-based with slot 0 unused. Teams and Wins stay paired by index
        ' through every sort and tie-break swap.
        Dim Teams(18) As Integer
        Dim Wins(18) As Integer
        Dim Temp As Integer
        Dim t1, t2, t3, j3 As Integer
        ' New ConferenceID for each team, indexed by TeamID. The bound means TeamList.Count must
        ' not exceed 363 in a relegation league.
        Dim msTeam(363) As Integer
        Dim champ As Integer
        Dim schedid As Integer
        Dim nwin As Boolean

        ' Set by any move in the movement mode. It gates both the notification emails and the
        ' non-conference rival reset, so neither happens in a season with no moves.
        Dim team_has_moved = False

        ' When movement is off and the league is not a relegation league, the Else branch finds
        ' IsRelegationLeague false and the routine changes nothing.
        If League.AllowConfMove And League.IsRelegationLeague = False Then

            ' Finds the independents' ConferenceID by abbreviation; if several match, the last one
            ' wins. If none match, Independent stays 0, which disables the swap branch and the
            ' final independent promotion.
            For i = 1 To ConferenceList.Count
                If ConferenceList.Item(i).GetConfAbbrev = "Ind" Then Independent = ConferenceList.Item(i).ConferenceID
            Next i

            For i = 1 To ConferenceList.Count
                ' Source conferences exclude independents and the Ivy and Academia conferences,
                ' and hold at most 12 teams, so after one team leaves a source has at most 11.
                If ConferenceList.Item(i).GetConfAbbrev <> "Ind" And ConferenceList.Item(i).GetConfAbbrev <> "Ivy" And ConferenceList.Item(i).GetConfAbbrev <> "Academia" And ConferenceList.Item(i).NumTeams <= 12 Then

                    ' k tracks the live team count while teams leave. The For bound was fixed at
                    ' loop entry, so m can still run past the shrunken count.
                    k = ConferenceList.Item(i).NumTeams

                    For m = 1 To k
                        bPrestigeOK = False
                        ' Guards the trailing slots after a removal. The loop still runs to the
                        ' original k, but those slots were cleared, so bPrestigeOK stays False for
                        ' them and nothing happens.
                        If m <= k Then
                            ' Only a team that outgrows its conference looks for a new one.
                            ' Example: conference prestige 6 needs current plus historical
                            ' prestige of at least 12.
                            If TeamList.Item(ConferenceList.Item(i).GetTeams(m)).CurrentPrestige + TeamList.Item(ConferenceList.Item(i).GetTeams(m)).HistoricalPrestige >= ConferenceList.Item(i).Prestige * 2 Then bPrestigeOK = True
                        End If
                        If bPrestigeOK = True Then
                            Team = TeamList.Item(ConferenceList.Item(i).GetTeams(m)).TeamID
                            SchoolRegion = GetRegionByGroup(TeamList.Item(ConferenceList.Item(i).GetTeams(m)).GetState)
                            ' The team's own conference is the default choice and its prestige is
                            ' the bar. NewConference still equal to the team's ConferenceID after
                            ' the scan means no move.
                            NewPrestige = ConferenceList.Item(i).Prestige
                            NewConference = ConferenceList.Item(i).ConferenceID
                            'conf picker ***********************
                            For j = 1 To ConferenceList.Count
                                Located = False
                                bPrestigeOK = False
                                ' A candidate must beat the best prestige found so far and have
                                ' room for one more team. Because the bar rises with each accepted
                                ' candidate, the pick is the highest-prestige qualifying
                                ' conference, and among equal prestige the first one scanned.
                                ' Independents are not excluded as targets here.
                                If ConferenceList.Item(j).Prestige > NewPrestige And ConferenceList.Item(j).NumTeams < 12 And ConferenceList.Item(j).GetConfAbbrev <> "Ivy" And ConferenceList.Item(j).GetConfAbbrev <> "Academia" Then

                                    'Prestige check(75%) ---------------
                                    If TeamList.Item(ConferenceList.Item(i).GetTeams(m)).CurrentPrestige + TeamList.Item(ConferenceList.Item(i).GetTeams(m)).HistoricalPrestige >= ConferenceList.Item(j).Prestige * 0.75 Then bPrestigeOK = True

                                    'region presence check -------------
                                    SameRegionCount = 0
                                    ' The team qualifies for a target only if its combined
                                    ' prestige is at least 75% of the target's prestige (example:
                                    ' target 16 needs 12) and at least three target members are in
                                    ' its region.
                                    For h = 1 To ConferenceList.Item(j).NumTeams
                                        If GetRegionByGroup(TeamList.Item(ConferenceList.Item(j).GetTeams(h)).GetState) = SchoolRegion Then SameRegionCount = SameRegionCount + 1
                                    Next h
                                    If SameRegionCount >= 3 Then Located = True

                                End If

                                'set values
                                If bPrestigeOK = True And Located = True Then   'removed PrestigeOK Testing
                                    NewPrestige = ConferenceList.Item(j).Prestige
                                    NewConference = ConferenceList.Item(j).ConferenceID
                                End If
                            Next j

                            ' Team holds a TeamID, so TeamList.Item(Team) is a lookup by ID even
                            ' though m is a slot position.
                            If NewConference <> TeamList.Item(Team).ConferenceID Then

                                ' An outright move happens only if the source conference keeps at
                                ' least 8 teams afterwards; otherwise the team moves only by
                                ' swapping with an independent.
                                If ConferenceList.Item(i).NumTeams > 8 Then
                                    team_has_moved = True
                                    ' Closes the gap at slot m by shifting later teams one slot
                                    ' left, then zeroes the old last slot so the roster stays
                                    ' contiguous.
                                    For j = m To k - 1
                                        ConferenceList.Item(i).SetTeams(ConferenceList.Item(i).GetTeams(j + 1), j)
                                    Next j
                                    ConferenceList.Item(i).SetTeams(0, k)
                                    ' Appends at NumTeams + 1 before the count is incremented
                                    ' further down. Reversing these two steps would skip a slot.
                                    ConferenceList.Item(NewConference).SetTeams(Team, ConferenceList.Item(NewConference).NumTeams + 1)
                                    TeamList.Item(Team).ConferenceID = NewConference
                                    ' A team joining a two-division conference is placed in
                                    ' division 1; otherwise it gets 0.
                                    If ConferenceList.Item(NewConference).NumDiv = 2 Then
                                        TeamList.Item(Team).DivisionID = 1
                                    Else
                                        TeamList.Item(Team).DivisionID = 0
                                    End If


                                    ' Each move adds one "<br>"-terminated line, and the same text
                                    ' goes to every human coach.
                                    msg = msg & TeamList.Item(Team).GetSchoolName & " has joined the " & ConferenceList.Item(NewConference).GetConfName & "<br>"

                                    ConferenceList.Item(i).NumTeams = ConferenceList.Item(i).NumTeams - 1
                                    ConferenceList.Item(NewConference).NumTeams = ConferenceList.Item(NewConference).NumTeams + 1

                                    'update conf type
                                    For j = 1 To ConferenceList.Item(i).NumTeams
                                        ' A source that lost a team is collapsed to one division:
                                        ' every remaining member goes to division 0. Its schedule
                                        ' and tournament type codes are then chosen by the new
                                        ' count, which here is always 8 to 11.
                                        TeamList.Item(ConferenceList.Item(i).GetTeams(j)).DivisionID = 0
                                    Next j
                                    ConferenceList.Item(i).NumDiv = 1
                                    If ConferenceList.Item(i).NumTeams = 11 Then ConferenceList.Item(i).SetConfType("11a") : ConferenceList.Item(i).SetTournType("11a")
                                    If ConferenceList.Item(i).NumTeams = 10 Then ConferenceList.Item(i).SetConfType("10a") : ConferenceList.Item(i).SetTournType("10b")
                                    If ConferenceList.Item(i).NumTeams = 9 Then ConferenceList.Item(i).SetConfType("9a") : ConferenceList.Item(i).SetTournType("9a")
                                    If ConferenceList.Item(i).NumTeams = 8 Then ConferenceList.Item(i).SetConfType("8a") : ConferenceList.Item(i).SetTournType("8a")


                                    'conference type
                                    If ConferenceList.Item(NewConference).NumDiv = 2 Then
                                        ConferenceList.Item(NewConference).SetConfType("12e")
                                        ConferenceList.Item(NewConference).SetTournType("12b")
                                    ElseIf ConferenceList.Item(NewConference).NumTeams = 12 Then
                                        ConferenceList.Item(NewConference).SetConfType("12b")
                                        ConferenceList.Item(NewConference).SetTournType("12a")
                                    Else
                                        If ConferenceList.Item(NewConference).NumTeams = 11 Then ConferenceList.Item(NewConference).SetConfType("11a") : ConferenceList.Item(NewConference).SetTournType("11a")
                                        If ConferenceList.Item(NewConference).NumTeams = 10 Then
                                            ConferenceList.Item(NewConference).SetConfType("10a")
                                            ConferenceList.Item(NewConference).SetTournType("10b")
                                        End If
                                        If ConferenceList.Item(NewConference).NumTeams = 9 Then
                                            ConferenceList.Item(NewConference).SetConfType("9a")
                                            ConferenceList.Item(NewConference).SetTournType("9a")
                                        End If
                                        If ConferenceList.Item(NewConference).NumTeams = 8 Then
                                            ConferenceList.Item(NewConference).SetConfType("8a")
                                            ConferenceList.Item(NewConference).SetTournType("8a")
                                        End If
                                    End If

                                    ' Stepping k and m back lets the next iteration re-examine
                                    ' slot m, which now holds the team shifted in. Example: k=10
                                    ' and the team at m=3 leaves, so k=9 and m=2; the next pass
                                    ' checks the former slot-4 team at m=3, and m=10 is later
                                    ' skipped by the guard at the top.
                                    k = k - 1
                                    m = m - 1

                                ElseIf Independent > 0 Then
                                    ' Swap path: taken only when the independents have more than 8
                                    ' teams. It finds the highest-prestige independent from the
                                    ' moving team's region. The comparison is strict and starts
                                    ' from 0, so ties keep the first one found and a combined
                                    ' prestige of 0 never qualifies.
                                    If ConferenceList.Item(Independent).NumTeams > 8 Then
                                        'check for ind ms
                                        Dim indms, indmsprest As Integer
                                        indms = 0
                                        indmsprest = 0
                                        For h = 1 To ConferenceList.Item(Independent).NumTeams
                                            If GetRegionByGroup(TeamList.Item(ConferenceList.Item(Independent).GetTeams(h)).GetState) = SchoolRegion Then Located = True Else Located = False
                                            If Located Then
                                                If TeamList.Item(ConferenceList.Item(Independent).GetTeams(h)).CurrentPrestige + TeamList.Item(ConferenceList.Item(Independent).GetTeams(h)).HistoricalPrestige > indmsprest Then
                                                    indmsprest = TeamList.Item(ConferenceList.Item(Independent).GetTeams(h)).CurrentPrestige + TeamList.Item(ConferenceList.Item(Independent).GetTeams(h)).HistoricalPrestige
                                                    indms = TeamList.Item(ConferenceList.Item(Independent).GetTeams(h)).TeamID
                                                End If
                                            End If
                                        Next h
                                        If indms > 0 Then

                                            team_has_moved = True
                                            ' The independent takes the moving team's exact slot
                                            ' in the source conference, so the source roster order
                                            ' and size are unchanged.
                                            For r = 1 To ConferenceList.Item(i).NumTeams
                                                If ConferenceList.Item(i).GetTeams(r) = Team Then ConferenceList.Item(i).SetTeams(indms, r)
                                            Next r
                                            ConferenceList.Item(NewConference).SetTeams(Team, ConferenceList.Item(NewConference).NumTeams + 1)
                                            ' Removes the independent from the independents'
                                            ' roster by shifting later teams left and zeroing the
                                            ' last slot. Setting r to NumTeams ends the outer loop
                                            ' after the first match.
                                            For r = 1 To ConferenceList.Item(Independent).NumTeams
                                                If ConferenceList.Item(Independent).GetTeams(r) = indms Then
                                                    For t = r To ConferenceList.Item(Independent).NumTeams - 1
                                                        ConferenceList.Item(Independent).SetTeams(ConferenceList.Item(Independent).GetTeams(t + 1), t)
                                                    Next t
                                                    ConferenceList.Item(Independent).SetTeams(0, ConferenceList.Item(Independent).NumTeams)
                                                    r = ConferenceList.Item(Independent).NumTeams
                                                End If
                                            Next r
                                            TeamList.Item(Team).ConferenceID = NewConference
                                            If ConferenceList.Item(NewConference).NumDiv = 2 Then
                                                TeamList.Item(Team).DivisionID = 1
                                            Else
                                                TeamList.Item(Team).DivisionID = 0
                                            End If
                                            ' The incoming team's division is reset to 0 by the
                                            ' source-wide division reset below, because it is now
                                            ' a member of the source.
                                            TeamList.Item(indms).ConferenceID = ConferenceList.Item(i).ConferenceID


                                            msg = msg & TeamList.Item(Team).GetSchoolName & " has joined the " & ConferenceList.Item(NewConference).GetConfName & "<br>"
                                            msg = msg & TeamList.Item(indms).GetSchoolName & " has joined the " & ConferenceList.Item(i).GetConfName & "<br>"

                                            ' The source count stays the same because one team
                                            ' left and one arrived; only the target gains and the
                                            ' independents lose.
                                            ConferenceList.Item(i).NumTeams = ConferenceList.Item(i).NumTeams + 0
                                            ConferenceList.Item(NewConference).NumTeams = ConferenceList.Item(NewConference).NumTeams + 1
                                            ConferenceList.Item(Independent).NumTeams = ConferenceList.Item(Independent).NumTeams - 1

                                            'update conf type
                                            For j = 1 To ConferenceList.Item(i).NumTeams
                                                ' The same single-division reset and type mapping as
                                                ' the outright move, applied to the unchanged source
                                                ' count.
                                                TeamList.Item(ConferenceList.Item(i).GetTeams(j)).DivisionID = 0
                                            Next j
                                            ConferenceList.Item(i).NumDiv = 1
                                            If ConferenceList.Item(i).NumTeams = 11 Then ConferenceList.Item(i).SetConfType("11a") : ConferenceList.Item(i).SetTournType("11a")
                                            If ConferenceList.Item(i).NumTeams = 10 Then ConferenceList.Item(i).SetConfType("10a") : ConferenceList.Item(i).SetTournType("10b")
                                            If ConferenceList.Item(i).NumTeams = 9 Then ConferenceList.Item(i).SetConfType("9a") : ConferenceList.Item(i).SetTournType("9a")
                                            If ConferenceList.Item(i).NumTeams = 8 Then ConferenceList.Item(i).SetConfType("8a") : ConferenceList.Item(i).SetTournType("8a")

                                            'conference type
                                            If ConferenceList.Item(NewConference).NumDiv = 2 Then
                                                ConferenceList.Item(NewConference).SetConfType("12e")
                                                ConferenceList.Item(NewConference).SetTournType("12b")
                                            ElseIf ConferenceList.Item(NewConference).NumTeams = 12 Then
                                                ConferenceList.Item(NewConference).SetConfType("12b")
                                                ConferenceList.Item(NewConference).SetTournType("12a")
                                            Else
                                                If ConferenceList.Item(NewConference).NumTeams = 11 Then ConferenceList.Item(NewConference).SetConfType("11a") : ConferenceList.Item(NewConference).SetTournType("11a")
                                                If ConferenceList.Item(NewConference).NumTeams = 10 Then
                                                    ConferenceList.Item(NewConference).SetConfType("10a")
                                                    ConferenceList.Item(NewConference).SetTournType("10b")
                                                End If
                                                If ConferenceList.Item(NewConference).NumTeams = 9 Then
                                                    ConferenceList.Item(NewConference).SetConfType("9a")
                                                    ConferenceList.Item(NewConference).SetTournType("9a")
                                                End If
                                                If ConferenceList.Item(NewConference).NumTeams = 8 Then
                                                    ConferenceList.Item(NewConference).SetConfType("8a")
                                                    ConferenceList.Item(NewConference).SetTournType("8a")
                                                End If
                                            End If

                                            'ind creation
                                            If ConferenceList.Item(Independent).NumTeams = 11 Then ConferenceList.Item(Independent).SetConfType("11a") : ConferenceList.Item(Independent).SetTournType("11a")
                                            ' The independents' type codes follow their reduced
                                            ' count, using the same 8–11 mapping. The count before
                                            ' the swap was above 8, so it is now at least 8.
                                            If ConferenceList.Item(Independent).NumTeams = 10 Then ConferenceList.Item(Independent).SetConfType("10a") : ConferenceList.Item(Independent).SetTournType("10b")
                                            If ConferenceList.Item(Independent).NumTeams = 9 Then ConferenceList.Item(Independent).SetConfType("9a") : ConferenceList.Item(Independent).SetTournType("9a")
                                            If ConferenceList.Item(Independent).NumTeams = 8 Then ConferenceList.Item(Independent).SetConfType("8a") : ConferenceList.Item(Independent).SetTournType("8a")

                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Next m
                End If
            Next i

            'lastma
            If Independent > 0 Then
                ' Final pass: the independent with the highest combined prestige overall, from any
                ' region, may move up if that prestige is at least 15 and the independents have
                ' more than 8 teams.
                If ConferenceList.Item(Independent).NumTeams > 8 Then
                    'check for ind ms
                    Dim indms, indmsprest As Integer
                    indms = 0
                    indmsprest = 0
                    For i = 1 To ConferenceList.Item(Independent).NumTeams

                        ' The comparison is strict, so among equal prestige the first independent
                        ' on the roster is chosen.
                        If TeamList.Item(ConferenceList.Item(Independent).GetTeams(i)).CurrentPrestige + TeamList.Item(ConferenceList.Item(Independent).GetTeams(i)).HistoricalPrestige > indmsprest Then
                            indmsprest = TeamList.Item(ConferenceList.Item(Independent).GetTeams(i)).CurrentPrestige + TeamList.Item(ConferenceList.Item(Independent).GetTeams(i)).HistoricalPrestige
                            indms = TeamList.Item(ConferenceList.Item(Independent).GetTeams(i)).TeamID
                        End If

                    Next i
                    If indms > 0 And indmsprest >= 15 Then
                        Team = indms
                        SchoolRegion = GetRegionByGroup(TeamList.Item(Team).GetState)
                        ' Starting the bar at 0 lets any conference with positive prestige and
                        ' fewer than 12 teams be a candidate. There is no abbreviation filter
                        ' here.
                        NewPrestige = 0
                        NewConference = Independent
                        'conf picker ***********************
                        For j = 1 To ConferenceList.Count
                            Located = False
                            bPrestigeOK = False
                            ' Here a single member from the team's region satisfies the region
                            ' check, unlike the three the earlier pass requires; the 75% prestige
                            ' rule is the same.
                            If ConferenceList.Item(j).Prestige > NewPrestige And ConferenceList.Item(j).NumTeams < 12 Then

                                'Prestige check(75%) ---------------
                                If TeamList.Item(Team).CurrentPrestige + TeamList.Item(Team).HistoricalPrestige >= ConferenceList.Item(j).Prestige * 0.75 Then bPrestigeOK = True

                                'region presence check -------------
                                For k = 1 To ConferenceList.Item(j).NumTeams
                                    If GetRegionByGroup(TeamList.Item(ConferenceList.Item(j).GetTeams(k)).GetState) = SchoolRegion Then Located = True

                                Next k

                            End If

                            'set values
                            If bPrestigeOK = True And Located = True Then   'removed PrestigeOK Testing
                                NewPrestige = ConferenceList.Item(j).Prestige
                                NewConference = ConferenceList.Item(j).ConferenceID
                            End If
                        Next j

                        ' If no candidate qualified, NewConference is still the independents' ID
                        ' and the team stays put.
                        If NewConference <> TeamList.Item(Team).ConferenceID Then
                            team_has_moved = True
                            ' Removes the team from the independents' roster before it is appended
                            ' to the target, using the same shift-and-zero pattern as the swap
                            ' path.
                            For r = 1 To ConferenceList.Item(Independent).NumTeams
                                If ConferenceList.Item(Independent).GetTeams(r) = indms Then
                                    For t = r To ConferenceList.Item(Independent).NumTeams - 1
                                        ConferenceList.Item(Independent).SetTeams(ConferenceList.Item(Independent).GetTeams(t + 1), t)
                                    Next t
                                    ConferenceList.Item(Independent).SetTeams(0, ConferenceList.Item(Independent).NumTeams)
                                    r = ConferenceList.Item(Independent).NumTeams
                                End If
                            Next r

                            ConferenceList.Item(NewConference).SetTeams(Team, ConferenceList.Item(NewConference).NumTeams + 1)
                            TeamList.Item(Team).ConferenceID = NewConference
                            If ConferenceList.Item(NewConference).NumDiv = 2 Then
                                TeamList.Item(Team).DivisionID = 1
                            Else
                                TeamList.Item(Team).DivisionID = 0
                            End If


                            msg = msg & TeamList.Item(Team).GetSchoolName & " has joined the " & ConferenceList.Item(NewConference).GetConfName & "<br>"


                            ' The target count goes up only after the append at NumTeams + 1
                            ' above, so the new team lands in the first empty slot.
                            ConferenceList.Item(Independent).NumTeams = ConferenceList.Item(Independent).NumTeams - 1
                            ConferenceList.Item(NewConference).NumTeams = ConferenceList.Item(NewConference).NumTeams + 1

                            'update conf type

                            'conference type
                            If ConferenceList.Item(Independent).NumTeams = 11 Then ConferenceList.Item(Independent).SetConfType("11a") : ConferenceList.Item(Independent).SetTournType("11a")
                            ' The independents' type codes are updated for the smaller count; the
                            ' target is then updated with the same division and size rules as
                            ' earlier moves.
                            If ConferenceList.Item(Independent).NumTeams = 10 Then ConferenceList.Item(Independent).SetConfType("10a") : ConferenceList.Item(Independent).SetTournType("10b")
                            If ConferenceList.Item(Independent).NumTeams = 9 Then ConferenceList.Item(Independent).SetConfType("9a") : ConferenceList.Item(Independent).SetTournType("9a")
                            If ConferenceList.Item(Independent).NumTeams = 8 Then ConferenceList.Item(Independent).SetConfType("8a") : ConferenceList.Item(Independent).SetTournType("8a")

                            'conference type
                            If ConferenceList.Item(NewConference).NumDiv = 2 Then
                                ConferenceList.Item(NewConference).SetConfType("12e")
                                ConferenceList.Item(NewConference).SetTournType("12b")
                            ElseIf ConferenceList.Item(NewConference).NumTeams = 12 Then
                                ConferenceList.Item(NewConference).SetConfType("12b")
                                ConferenceList.Item(NewConference).SetTournType("12a")
                            Else
                                If ConferenceList.Item(NewConference).NumTeams = 11 Then ConferenceList.Item(NewConference).SetConfType("11a") : ConferenceList.Item(NewConference).SetTournType("11a")
                                If ConferenceList.Item(NewConference).NumTeams = 10 Then
                                    ConferenceList.Item(NewConference).SetConfType("10a")
                                    ConferenceList.Item(NewConference).SetTournType("10b")
                                End If
                                If ConferenceList.Item(NewConference).NumTeams = 9 Then
                                    ConferenceList.Item(NewConference).SetConfType("9a")
                                    ConferenceList.Item(NewConference).SetTournType("9a")
                                End If
                                If ConferenceList.Item(NewConference).NumTeams = 8 Then
                                    ConferenceList.Item(NewConference).SetConfType("8a")
                                    ConferenceList.Item(NewConference).SetTournType("8a")
                                End If
                            End If

                        End If

                    End If
                End If
            End If
            ' Every human coach receives the same accumulated message, stored as a row in the
            ' Emails table of that coach's own database in g_ownerDB.
            If team_has_moved Then
                'send notification
                For i = 1 To CoachList.Count
                    If CoachList.Item(i).IsHuman Then
                        InsertList = New List(Of insertParameterSQLite)
                        InsertList.Add(New insertParameterSQLite With {.name = "@From", .value = "League Commissioner"})
                        InsertList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Conference Movement"})
                        InsertList.Add(New insertParameterSQLite With {.name = "@Message", .value = msg})
                        ' Fixed field values: day 1, no action needed or taken, unread, no player
                        ' attached, and type "confmove".
                        InsertList.Add(New insertParameterSQLite With {.name = "@Day", .value = 1})
                        InsertList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                        InsertList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        InsertList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        InsertList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        InsertList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        InsertList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(i).TeamID})
                        InsertList.Add(New insertParameterSQLite With {.name = "@Type", .value = "confmove"})

                        Dim y As String = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(y, InsertList, Nothing)
                        ' The alert sound plays only for the coach currently loaded, even though
                        ' every human coach gets an email row.
                        If CoachList.Item(i).CoachID = League.CoachLoaded Then modAudio.PlayNonLoopSound("app\sound\email.wav")
                    End If
                Next i

                'undo any reverse NC events - to occur next year
                For i = 1 To ConferenceList.Count
                    ' Clears the non-conference rivalry of both teams when a team's NCRival is now
                    ' in the same conference. Only the earlier-listed team's pointer is checked
                    ' against later members (and itself, since h starts at j).
                    For j = 1 To ConferenceList.Item(i).NumTeams
                        For h = j To ConferenceList.Item(i).NumTeams
                            If TeamList.Item(ConferenceList.Item(i).GetTeams(j)).NCRival > 0 Then
                                If TeamList.Item(ConferenceList.Item(i).GetTeams(j)).NCRival = ConferenceList.Item(i).GetTeams(h) Then
                                    TeamList.Item(ConferenceList.Item(i).GetTeams(j)).NCRival = 0
                                    TeamList.Item(ConferenceList.Item(i).GetTeams(h)).NCRival = 0
                                End If
                            End If
                        Next h
                    Next j
                Next i
            End If

        Else

            ' Records each team's current conference first. All promotions and relegations are
            ' written to msTeam and applied only after every conference is ranked, so later
            ' rankings and the "+1"/"-1" names in messages still see the old ConferenceIDs.
            If League.IsRelegationLeague Then

                msg = ""

                For i = 1 To TeamList.Count
                    ' Indexed by list position here but by TeamID in the steps below, so the two
                    ' must match.
                    msTeam(i) = TeamList.Item(i).ConferenceID
                Next i

                For j = 1 To ConferenceList.Count
                    ' Clears all 18 slots so a smaller conference leaves zeros after its last team
                    ' rather than the previous conference's data.
                    For i = 1 To 18
                        Teams(i) = 0
                        Wins(i) = 0
                    Next i
                    For i = 1 To ConferenceList.Item(j).NumTeams
                        Teams(i) = ConferenceList.Item(j).GetTeams(i)
                        ' Conference positions 1 to 22 are ranked by conference wins; later
                        ' positions are ranked by total wins.
                        If j <= 22 Then
                            Wins(i) = TeamList.Item(Teams(i)).ConfWins
                        Else
                            Wins(i) = TeamList.Item(Teams(i)).Wins
                        End If
                    Next i

                    ' Bubble sort, highest wins first, with NumTeams passes. Equal wins are never
                    ' swapped, so ties keep roster order until the tie-break below.
                    For h = 1 To ConferenceList.Item(j).NumTeams
                        For i = 1 To ConferenceList.Item(j).NumTeams - 1
                            If Wins(i) < Wins(i + 1) Then
                                'flop
                                Temp = Wins(i)
                                Wins(i) = Wins(i + 1)
                                Wins(i + 1) = Temp
                                Temp = Teams(i)
                                Teams(i) = Teams(i + 1)
                                Teams(i + 1) = Temp
                            End If
                        Next i
                    Next h

                    'resolve wins ties
                    For h = 1 To ConferenceList.Item(j).NumTeams
                        For i = 1 To ConferenceList.Item(j).NumTeams - 1
                            'resolve ties
                            If Wins(i) = Wins(i + 1) Then
                                'team 1
                                t1 = 0
                                t2 = 0
                                t3 = 0
                                j3 = 0
                                For k = 43 To 112
                                    For m = 1 To ScheduleList(k).Count
                                        If ScheduleList(k).Item(m).Home = Teams(i) And ScheduleList(k).Item(m).Visitor = Teams(i + 1) Then
                                            If ScheduleList(k).Item(m).HomeScore > ScheduleList(k).Item(m).VisitorScore Then t1 = t1 + 1 Else t2 = t2 + 1
                                            t3 = t3 + (ScheduleList(k).Item(m).HomeScore)
                                            j3 = j3 + (ScheduleList(k).Item(m).VisitorScore)
                                        ElseIf ScheduleList(k).Item(m).Visitor = Teams(i) And ScheduleList(k).Item(m).Home = Teams(i + 1) Then
                                            If ScheduleList(k).Item(m).HomeScore > ScheduleList(k).Item(m).VisitorScore Then t2 = t2 + 1 Else t1 = t1 + 1
                                            j3 = j3 + (ScheduleList(k).Item(m).HomeScore)
                                            t3 = t3 + (ScheduleList(k).Item(m).VisitorScore)
                                        End If
                                    Next m
                                Next k
                                ' Order of precedence: more head-to-head wins, then more
                                ' head-to-head points, then higher RPI. Example: A beat B 70-65 at
                                ' home and lost 60-68 away, so t1=t2=1, t3=130 and j3=133, and B
                                ' moves ahead of A.
                                If t1 > t2 Then
                                    'do nothing
                                ElseIf t2 > t1 Then
                                    'flop
                                    Temp = Wins(i)
                                    Wins(i) = Wins(i + 1)
                                    Wins(i + 1) = Temp
                                    Temp = Teams(i)
                                    Teams(i) = Teams(i + 1)
                                    Teams(i + 1) = Temp
                                Else
                                    If t3 > j3 Then
                                        'do nothing
                                    ElseIf j3 > t3 Then
                                        'flop
                                        Temp = Wins(i)
                                        Wins(i) = Wins(i + 1)
                                        Wins(i + 1) = Temp
                                        Temp = Teams(i)
                                        Teams(i) = Teams(i + 1)
                                        Teams(i + 1) = Temp
                                    Else
                                        'also tied in points so move to rpi
                                        If TeamList.Item(Teams(i + 1)).RPI > TeamList.Item(Teams(i)).RPI Then
                                            'flop
                                            Temp = Wins(i)
                                            Wins(i) = Wins(i + 1)
                                            Wins(i + 1) = Temp
                                            Temp = Teams(i)
                                            Teams(i) = Teams(i + 1)
                                            Teams(i + 1) = Temp
                                        End If
                                    End If
                                End If
                            End If
                        Next i
                    Next h

                    ' Conferences in positions 1 to 22 give their tournament champion a guaranteed
                    ' top-four place. Tournament games are found by TournamentNumber equal to
                    ' ConferenceID + 19 on days 109 to 120.
                    If j <= 22 Then

                        'determine conference tournament winner
                        For i = 109 To 120
                            ' schedid ends as the last day that has a game from this conference's
                            ' tournament, and that day is treated as the final.
                            For h = 1 To ScheduleList(i).Count
                                If ScheduleList(i).Item(h).TournamentNumber = ConferenceList.Item(j).ConferenceID + 19 Then   'gets indi conf tourney
                                    schedid = i
                                End If
                            Next h
                        Next i
                        ' The winner of the last matching game on that day is the champion; equal
                        ' scores go to the visitor.
                        For i = 1 To ScheduleList(schedid).Count
                            If ScheduleList(schedid).Item(i).TournamentNumber = ConferenceList.Item(j).ConferenceID + 19 Then   'gets indi conf tourney
                                If ScheduleList(schedid).Item(i).HomeScore > ScheduleList(schedid).Item(i).VisitorScore Then   'we have our champion
                                    champ = ScheduleList(schedid).Item(i).Home
                                Else
                                    champ = ScheduleList(schedid).Item(i).Visitor
                                End If
                            End If
                        Next i

                        'see if champ in top 4
                        nwin = False
                        ' If the champion finished outside the top four, it is found in slots 5 to
                        ' 16, and the slots from 4 up to just above it shift down one. Example:
                        ' champion 7th, so slots 4, 5 and 6 move to 5, 6 and 7, and the champion
                        ' takes slot 4. Setting i to 16 stops the scan after the first match.
                        For i = 1 To 4
                            If Teams(i) = champ Then
                                nwin = True
                            End If
                        Next i
                        If nwin = False Then
                            For i = 5 To 16
                                If Teams(i) = champ Then
                                    ' j3 is reused here as a shift counter; its head-to-head
                                    ' points value is no longer needed.
                                    For j3 = i To 5 Step -1
                                        Teams(j3) = Teams(j3 - 1)
                                    Next j3
                                    i = 16
                                End If
                            Next i
                            Teams(4) = champ
                        End If

                    End If

                    ' Position 1 is the top tier: nobody is promoted, and standings slots 13 to 16
                    ' are relegated to the conference whose ID is one higher.
                    If j = 1 Then   'D2 relegation
                        For i = 13 To 16
                            msTeam(Teams(i)) = TeamList.Item(Teams(i)).ConferenceID + 1
                            msg = msg & TeamList.Item(Teams(i)).GetSchoolName & " has been relegated to " & ConferenceList.Item(TeamList.Item(Teams(i)).ConferenceID + 1).GetConfName & "<br>"
                        Next i
                    ElseIf j = 22 Then
                        'D1 promotion
                        For i = 1 To 4
                            ' Position 22 promotes its top four. Its relegations are limited by
                            ' how many teams position 23 has, so the movement up and down
                            ' balances.
                            msTeam(Teams(i)) = TeamList.Item(Teams(i)).ConferenceID - 1
                            msg = msg & TeamList.Item(Teams(i)).GetSchoolName & " has been promoted to " & ConferenceList.Item(TeamList.Item(Teams(i)).ConferenceID - 1).GetConfName & "<br>"
                        Next i
                        'd1aa relegation
                        If ConferenceList.Item(23).NumTeams >= 4 Then
                            ' With 4 or more teams in position 23, the usual bottom four (slots 13
                            ' to 16) drop.
                            For i = 13 To 16
                                msTeam(Teams(i)) = TeamList.Item(Teams(i)).ConferenceID + 1
                                msg = msg & TeamList.Item(Teams(i)).GetSchoolName & " has been relegated to " & ConferenceList.Item(TeamList.Item(Teams(i)).ConferenceID + 1).GetConfName & "<br>"
                            Next i
                        Else
                            ' Otherwise only as many teams drop as position 23 holds. Example: 2
                            ' teams there, so slots 15 and 16 drop and both of those teams move
                            ' up.
                            For i = 17 - ConferenceList.Item(23).NumTeams To 16
                                msTeam(Teams(i)) = TeamList.Item(Teams(i)).ConferenceID + 1
                                msg = msg & TeamList.Item(Teams(i)).GetSchoolName & " has been relegated to " & ConferenceList.Item(TeamList.Item(Teams(i)).ConferenceID + 1).GetConfName & "<br>"
                            Next i
                        End If

                    ElseIf j = 23 Then
                        ' Position 23 has no relegation. It promotes four teams, or all of its
                        ' teams if it has fewer than four, matching the drop count chosen for
                        ' position 22.
                        If ConferenceList.Item(23).NumTeams >= 4 Then
                            'promotion to D1
                            For i = 1 To 4
                                msTeam(Teams(i)) = TeamList.Item(Teams(i)).ConferenceID - 1
                                msg = msg & TeamList.Item(Teams(i)).GetSchoolName & " has been promoted to " & ConferenceList.Item(TeamList.Item(Teams(i)).ConferenceID - 1).GetConfName & "<br>"
                            Next i
                        Else
                            'move all teams up
                            For i = 1 To ConferenceList.Item(23).NumTeams
                                msTeam(Teams(i)) = TeamList.Item(Teams(i)).ConferenceID - 1
                                msg = msg & TeamList.Item(Teams(i)).GetSchoolName & " has been promoted to " & ConferenceList.Item(TeamList.Item(Teams(i)).ConferenceID - 1).GetConfName & "<br>"
                            Next i
                        End If
                    Else
                        ' Every other conference promotes slots 1 to 4 and relegates slots 13 to
                        ' 16, which assumes a 16-team roster.
                        For i = 1 To 4
                            msTeam(Teams(i)) = TeamList.Item(Teams(i)).ConferenceID - 1
                            msg = msg & TeamList.Item(Teams(i)).GetSchoolName & " has been promoted to " & ConferenceList.Item(TeamList.Item(Teams(i)).ConferenceID - 1).GetConfName & "<br>"
                        Next i
                        For i = 13 To 16
                            msTeam(Teams(i)) = TeamList.Item(Teams(i)).ConferenceID + 1
                            msg = msg & TeamList.Item(Teams(i)).GetSchoolName & " has been relegated to " & ConferenceList.Item(TeamList.Item(Teams(i)).ConferenceID + 1).GetConfName & "<br>"
                        Next i
                    End If
                Next j

                ' Applies every decided move at once, after all conferences have been ranked
                ' against their old members.
                For i = 1 To TeamList.Count
                    TeamList.Item(i).ConferenceID = msTeam(i)
                Next i

                ' Rebuilds each conference's roster from the team records: slots 1 to 16 are
                ' cleared and then refilled in TeamList order.
                For j = 1 To ConferenceList.Count
                    For i = 1 To 16
                        ConferenceList.Item(j).SetTeams(0, i)
                    Next i
                    i = 0
                    For k = 1 To TeamList.Count
                        If TeamList.Item(k).ConferenceID = ConferenceList.Item(j).ConferenceID Then
                            i = i + 1
                            ConferenceList.Item(j).SetTeams(TeamList.Item(k).TeamID, i)
                        End If
                    Next k
                Next j

                'equalize minimums conferences
                For i = 1 To TeamList.Count
                    ' Raises weak teams in conference IDs 1 to 5 to a minimum current prestige of
                    ' (6 - ID) * 2. Example: ID 1 has a floor of 10 and ID 5 a floor of 2; teams
                    ' already above the floor are left as they are.
                    If TeamList.Item(i).ConferenceID <= 5 Then
                        If TeamList.Item(i).CurrentPrestige < ((6 - TeamList.Item(i).ConferenceID) * 2) Then
                            TeamList.Item(i).CurrentPrestige = ((6 - TeamList.Item(i).ConferenceID) * 2)
                        End If
                    End If
                Next i
                'send notification
                For i = 1 To CoachList.Count
                    ' In a relegation league, every human coach is emailed the results whether or
                    ' not any team moved; the fields and the alert sound follow the same rules as
                    ' the movement notice.
                    If CoachList.Item(i).IsHuman Then
                        InsertList = New List(Of insertParameterSQLite)
                        InsertList.Add(New insertParameterSQLite With {.name = "@From", .value = "League Commissioner"})
                        InsertList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Promotion and Relegation Results"})
                        InsertList.Add(New insertParameterSQLite With {.name = "@Message", .value = msg})
                        InsertList.Add(New insertParameterSQLite With {.name = "@Day", .value = 1})
                        InsertList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(i).CoachID})
                        InsertList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        InsertList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        InsertList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        InsertList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        InsertList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(i).TeamID})
                        InsertList.Add(New insertParameterSQLite With {.name = "@Type", .value = "confmove"})

                        Dim y As String = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(y, InsertList, Nothing)
                        If CoachList.Item(i).CoachID = League.CoachLoaded Then modAudio.PlayNonLoopSound("app\sound\email.wav")
                    End If
                Next i
            End If

        End If

    End Sub

End Class
