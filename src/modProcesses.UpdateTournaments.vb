' Advances the tournament brackets and rates players in games that involve human-coached teams. On
' a few fixed game dates, and on dates derived from a per-tournament table, it reads the finished
' games of one schedule list, picks each game's winner and writes the winners into the unfilled
' games of a later list. Two scratch arrays carry the winners between the reading pass and the
' writing pass, and they are cleared before each bracket is worked. After the brackets, every team
' coached by a human has its tournament games on the current date rated against the opponent. The
' module's shared progress value is set to 1 at the end.
Imports System.Data.SQLite

Partial Module modProcesses
    ''' <summary>
    ''' Winners are taken from HomeScore and VisitorScore of the list being read, so those scores
    ''' must already be set when this runs on the matching date. Games are read and written in list
    ''' order, which decides which unfilled game gets which pairing.
    ''' </summary>
    Private Sub UpdateTournaments()
        Dim iTeamID As Integer
        Dim iCoachID As Integer
        Dim iCycle As Integer
        ' Both arrays have bounds 0 to 8 and only slots 1 to 8 are used. In the reading passes a
        ' slot is either the home seed itself or a bracket group number, and the slot holds the
        ' winning team and that winner's seed.
        Dim xMatchupTeam() As Integer = New Integer(8) {}
        Dim xMatchupSeed() As Integer = New Integer(8) {}
        Dim iIndex As Integer
        Dim iPos As Integer
        Dim iA As Integer = 0
        Dim iB As Integer = 0
        Dim iC As Integer = 0
        Dim iGame As Integer
        Dim iSeed As Integer
        Dim fUpdate As Boolean
        Dim iTeamGame As Integer
        Dim iCount As Integer
        Dim iCount2 As Integer

        ' Clearing the slots means a slot that no game fills stays 0, and writing it out leaves
        ' that game's Home at 0.
        For iIndex = 1 To 8
            xMatchupTeam(iIndex) = 0
            xMatchupSeed(iIndex) = 0
        Next

        ' Tournament 1, first step: winners of list 1 are written into list 3. Only one of the six
        ' fixed-date branches can run on a given call.
        If League.GameDate = 198 Then
            'DiviCup Elimination
            iCount = ScheduleList(1).Count
            For iIndex = 1 To iCount
                If ScheduleList(1).Item(iIndex).TournamentNumber = 1 Then
                    ' Each game is filed under its home seed, so seeds 1 to 8 land in slots 1 to
                    ' 8. A game whose home seed is above 8 is ignored.
                    If ScheduleList(1).Item(iIndex).HomeSeed <= 8 Then 'Are we using only HomeSeed
                        iSeed = ScheduleList(1).Item(iIndex).HomeSeed
                        ' The home side is taken as the winner only on a strictly higher score, so
                        ' a tie or a visitor win stores the visitor team and the visitor's seed.
                        If ScheduleList(1).Item(iIndex).HomeScore > ScheduleList(1).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(1).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(1).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(1).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(1).Item(iIndex).VisitorSeed
                        End If
                    End If
                End If
            Next
            ' iGame counts only the games that are still unfilled, so games filled on an earlier
            ' call do not shift the pairings.
            iGame = 0
            iCount = ScheduleList(3).Count
            For iIndex = 1 To iCount
                If ScheduleList(3).Item(iIndex).TournamentNumber = 1 Then
                    ' A game whose Home is already set is left untouched, so running this again on
                    ' the same date overwrites nothing. If the winner slot was 0, Home stays 0 and
                    ' the game can be filled on a later call.
                    If ScheduleList(3).Item(iIndex).Home = 0 Then 'Not yet set by predecessor
                        iGame += 1
                        ' The unfilled games get the pairings 1 v 8, 2 v 7, 3 v 6 and 4 v 5 in
                        ' list order. A fifth unfilled game matches no branch and stays empty.
                        If iGame = 1 Then
                            ScheduleList(3).Item(iIndex).Home = xMatchupTeam(1)
                            ScheduleList(3).Item(iIndex).HomeSeed = xMatchupSeed(1)
                            ScheduleList(3).Item(iIndex).Visitor = xMatchupTeam(8)
                            ScheduleList(3).Item(iIndex).VisitorSeed = xMatchupSeed(8)
                        ElseIf iGame = 2 Then
                            ScheduleList(3).Item(iIndex).Home = xMatchupTeam(2)
                            ScheduleList(3).Item(iIndex).HomeSeed = xMatchupSeed(2)
                            ScheduleList(3).Item(iIndex).Visitor = xMatchupTeam(7)
                            ScheduleList(3).Item(iIndex).VisitorSeed = xMatchupSeed(7)
                        ElseIf iGame = 3 Then
                            ScheduleList(3).Item(iIndex).Home = xMatchupTeam(3)
                            ScheduleList(3).Item(iIndex).HomeSeed = xMatchupSeed(3)
                            ScheduleList(3).Item(iIndex).Visitor = xMatchupTeam(6)
                            ScheduleList(3).Item(iIndex).VisitorSeed = xMatchupSeed(6)
                        ElseIf iGame = 4 Then
                            ScheduleList(3).Item(iIndex).Home = xMatchupTeam(4)
                            ScheduleList(3).Item(iIndex).HomeSeed = xMatchupSeed(4)
                            ScheduleList(3).Item(iIndex).Visitor = xMatchupTeam(5)
                            ScheduleList(3).Item(iIndex).VisitorSeed = xMatchupSeed(5)
                        End If
                    End If
                End If
            Next
        ElseIf League.GameDate = 200 Then
            'DiviCup Group Play
            iCount = ScheduleList(3).Count
            ' Tournament 1, second step on date 200: winners of list 3 are written into list 5.
            For iIndex = 1 To iCount
                If ScheduleList(3).Item(iIndex).TournamentNumber = 1 Then
                    ' Each group of four seeds is one bracket group, and its winner goes to that
                    ' group's slot. For example, a game with home seed 13 is filed in slot 4, and
                    ' so is one with home seed 5. A home seed outside all four groups is ignored.
                    If ScheduleList(3).Item(iIndex).HomeSeed = 1 Or ScheduleList(3).Item(iIndex).HomeSeed = 16 Or ScheduleList(3).Item(iIndex).HomeSeed = 8 Or ScheduleList(3).Item(iIndex).HomeSeed = 9 Then
                        iSeed = 1 'Are we using only HomeSeed
                        If ScheduleList(3).Item(iIndex).HomeScore > ScheduleList(3).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(3).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(3).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(3).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(3).Item(iIndex).VisitorSeed
                        End If
                    ElseIf ScheduleList(3).Item(iIndex).HomeSeed = 2 Or ScheduleList(3).Item(iIndex).HomeSeed = 15 Or ScheduleList(3).Item(iIndex).HomeSeed = 7 Or ScheduleList(3).Item(iIndex).HomeSeed = 10 Then
                        iSeed = 2 'Are we using only HomeSeed
                        If ScheduleList(3).Item(iIndex).HomeScore > ScheduleList(3).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(3).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(3).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(3).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(3).Item(iIndex).VisitorSeed
                        End If
                    ElseIf ScheduleList(3).Item(iIndex).HomeSeed = 3 Or ScheduleList(3).Item(iIndex).HomeSeed = 14 Or ScheduleList(3).Item(iIndex).HomeSeed = 6 Or ScheduleList(3).Item(iIndex).HomeSeed = 11 Then
                        iSeed = 3 'Are we using only HomeSeed
                        If ScheduleList(3).Item(iIndex).HomeScore > ScheduleList(3).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(3).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(3).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(3).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(3).Item(iIndex).VisitorSeed
                        End If
                    ElseIf ScheduleList(3).Item(iIndex).HomeSeed = 4 Or ScheduleList(3).Item(iIndex).HomeSeed = 13 Or ScheduleList(3).Item(iIndex).HomeSeed = 5 Or ScheduleList(3).Item(iIndex).HomeSeed = 12 Then
                        iSeed = 4 'Are we using only HomeSeed
                        If ScheduleList(3).Item(iIndex).HomeScore > ScheduleList(3).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(3).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(3).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(3).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(3).Item(iIndex).VisitorSeed
                        End If
                    End If
                End If
            Next
            ' iGame is reset here so that the counting starts again for this list.
            iGame = 0
            iCount = ScheduleList(5).Count
            For iIndex = 1 To iCount
                If ScheduleList(5).Item(iIndex).TournamentNumber = 1 Then
                    If ScheduleList(5).Item(iIndex).Home = 0 Then 'Not yet set by predecessor
                        iGame += 1
                        ' The groups are paired 1 v 4 and 2 v 3. That puts seeds 1, 16, 8, 9, 4,
                        ' 13, 5 and 12 in one half, the same set the date 202 step reads as slot
                        ' 1.
                        If iGame = 1 Then
                            ScheduleList(5).Item(iIndex).Home = xMatchupTeam(1)
                            ScheduleList(5).Item(iIndex).HomeSeed = xMatchupSeed(1)
                            ScheduleList(5).Item(iIndex).Visitor = xMatchupTeam(4)
                            ScheduleList(5).Item(iIndex).VisitorSeed = xMatchupSeed(4)
                        ElseIf iGame = 2 Then
                            ScheduleList(5).Item(iIndex).Home = xMatchupTeam(2)
                            ScheduleList(5).Item(iIndex).HomeSeed = xMatchupSeed(2)
                            ScheduleList(5).Item(iIndex).Visitor = xMatchupTeam(3)
                            ScheduleList(5).Item(iIndex).VisitorSeed = xMatchupSeed(3)
                        End If
                    End If
                End If
            Next
        ElseIf League.GameDate = 202 Then
            'DiviCup Elimination
            iCount = ScheduleList(5).Count
            ' Tournament 1, final step on date 202: winners of list 5 are split into two halves,
            ' and the halves are written into list 7.
            For iIndex = 1 To iCount
                If ScheduleList(5).Item(iIndex).TournamentNumber = 1 Then
                    ' Any home seed not in this set of eight falls to the Else branch and slot 2,
                    ' including a seed outside 1 to 16. A second game that lands in the same slot
                    ' overwrites the first.
                    If ScheduleList(5).Item(iIndex).HomeSeed = 1 Or ScheduleList(5).Item(iIndex).HomeSeed = 16 Or ScheduleList(5).Item(iIndex).HomeSeed = 8 Or ScheduleList(5).Item(iIndex).HomeSeed = 9 Or ScheduleList(5).Item(iIndex).HomeSeed = 4 Or ScheduleList(5).Item(iIndex).HomeSeed = 13 Or ScheduleList(5).Item(iIndex).HomeSeed = 5 Or ScheduleList(5).Item(iIndex).HomeSeed = 12 Then
                        iSeed = 1
                        If ScheduleList(5).Item(iIndex).HomeScore > ScheduleList(5).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(5).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(5).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(5).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(5).Item(iIndex).VisitorSeed
                        End If
                    Else
                        iSeed = 2
                        If ScheduleList(5).Item(iIndex).HomeScore > ScheduleList(5).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(5).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(5).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(5).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(5).Item(iIndex).VisitorSeed
                        End If
                    End If
                End If
            Next
            ' iGame is not used here, because each unfilled tournament 1 game in list 7 receives
            ' the same slot 1 v slot 2 pairing.
            iCount = ScheduleList(7).Count
            For iIndex = 1 To iCount
                If ScheduleList(7).Item(iIndex).TournamentNumber = 1 Then
                    If ScheduleList(7).Item(iIndex).Home = 0 Then 'Not yet set by predecessor
                        ScheduleList(7).Item(iIndex).Home = xMatchupTeam(1)
                        ScheduleList(7).Item(iIndex).HomeSeed = xMatchupSeed(1)
                        ScheduleList(7).Item(iIndex).Visitor = xMatchupTeam(2)
                        ScheduleList(7).Item(iIndex).VisitorSeed = xMatchupSeed(2)
                    End If
                End If
            Next
        ElseIf League.GameDate = 199 Then
            'Diviup JSB Elimination
            iCount = ScheduleList(2).Count
            ' Tournament 2 follows the same three steps one date later and one list higher. On
            ' date 199 it reads list 2 and fills list 4, with the same seed-8 filter and tie rule.
            For iIndex = 1 To iCount
                If ScheduleList(2).Item(iIndex).TournamentNumber = 2 Then
                    If ScheduleList(2).Item(iIndex).HomeSeed <= 8 Then 'Are we using only HomeSeed
                        iSeed = ScheduleList(2).Item(iIndex).HomeSeed
                        If ScheduleList(2).Item(iIndex).HomeScore > ScheduleList(2).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(2).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(2).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(2).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(2).Item(iIndex).VisitorSeed
                        End If
                    End If
                End If
            Next
            ' The unfilled tournament 2 games in list 4 get 1 v 8, 2 v 7, 3 v 6 and 4 v 5 in list
            ' order. Any beyond the fourth stay empty.
            iGame = 0
            iCount = ScheduleList(4).Count
            For iIndex = 1 To iCount
                If ScheduleList(4).Item(iIndex).TournamentNumber = 2 Then
                    If ScheduleList(4).Item(iIndex).Home = 0 Then 'Not yet set by predecessor
                        iGame += 1
                        If iGame = 1 Then
                            ScheduleList(4).Item(iIndex).Home = xMatchupTeam(1)
                            ScheduleList(4).Item(iIndex).HomeSeed = xMatchupSeed(1)
                            ScheduleList(4).Item(iIndex).Visitor = xMatchupTeam(8)
                            ScheduleList(4).Item(iIndex).VisitorSeed = xMatchupSeed(8)
                        ElseIf iGame = 2 Then
                            ScheduleList(4).Item(iIndex).Home = xMatchupTeam(2)
                            ScheduleList(4).Item(iIndex).HomeSeed = xMatchupSeed(2)
                            ScheduleList(4).Item(iIndex).Visitor = xMatchupTeam(7)
                            ScheduleList(4).Item(iIndex).VisitorSeed = xMatchupSeed(7)
                        ElseIf iGame = 3 Then
                            ScheduleList(4).Item(iIndex).Home = xMatchupTeam(3)
                            ScheduleList(4).Item(iIndex).HomeSeed = xMatchupSeed(3)
                            ScheduleList(4).Item(iIndex).Visitor = xMatchupTeam(6)
                            ScheduleList(4).Item(iIndex).VisitorSeed = xMatchupSeed(6)
                        ElseIf iGame = 4 Then
                            ScheduleList(4).Item(iIndex).Home = xMatchupTeam(4)
                            ScheduleList(4).Item(iIndex).HomeSeed = xMatchupSeed(4)
                            ScheduleList(4).Item(iIndex).Visitor = xMatchupTeam(5)
                            ScheduleList(4).Item(iIndex).VisitorSeed = xMatchupSeed(5)
                        End If
                    End If
                End If
            Next
        ElseIf League.GameDate = 201 Then
            'Diviup JSB Group Play
            iCount = ScheduleList(4).Count
            ' Date 201 reads list 4 with the same four seed groups as date 200. For example, home
            ' seed 10 goes to slot 2.
            For iIndex = 1 To iCount
                If ScheduleList(4).Item(iIndex).TournamentNumber = 2 Then
                    If ScheduleList(4).Item(iIndex).HomeSeed = 1 Or ScheduleList(4).Item(iIndex).HomeSeed = 16 Or ScheduleList(4).Item(iIndex).HomeSeed = 8 Or ScheduleList(4).Item(iIndex).HomeSeed = 9 Then
                        iSeed = 1 'Are we using only HomeSeed
                        If ScheduleList(4).Item(iIndex).HomeScore > ScheduleList(4).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(4).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(4).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(4).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(4).Item(iIndex).VisitorSeed
                        End If
                    ElseIf ScheduleList(4).Item(iIndex).HomeSeed = 2 Or ScheduleList(4).Item(iIndex).HomeSeed = 15 Or ScheduleList(4).Item(iIndex).HomeSeed = 7 Or ScheduleList(4).Item(iIndex).HomeSeed = 10 Then
                        iSeed = 2 'Are we using only HomeSeed
                        If ScheduleList(4).Item(iIndex).HomeScore > ScheduleList(4).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(4).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(4).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(4).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(4).Item(iIndex).VisitorSeed
                        End If
                    ElseIf ScheduleList(4).Item(iIndex).HomeSeed = 3 Or ScheduleList(4).Item(iIndex).HomeSeed = 14 Or ScheduleList(4).Item(iIndex).HomeSeed = 6 Or ScheduleList(4).Item(iIndex).HomeSeed = 11 Then
                        iSeed = 3 'Are we using only HomeSeed
                        If ScheduleList(4).Item(iIndex).HomeScore > ScheduleList(4).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(4).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(4).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(4).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(4).Item(iIndex).VisitorSeed
                        End If
                    ElseIf ScheduleList(4).Item(iIndex).HomeSeed = 4 Or ScheduleList(4).Item(iIndex).HomeSeed = 13 Or ScheduleList(4).Item(iIndex).HomeSeed = 5 Or ScheduleList(4).Item(iIndex).HomeSeed = 12 Then
                        iSeed = 4 'Are we using only HomeSeed
                        If ScheduleList(4).Item(iIndex).HomeScore > ScheduleList(4).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(4).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(4).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(4).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(4).Item(iIndex).VisitorSeed
                        End If
                    End If
                End If
            Next
            ' Unfilled tournament 2 games in list 6 get 1 v 4 and then 2 v 3.
            iGame = 0
            iCount = ScheduleList(6).Count
            For iIndex = 1 To iCount
                If ScheduleList(6).Item(iIndex).TournamentNumber = 2 Then
                    If ScheduleList(6).Item(iIndex).Home = 0 Then 'Not yet set by predecessor
                        iGame += 1
                        If iGame = 1 Then
                            ScheduleList(6).Item(iIndex).Home = xMatchupTeam(1)
                            ScheduleList(6).Item(iIndex).HomeSeed = xMatchupSeed(1)
                            ScheduleList(6).Item(iIndex).Visitor = xMatchupTeam(4)
                            ScheduleList(6).Item(iIndex).VisitorSeed = xMatchupSeed(4)
                        ElseIf iGame = 2 Then
                            ScheduleList(6).Item(iIndex).Home = xMatchupTeam(2)
                            ScheduleList(6).Item(iIndex).HomeSeed = xMatchupSeed(2)
                            ScheduleList(6).Item(iIndex).Visitor = xMatchupTeam(3)
                            ScheduleList(6).Item(iIndex).VisitorSeed = xMatchupSeed(3)
                        End If
                    End If
                End If
            Next
        ElseIf League.GameDate = 203 Then
            'Diviup JSB Elimination
            iCount = ScheduleList(6).Count
            ' Date 203 reads list 6. Seeds from groups 1 and 4 go to slot 1 and every other home
            ' seed goes to slot 2.
            For iIndex = 1 To iCount
                If ScheduleList(6).Item(iIndex).TournamentNumber = 2 Then
                    If ScheduleList(6).Item(iIndex).HomeSeed = 1 Or ScheduleList(6).Item(iIndex).HomeSeed = 16 Or ScheduleList(6).Item(iIndex).HomeSeed = 8 Or ScheduleList(6).Item(iIndex).HomeSeed = 9 Or ScheduleList(6).Item(iIndex).HomeSeed = 4 Or ScheduleList(6).Item(iIndex).HomeSeed = 13 Or ScheduleList(6).Item(iIndex).HomeSeed = 5 Or ScheduleList(6).Item(iIndex).HomeSeed = 12 Then
                        iSeed = 1 'Are we using only HomeSeed
                        If ScheduleList(6).Item(iIndex).HomeScore > ScheduleList(6).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(6).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(6).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(6).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(6).Item(iIndex).VisitorSeed
                        End If
                    Else
                        iSeed = 2 'Are we using only HomeSeed
                        If ScheduleList(6).Item(iIndex).HomeScore > ScheduleList(6).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                            xMatchupTeam(iSeed) = ScheduleList(6).Item(iIndex).Home
                            xMatchupSeed(iSeed) = ScheduleList(6).Item(iIndex).HomeSeed
                        Else
                            xMatchupTeam(iSeed) = ScheduleList(6).Item(iIndex).Visitor
                            xMatchupSeed(iSeed) = ScheduleList(6).Item(iIndex).VisitorSeed
                        End If
                    End If
                End If
            Next
            ' Every unfilled tournament 2 game in list 8 gets slot 1 v slot 2.
            iCount = ScheduleList(8).Count
            For iIndex = 1 To iCount
                If ScheduleList(8).Item(iIndex).TournamentNumber = 2 Then
                    If ScheduleList(8).Item(iIndex).Home = 0 Then 'Not yet set by predecessor
                        ScheduleList(8).Item(iIndex).Home = xMatchupTeam(1)
                        ScheduleList(8).Item(iIndex).HomeSeed = xMatchupSeed(1)
                        ScheduleList(8).Item(iIndex).Visitor = xMatchupTeam(2)
                        ScheduleList(8).Item(iIndex).VisitorSeed = xMatchupSeed(2)
                    End If
                End If
            Next
        End If

        'Bowl Season -- 198-222
        For iCycle = 3 To 19
            ' The slots are cleared on each cycle, so one tournament's winners never reach another
            ' tournament's games.
            For iIndex = 1 To 8
                xMatchupTeam(iIndex) = 0
                xMatchupSeed(iIndex) = 0
            Next

            'determine tournament number for season part being processed
            If iCycle = 3 Or iCycle = 9 Then
                iA = 6
                iB = 7
                iC = 8
            ElseIf iCycle = 4 Or iCycle = 10 Or iCycle = 15 Then
                iA = 9
                iB = 10
                iC = 11
            ElseIf iCycle = 5 Or iCycle = 11 Or iCycle = 16 Then
                iA = 13
                iB = 14
                iC = 15
            ElseIf iCycle = 6 Or iCycle = 12 Or iCycle = 17 Then
                iA = 27
                iB = 28
                iC = 29
            ElseIf iCycle = 7 Or iCycle = 13 Or iCycle = 18 Then
                iA = 34
                iB = 35
                iC = 36
            ElseIf iCycle = 8 Or iCycle = 14 Or iCycle = 19 Then
                iA = 41
                iB = 42
                iC = 43
            End If

            'process bowl season 198-222
            If League.GameDate = iB + 196 Then
                'DiviCup Elimination
                iCount = ScheduleList(iA).Count
                ' This branch runs when GameDate equals iB + 196. For example, cycle 5 uses 14 +
                ' 196 = 210 and cycle 8 uses 42 + 196 = 238, so several cycles can act on the same
                ' date. It reads list iA and fills list iB.
                For iIndex = 1 To iCount
                    If ScheduleList(iA).Item(iIndex).TournamentNumber = iCycle Then
                        ' Only home seeds 1 to 4 are kept, and each is filed in its own slot, with
                        ' the visitor taken on a tie.
                        If ScheduleList(iA).Item(iIndex).HomeSeed <= 4 Then 'Are we using only HomeSeed
                            iSeed = ScheduleList(iA).Item(iIndex).HomeSeed
                            If ScheduleList(iA).Item(iIndex).HomeScore > ScheduleList(iA).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                                xMatchupTeam(iSeed) = ScheduleList(iA).Item(iIndex).Home
                                xMatchupSeed(iSeed) = ScheduleList(iA).Item(iIndex).HomeSeed
                            Else
                                xMatchupTeam(iSeed) = ScheduleList(iA).Item(iIndex).Visitor
                                xMatchupSeed(iSeed) = ScheduleList(iA).Item(iIndex).VisitorSeed
                            End If
                        End If
                    End If
                Next
                ' iGame restarts for each cycle, so each tournament's unfilled games in list iB
                ' are numbered from 1.
                iGame = 0
                iCount = ScheduleList(iB).Count
                For iIndex = 1 To iCount
                    If ScheduleList(iB).Item(iIndex).TournamentNumber = iCycle Then
                        If ScheduleList(iB).Item(iIndex).Home = 0 Then 'Not yet set by predecessor
                            iGame += 1
                            ' Unfilled games get slot 1 v 4 and then 2 v 3. Any further unfilled
                            ' game of this tournament stays empty.
                            If iGame = 1 Then
                                ScheduleList(iB).Item(iIndex).Home = xMatchupTeam(1)
                                ScheduleList(iB).Item(iIndex).HomeSeed = xMatchupSeed(1)
                                ScheduleList(iB).Item(iIndex).Visitor = xMatchupTeam(4)
                                ScheduleList(iB).Item(iIndex).VisitorSeed = xMatchupSeed(4)
                            ElseIf iGame = 2 Then
                                ScheduleList(iB).Item(iIndex).Home = xMatchupTeam(2)
                                ScheduleList(iB).Item(iIndex).HomeSeed = xMatchupSeed(2)
                                ScheduleList(iB).Item(iIndex).Visitor = xMatchupTeam(3)
                                ScheduleList(iB).Item(iIndex).VisitorSeed = xMatchupSeed(3)
                            End If
                        End If
                    End If
                Next
            ElseIf League.GameDate = iC + 196 Then
                'Diviup JSB Elimination
                iCount = ScheduleList(iB).Count
                ' This step runs one date later, at iC + 196 (for example, 11 + 196 = 207 for
                ' cycle 4). It reads list iB and fills list iC.
                For iIndex = 1 To iCount
                    If ScheduleList(iB).Item(iIndex).TournamentNumber = iCycle Then
                        ' Home seeds 1, 8, 4 and 5 make one half and go to slot 1. Every other
                        ' home seed goes to slot 2 through the Else branch.
                        If ScheduleList(iB).Item(iIndex).HomeSeed = 1 Or ScheduleList(iB).Item(iIndex).HomeSeed = 8 Or ScheduleList(iB).Item(iIndex).HomeSeed = 4 Or ScheduleList(iB).Item(iIndex).HomeSeed = 5 Then
                            iSeed = 1 'Are we using only HomeSeed
                            If ScheduleList(iB).Item(iIndex).HomeScore > ScheduleList(iB).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                                xMatchupTeam(iSeed) = ScheduleList(iB).Item(iIndex).Home
                                xMatchupSeed(iSeed) = ScheduleList(iB).Item(iIndex).HomeSeed
                            Else
                                xMatchupTeam(iSeed) = ScheduleList(iB).Item(iIndex).Visitor
                                xMatchupSeed(iSeed) = ScheduleList(iB).Item(iIndex).VisitorSeed
                            End If
                        Else
                            iSeed = 2 'Are we using only HomeSeed
                            If ScheduleList(iB).Item(iIndex).HomeScore > ScheduleList(iB).Item(iIndex).VisitorScore Then 'Arbitrarily Used Home For Winners
                                xMatchupTeam(iSeed) = ScheduleList(iB).Item(iIndex).Home
                                xMatchupSeed(iSeed) = ScheduleList(iB).Item(iIndex).HomeSeed
                            Else
                                xMatchupTeam(iSeed) = ScheduleList(iB).Item(iIndex).Visitor
                                xMatchupSeed(iSeed) = ScheduleList(iB).Item(iIndex).VisitorSeed
                            End If
                        End If
                    End If
                Next
                ' Each unfilled game of this tournament in list iC gets slot 1 v slot 2, with no
                ' game counter.
                iCount = ScheduleList(iC).Count
                For iIndex = 1 To iCount
                    If ScheduleList(iC).Item(iIndex).TournamentNumber = iCycle Then
                        ' Here too Home = 0 marks a game as unfilled, so a final already written
                        ' on an earlier call is kept.
                        If ScheduleList(iC).Item(iIndex).Home = 0 Then 'Not yet set by predecessor
                            ScheduleList(iC).Item(iIndex).Home = xMatchupTeam(1)
                            ScheduleList(iC).Item(iIndex).HomeSeed = xMatchupSeed(1)
                            ScheduleList(iC).Item(iIndex).Visitor = xMatchupTeam(2)
                            ScheduleList(iC).Item(iIndex).VisitorSeed = xMatchupSeed(2)
                        End If
                    End If
                Next
            End If
        Next
        'Update TeamSkiils when a Human participate in the Tournaments
        For iIndex = 1 To TeamList.Count
            ' The team is processed if either the coach from GetCoachID(1) or the coach chosen
            ' through GetAssignedCoach(2) is human. VB's Or evaluates both lookups, so both coach
            ' entries must resolve even when the first coach is human.
            If CoachList.Item(TeamList.Item(iIndex).GetCoachID(1)).IsHuman Or CoachList.Item(TeamList.Item(iIndex).GetCoachID(TeamList.Item(iIndex).GetAssignedCoach(2))).IsHuman Then
                ' iCycle is reused to pick the schedule list for the current date. For example,
                ' date 205 reads list 9 and date 198 reads list 2.
                iCycle = League.GameDate - 196
                ' iCount is reused as the loop variable over the games of that list.
                For iCount = 1 To ScheduleList(iCycle).Count
                    If ScheduleList(iCycle).Item(iCount).Tournament Then
                        ' A tournament game is rated by default. The checks below turn this off
                        ' until the date passes that tournament's threshold, and a tournament
                        ' number not listed keeps the default.
                        fUpdate = True
                        If ScheduleList(iCycle).Item(iCount).TournamentNumber = 1 Then
                            If League.GameDate <= 197 Then fUpdate = False
                        ElseIf ScheduleList(iCycle).Item(iCount).TournamentNumber = 2 Then
                            If League.GameDate <= 198 Then fUpdate = False
                        ElseIf ScheduleList(iCycle).Item(iCount).TournamentNumber = 3 Or ScheduleList(iCycle).Item(iCount).TournamentNumber = 9 Then
                            ' For example, on date 202 a tournament 3 or 9 game is skipped, and
                            ' from date 203 on it is rated.
                            If League.GameDate <= 202 Then fUpdate = False
                        ElseIf ScheduleList(iCycle).Item(iCount).TournamentNumber = 4 Or ScheduleList(iCycle).Item(iCount).TournamentNumber = 10 Or ScheduleList(iCycle).Item(iCount).TournamentNumber = 15 Then
                            ' The checks work case by case. On date 206 a tournament 4, 10 or 15
                            ' game is rated because 206 > 205, while a tournament 5 game is still
                            ' skipped because 206 <= 209.
                            If League.GameDate <= 205 Then fUpdate = False
                        ElseIf ScheduleList(iCycle).Item(iCount).TournamentNumber = 5 Or ScheduleList(iCycle).Item(iCount).TournamentNumber = 11 Or ScheduleList(iCycle).Item(iCount).TournamentNumber = 16 Then
                            If League.GameDate <= 209 Then fUpdate = False
                        ElseIf ScheduleList(iCycle).Item(iCount).TournamentNumber = 6 Or ScheduleList(iCycle).Item(iCount).TournamentNumber = 12 Or ScheduleList(iCycle).Item(iCount).TournamentNumber = 17 Then
                            ' Tournaments 6, 12 and 17 are held back through date 223, and
                            ' tournaments 7, 13 and 18 through date 230.
                            If League.GameDate <= 223 Then fUpdate = False
                        ElseIf ScheduleList(iCycle).Item(iCount).TournamentNumber = 7 Or ScheduleList(iCycle).Item(iCount).TournamentNumber = 13 Or ScheduleList(iCycle).Item(iCount).TournamentNumber = 18 Then
                            If League.GameDate <= 230 Then fUpdate = False
                        ElseIf ScheduleList(iCycle).Item(iCount).TournamentNumber = 8 Or ScheduleList(iCycle).Item(iCount).TournamentNumber = 14 Or ScheduleList(iCycle).Item(iCount).TournamentNumber = 19 Then
                            If League.GameDate <= 237 Then fUpdate = False
                        End If
                    Else
                        ' Games that are not tournament games are never rated here.
                        fUpdate = False
                    End If
                    If fUpdate Then
                        ' The opponent is whichever side of the game is not this team. If the team
                        ' plays on neither side, the opponent is 0.
                        If ScheduleList(iCycle).Item(iCount).Home = TeamList.Item(iIndex).TeamID Then
                            iTeamGame = ScheduleList(iCycle).Item(iCount).Visitor
                        ElseIf ScheduleList(iCycle).Item(iCount).Visitor = TeamList.Item(iIndex).TeamID Then
                            iTeamGame = ScheduleList(iCycle).Item(iCount).Home
                        Else
                            iTeamGame = 0
                        End If
                        ' RatePlayers is called once for each qualifying game the team plays in,
                        ' with this team first and the opponent second. A game with an unfilled
                        ' opponent slot (0) is skipped.
                        If iTeamGame > 0 Then
                            RatePlayers(TeamList.Item(iIndex).TeamID, iTeamGame)
                        End If
                    End If
                Next
            End If
        Next
        ' The progress value is set only after both the bracket updates and the ratings have
        ' finished.
        g_iProgress = 1
        Return
    End Sub


End Module
