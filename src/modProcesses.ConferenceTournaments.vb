' Advances each conference tournament bracket by one day. For every conference flagged for a
' tournament that has games today, it reads yesterday's results, takes each winner along with that
' winner's seed, and writes them into the open home or visitor sides of today's games for the same
' conference. The bracket shape comes from GetTournType, and the round comes from how many of
' today's games belong to the conference. Each shape maps yesterday's home seeds to today's sides
' in its own way. A second pass, which depends on the filled schedule, then calls RatePlayers for
' teams with a human coach against their tournament opponent today.
Imports EVVITO.ModGlobals
Imports System.Data.SQLite
Imports System.Windows.Forms

Partial Module modProcesses
    ''' <summary>
    ''' Takes no arguments and works only on shared state: ConferenceList, ScheduleList,
    ''' League.GameDate, CoachList and ModGlobals.TeamList. It edits today's schedule entries in
    ''' place. It relies on yesterday's games already holding final scores, because every winner is
    ''' picked by comparing HomeScore with VisitorScore. A tie goes to the visitor, since only a
    ''' strictly higher home score picks the home side.
    ''' </summary>
    Private Sub UpdateConferenceTournaments()
        ' Team1 is the counter in both passes. In the first pass it indexes ConferenceList, and in
        ' the second it indexes ModGlobals.TeamList; both start at 1.
        Dim Team1, HeadCoachID, AssistantCoachID As Integer
        ' Working bracket slots, filled from yesterday's winners and copied into today's games.
        ' Indices 1 to 18 are used, out of the 19 elements 0 to 18. In the lookups that loop over
        ' x, slot x holds the winner of yesterday's game whose home seed was x; the final-day
        ' lookups use slots 1 and 2 for the two sides of the final. This local array hides
        ' ModGlobals.TeamList for the whole method, which is why the second pass names the module
        ' explicitly.
        Dim TeamList(18) As Integer
        ' SeedList(n) is always copied from the same side of the same game as TeamList(n), so the
        ' pair stays matched. Seeds travel with the winner: if seed 5 won at seed 4's game,
        ' TeamList(4) holds seed 5's team and SeedList(4) holds 5. That 5 is then what today's
        ' game receives as the seed for that side.
        Dim SeedList(18) As Integer

        ' Set True before the 8b/8c and 9b semifinal lookups, and cleared when today's schedule
        ' already has this conference's game with home seed 1. It chooses which of the two day
        ' mappings those shapes apply.
        Dim bSimGame As Boolean
        Dim bReady As Boolean
        ' Opponent of the human-coached team in the game being checked during the second pass. It
        ' is set for every tournament game, and is 0 when the team is not in that game.
        Dim OpponentID As Integer
        ' Used by the 14- and 15-team shapes on four-game days. It records whether yesterday's
        ' first conference game found had a home seed in the play-in range.
        Dim bGameFound As Boolean

        ' Each conference is processed on its own, in list order. Nothing computed for one
        ' conference is needed by the next, and the slot arrays are cleared for each one before
        ' use.
        For Team1 = 1 To ConferenceList.Count
            ' A conference without a tournament jumps to NextTeam1, the label just before this
            ' loop's Next, so none of its slots are reset and none of its games are written.
            If ConferenceList(Team1).ConfTourn = False Then GoTo NextTeam1

            'Find all games scheduled that contain the Tournament ID
            Dim ScheduleCount As Integer = 0
            ' Clearing slots 1 to 18 for each conference means a slot whose game is not found
            ' yesterday stays 0, and that 0 is then written into today's team or seed field as is.
            ' Without this reset, a winner from the previous conference could be copied into this
            ' conference's bracket.
            For x As Integer = 1 To 18
                TeamList(x) = 0
                ' SeedList is cleared alongside TeamList, so a leftover seed never sits next to a
                ' cleared team in the same slot.
                SeedList(x) = 0
            Next
            ' Today's games sit in ScheduleList(League.GameDate - 196), and yesterday's in
            ' ScheduleList(League.GameDate - 1 - 196). For GameDate 199, today is list 3 and
            ' yesterday is list 2. The upper bound Count is evaluated once, when the loop starts.
            For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                ' A game belongs to this conference when its TournamentNumber minus 19 equals the
                ' ConferenceID; for ConferenceID 4 that is TournamentNumber 23. The same test is
                ' repeated in every lookup below. Games of other conferences jump to NextGame and
                ' are not counted.
                If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 <> ConferenceList(Team1).ConferenceID Then GoTo NextGame
                'Count number of scheduled Conference Tournament Games
                ScheduleCount += 1
NextGame:
            Next
            ' ScheduleCount, the number of this conference's games today, names the round in every
            ' shape except 4a: larger counts are earlier rounds, and 1 is the final day. With 0
            ' there is nothing to fill and the conference is skipped. A count that a shape has no
            ' branch for leaves its games unchanged.
            If ScheduleCount = 0 Then GoTo NextTeam1

            ' GetTournType is compared as a string in each branch, and a value matching none of
            ' them leaves the conference untouched. The 4a branch does not look at ScheduleCount:
            ' whenever the conference has a game today, it takes yesterday's two results and fills
            ' the open game.
            If ConferenceList(Team1).GetTournType = "4a" Then
                'Each Tournament has unique seeding structure and tree.  Each last game played on day 196 yesterday's games
                'put next night's games in.,'
TryAgain_1:
                ' For x = 1 and 2, the winner of yesterday's game whose home seed is x is stored
                ' in slot x. Only the home seed is matched, so a game where seed x played as
                ' visitor is not found, and slot x then stays 0.
                For x As Integer = 1 To 2
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                ' Team and seed are both taken from the home side here, and both
                                ' from the visitor side below, so TeamList(x) and SeedList(x)
                                ' always describe the same team.
                                TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                            Else
                                ' Taking the visitor means slot x can hold a seed other than x.
                                ' That seed, not x, is what today's game receives for this side.
                                TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                            End If
                            'Seed 1v2
                            game = ScheduleList(League.GameDate - 1 - 196).Count
                        End If
' Assigning Count to game inside the If makes Next step past the end value, which VB fixed when
' the loop began. The scan therefore stops after the first matching game, and any later duplicate
' is ignored. The same pattern ends many of the lookups below.
NextGame_1:
                    Next


                Next
                'Find if they played a game
                For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                    ' Today's conference game with home seed 0 is the open one; it gets slot 1 at
                    ' home and slot 2 as visitor. This scan does not stop early, so every open
                    ' conference game it meets receives the same pair.
                    If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                        'Game Found
                        'Seed 1v2
                        ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                        ' HomeSeed is overwritten with the winner's seed, so the game no longer
                        ' matches the HomeSeed = 0 test afterwards. That holds only while
                        ' SeedList(1) is not 0.
                        ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                        ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                        ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                    End If
NextGame_6:
                Next
            ElseIf ConferenceList(Team1).GetTournType = "6a" Then
                'Each Tournament has unique seeding structure and tree.  Each last game played on day 196 yesterday's games
                'put next day's games in.,'
                If ScheduleCount = 2 Then
                    'Semi and Final Game Determined
TryAgain_2:
                    ' In 6a, two games today means semifinal day: yesterday's games with home
                    ' seeds 3 and 4 give slots 3 and 4. Slots 1 and 2 are not read, because
                    ' today's two games already hold those seeds at home and only need visitors.
                    ' Counts other than 2 and 1 change nothing in this shape.
                    For x As Integer = 3 To 4
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                Else
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_2:
                        Next
                    Next

                    ' Here x is also today's home seed. Home seed 1 gets slot 4 + 1 - 1 = 4 and
                    ' home seed 2 gets slot 3, so seed 1 meets the winner of yesterday's seed-4
                    ' game and seed 2 meets the winner of the seed-3 game.
                    For x As Integer = 1 To 2
                        'Find the Game
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' The game is found by today's home seed, which must already be 1 or
                            ' 2. Only its visitor side is written below, so the scheduled home
                            ' team and home seed stay as they are.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Find Opponent
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(4 + 1 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(4 + 1 - x)
                                'Set loop to finish.
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 196).Count
                            End If
NextGame_3:
                        Next
                    Next

                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' On the final day, the winner of yesterday's conference game with home
                        ' seed 1, 4 or 5 becomes the home finalist in slot 1; the winner of any
                        ' other conference game yesterday becomes the visitor in slot 2. In 6a the
                        ' semifinal fill targets the games with home seeds 1 and 2, so seed 1's
                        ' game gives the home side. The scan has no early exit, so if a group
                        ' holds more than one game, the last one scanned wins.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                ' If the home side lost, slot 1 takes the visiting winner and its
                                ' seed. That team then plays at home in the final, even though it
                                ' was the visitor yesterday.
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        ' The open game today, home seed 0, receives slot 1 at home and slot 2 as
                        ' visitor. Its HomeSeed becomes the home finalist's seed.
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Game Found
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
                    Next

                End If
            ElseIf ConferenceList(Team1).GetTournType = "7a" Then
                'Each Tournament has unique seeding structure and tree.  Each last game played on day 196 yesterday's games
                'put next day's games in.',
                If ScheduleCount = 2 Then
                    'Semi and Final Game Determined
                    'First Find Game 1 Winner and Assign them to Seed 4
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' In 7a, two games today means semifinal day. The winner of yesterday's
                        ' home-seed-4 game goes to slot 4, read in its own loop because slot 4
                        ' feeds today's seed-1 game while slots 2 and 3 feed the open game.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(4) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(4) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(4) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(4) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                            'Seed 1v2
                            game = ScheduleList(League.GameDate - 1 - 196).Count
                        End If
NextGame_4:
                    Next

                    ' Yesterday's games with home seeds 2 and 3 give slots 2 and 3, and those two
                    ' winners meet each other today.
                    For x As Integer = 2 To 3
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                Else
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_5:
                        Next
                    Next

                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        ' Today's home-seed-1 game takes the slot 4 winner as visitor, and its
                        ' home side is left as scheduled. The scan stops at the first such game.
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 1 Then
                            'Game Found
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(4)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(4)
                            'Set loop to finish.
                            game = ScheduleList(League.GameDate - 196).Count
                        End If
                    Next

                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        ' The first open conference game today gets slot 2 at home and slot 3 as
                        ' visitor. The scan then stops, so a second open game would stay unfilled.
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Game Found
                            'Seed 2v3
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(2)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(3)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(3)
                            'Set loop to finish.
                            game = ScheduleList(League.GameDate - 196).Count
                        End If
                    Next

                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' The final day uses the same grouping as 6a: a game with home seed 1, 4
                        ' or 5 gives slot 1, and any other conference game gives slot 2. In 7a
                        ' yesterday's semifinals were the seed-1 game and the game whose home seed
                        ' was set from SeedList(2).
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        ' The open game gets slot 1 at home and slot 2 as visitor. Unlike the 7a
                        ' semifinal fill, this scan does not stop at the first match.
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
                    Next

                End If
            ElseIf ConferenceList(Team1).GetTournType = "8a" Then
                ' In 8a, two games today means semifinal day and one means the final. Any other
                ' count, such as four, leaves the games unchanged here.
                If ScheduleCount = 2 Then
                    'Each Tournament has unique seeding structure and tree.  Each last game played on day 196 yesterday's games
                    'put next day's games in.,'
TryAgain_3:
                    ' Yesterday's games with home seeds 1 to 4 give slots 1 to 4. Example: if seed
                    ' 1 beat its visitor and seed 5 won at seed 4's game, slot 1 holds seed 1's
                    ' team with SeedList(1) = 1, and slot 4 holds seed 5's team with SeedList(4) =
                    ' 5.
                    For x As Integer = 1 To 4
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                Else
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_7:
                        Next
                    Next
                    'Find if they played a game
TryAgain_4:
                    ' Two passes fill the two open games. x = 1 pairs slot 1 with slot 5 - 1 = 4,
                    ' and x = 2 pairs slot 2 with slot 3. Each pass stops at the first conference
                    ' game whose HomeSeed is still 0. Writing the winner's seed into that game
                    ' makes the second pass skip it and land on the other open game.
                    For x As Integer = 1 To 2
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' If SeedList(1) is 0 because no seed-1 result was found, the first
                            ' game keeps HomeSeed 0. The x = 2 pass then writes over it with slots
                            ' 2 and 3.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                                'Game Found
                                'Seed 1v2
                                ScheduleList(League.GameDate - 196)(game).Home = TeamList(x)
                                ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(x)
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(5 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(5 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count
                            End If
NextGame_8:
                        Next
                    Next
                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' Final-day grouping for 8a: a game with home seed 1, 8, 4 or 5 gives slot
                        ' 1, and any other conference game gives slot 2.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
                    Next
                End If
            ElseIf ConferenceList(Team1).GetTournType = "8b" Or ConferenceList(Team1).GetTournType = "8c" Then
                ' 8b and 8c share one branch. A two-game day can be either of two days, told apart
                ' by whether this conference already has a home-seed-1 game today.
                If ScheduleCount = 2 Then
                    'Each Tournament has unique seeding structure and tree.  Each last game played on day 196 yesterday's games
                    'put next day's games in.,'
                    bSimGame = True
                    'For 8C Check if the first game has been played on day 197 SemiFinal1
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        ' Any of today's conference games with home seed 1 clears the flag. The
                        ' flag can only change from True to False here, so continuing the scan
                        ' after a match cannot set it back.
                        If ScheduleList(League.GameDate - 196)(game).HomeSeed = 1 And ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then bSimGame = False
                    Next
                    ' With no seed-1 game today, yesterday's home-seed-5 and home-seed-6 games are
                    ' read into slots 5 and 6, and those winners are placed against today's seed-3
                    ' and seed-4 games.
                    If bSimGame Then
                        'Need to process First Round
TryAgain_5:
                        For x As Integer = 5 To 6
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                                If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Which team won
                                    If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    Else
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    End If
                                    'Seed 1v2
                                    game = ScheduleList(League.GameDate - 1 - 196).Count
                                End If
NextGame_9:
                            Next

                        Next
TryAgain_6:
                        ' Home seed 3 gets slot 9 - 3 = 6 and home seed 4 gets slot 5. Only the
                        ' visitor side is written.
                        For x As Integer = 3 To 4
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                                If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Seed 1v2
                                    ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(9 - x)
                                    ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(9 - x)
                                    'Set loop to finish.
                                    game = ScheduleList(League.GameDate - 196).Count

                                End If

                            Next
                        Next
                    Else
TryAgain_7:
                        ' A seed-1 game is already on today's schedule, so yesterday's home-seed-3
                        ' and home-seed-4 games give slots 3 and 4.
                        For x As Integer = 3 To 4
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                                If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Which team won
                                    If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    Else
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    End If
                                    'Seed 1v2
                                    game = ScheduleList(League.GameDate - 1 - 196).Count

                                End If
NextGame_10:
                            Next
                        Next
TryAgain_8:
                        ' Home seed 1 gets slot 5 - 1 = 4 and home seed 2 gets slot 3, again
                        ' writing only the visitor.
                        For x As Integer = 1 To 2
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                                If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Seed 1v2
                                    ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(5 - x)
                                    ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(5 - x)
                                    'Set loop to finish.
                                    game = ScheduleList(League.GameDate - 196).Count

                                End If
NextGame_12:
                            Next
                        Next

                    End If

                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
TryAgain_9:
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' The final day for 8b/8c uses the 8a grouping: a game with home seed 1,
                        ' 8, 4 or 5 gives slot 1, and any other conference game gives slot 2.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
                    Next
                End If
            ElseIf ConferenceList(Team1).GetTournType = "9a" Then
                'Each Tournament has unique seeding structure and tree.  Each last game played on day 196 yesterday's games
                'put next day's games in.,'
                If ScheduleCount = 4 Then
                    'Play-In Game Complete Day 197
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' On a four-game day in 9a, only yesterday's home-seed-8 game is read, and
                        ' its winner goes to slot 8.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 8 Then
                            'Game Found
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(8) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(8) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(8) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(8) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                            ' Stopping at the first home-seed-8 game keeps a later match from
                            ' replacing slot 8.
                            game = ScheduleList(League.GameDate - 1 - 196).Count
                        End If

                    Next
                    'Play Game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        ' Today's home-seed-1 game takes slot 8 as visitor. The other conference
                        ' games today are left as scheduled.
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 1 Then
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(8)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(8)
                            game = ScheduleList(League.GameDate - 196).Count
                        End If
                    Next
                ElseIf ScheduleCount = 2 Then
                    'Semi and Final Game Determined
                    'Find if they played a game
TryAgain_10:
                    ' With two games today, yesterday's home seeds 1 to 4 give slots 1 to 4 for
                    ' the semifinals.
                    For x As Integer = 1 To 4
                        'Find Quarterfinal winners for the semifinals
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_14:
                        Next

                    Next
                    'Find if they played a game
TryAgain_11:
                    ' As in 8a, x = 1 fills the first open game with slots 1 and 4, and x = 2
                    ' fills the next with slots 2 and 3.
                    For x As Integer = 1 To 2
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                                'Game Found
                                'Seed 1v2 vs 3v4
                                ScheduleList(League.GameDate - 196)(game).Home = TeamList(x)
                                ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(x)
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(5 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(5 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count
                            End If
NextGame_15:
                        Next
                    Next
                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' The final-day grouping for 9a adds home seed 9: a game with home seed 1,
                        ' 8, 9, 4 or 5 gives slot 1, and any other conference game gives slot 2.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 9 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
                    Next
                End If
            ElseIf ConferenceList(Team1).GetTournType = "9b" Then
                ' 9b acts only on two-game and one-game days; other counts leave its games
                ' unchanged.
                If ScheduleCount = 2 Then

                    ' Reset for this conference before the scan, so a result from an earlier 8b/8c
                    ' or 9b conference does not carry over.
                    bSimGame = True
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        If ScheduleList(League.GameDate - 196)(game).HomeSeed = 1 And ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then bSimGame = False
                    Next
                    If bSimGame Then
                        'Each Tournament has unique seeding structure and tree.  Each last game played on day 196 yesterday's games
                        'put next day's games in.,'
TryAgain_12:
                        ' With no seed-1 game today, yesterday's home seeds 4, 5 and 6 give slots
                        ' 4, 5 and 6.
                        For x As Integer = 4 To 6
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                                If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Which team won
                                    If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    Else
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    End If
                                    'Seed 1v2
                                    game = ScheduleList(League.GameDate - 1 - 196).Count
                                End If
NextGame_16:
                            Next

                        Next
                        'Each Tournament has unique seeding structure and tree.  Each last game played on day 196 yesterday's games
                        'put next day's games in.,'
                        'Find Game 1 winner and assign them to #3
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' Today's home-seed-3 game takes slot 6 as visitor, and an open game
                            ' takes slot 4 at home and slot 5 as visitor. The scan runs to the
                            ' end, so every open conference game it meets gets that pair.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 3 Then
                                'Game Found
                                'Seed 3v6
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(6)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(6)
                            ElseIf ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                                'Game Found
                                'Seed 4v5
                                ScheduleList(League.GameDate - 196)(game).Home = TeamList(4)
                                ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(4)
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(5)
                                ' The open game's HomeSeed becomes slot 4's seed, replacing the 0
                                ' that marked it as open.
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(5)
                            End If
NextGame_17:
                        Next
                    Else
                        '#3 vs Lowest SemiFinal Losers
                        'Find #3
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            ' A seed-1 game is already scheduled. Yesterday's home-seed-3 game
                            ' gives slot 3, and any other conference game yesterday gives slot 4.
                            ' If there are several such other games, the last one scanned fills
                            ' slot 4.
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 3 Then
                                'Game Found
                                'Whichever Team won "3" Assgn it to that Variable
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(3) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(3) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(3) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(3) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                            ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                                'Other Game Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(4) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(4) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(4) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(4) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                            End If
                        Next

                        ' Home seed 1 takes slot 5 - 1 = 4 and home seed 2 takes slot 3. Only
                        ' visitors are written.
                        For x As Integer = 1 To 2
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                                If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Seed 1v2
                                    ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(5 - x)
                                    ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(5 - x)
                                    'Set loop to finish.
                                    game = ScheduleList(League.GameDate - 196).Count
                                End If
NextGame_18:
                            Next
                        Next
                    End If
                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' Same final-day grouping as 9a: a game with home seed 1, 8, 9, 4 or 5
                        ' gives slot 1, and other conference games give slot 2.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 9 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
NextGame_19:
                    Next


                End If
            ElseIf ConferenceList(Team1).GetTournType = "10a" Then
                ' In 10a, with three games today, yesterday's home seeds 5, 6 and 7 give slots 5
                ' to 7.
                If ScheduleCount = 3 Then

                    'Quarter-Final Game
                    'Find if they played a game
                    For x As Integer = 5 To 7
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_20:
                        Next
                    Next
                    'Loadup next round with winners
                    For x As Integer = 2 To 4
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' Today's home seeds 2, 3 and 4 take visitors from slot 9 - x, that is
                            ' slots 7, 6 and 5. The seed-1 game is not touched on this day.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Seed 1v2
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(9 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(9 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count
                            End If
NextGame_21:
                        Next
                    Next
                ElseIf ScheduleCount = 2 Then
                    'Semi-Final Game
                    For x As Integer = 2 To 4
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            ' With two games today, yesterday's home seeds 2, 3 and 4 give slots 2
                            ' to 4. Slot 1 is not read, because today's seed-1 game already has
                            ' its home team.
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_22:
                        Next
                    Next
                    'Play Game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        ' One pass covers both of today's games: home seed 1 takes slot 4 as
                        ' visitor, and an open game takes slot 2 at home and slot 3 as visitor.
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 1 Then
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(4)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(4)
                        ElseIf ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(2)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(3)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(3)
                        End If
                    Next

                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' Final-day grouping for 10a: a game with home seed 1, 10, 4 or 5 gives
                        ' slot 1, and any other conference game gives slot 2.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 10 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
                    Next
                End If
            ElseIf ConferenceList(Team1).GetTournType = "10b" Then
                ' In 10b, with four games today, yesterday's home seeds 7 and 8 give slots 7 and
                ' 8.
                If ScheduleCount = 4 Then
                    'Quarter-Final Game
                    For x As Integer = 7 To 8
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_23:
                        Next
                    Next
                    'Loadup Quarter-Final Games with first round winners
                    For x As Integer = 1 To 2
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' Home seed 1 takes slot 9 - 1 = 8 and home seed 2 takes slot 7.
                            ' Today's games with home seeds 3 and 4 are not changed here.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Seed 1v2
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(9 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(9 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count
                            End If
NextGame_24:
                        Next
                    Next
                ElseIf ScheduleCount = 2 Then
                    'Semi-Final Game
                    For x As Integer = 1 To 4
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            ' With two games today, yesterday's home seeds 1 to 4 give slots 1 to
                            ' 4.
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_25:
                        Next
                    Next
                    'Play Game
                    For x As Integer = 1 To 2
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' x = 1 fills the first open game with slots 1 and 4, and x = 2 fills
                            ' the next with slots 2 and 3.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                                'Game Found
                                'Seed 1v2 vs 3v4
                                ScheduleList(League.GameDate - 196)(game).Home = TeamList(x)
                                ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(x)
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(5 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(5 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count
                            End If
NextGame_26:
                        Next
                    Next
                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' Final-day grouping for 10b: a game with home seed 1, 8, 9, 4 or 5 gives
                        ' slot 1, and any other conference game gives slot 2.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 9 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
NextGame_27:
                    Next

                End If
            ElseIf ConferenceList(Team1).GetTournType = "11a" Or ConferenceList(Team1).GetTournType = "11b" Then
                ' 11a and 11b share this branch. With four games today, yesterday's home seeds 6,
                ' 7 and 8 give slots 6 to 8.
                If ScheduleCount = 4 Then
                    'Quarter-Final Game
                    For x As Integer = 6 To 8
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_28:
                        Next
                    Next
                    'Loadup Quarter-Final Games with first round winners
                    For x As Integer = 1 To 3
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' Home seeds 1, 2 and 3 take visitors from slot 9 - x, that is 8, 7
                            ' and 6. Today's home-seed-4 game is not changed here.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Seed 1v2
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(9 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(9 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count
                            End If
NextGame_29:
                        Next
                    Next

                ElseIf ScheduleCount = 2 Then
                    'Semi-Final Game
                    For x As Integer = 1 To 4
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            ' With two games today, yesterday's home seeds 1 to 4 give slots 1 to
                            ' 4.
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_30:
                        Next
                    Next
                    'Play Game
                    For x As Integer = 1 To 2
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' Open games get slots 1 and 4, then 2 and 3, as in the other
                            ' semifinal fills.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                                'Game Found
                                'Seed 1v2 vs 3v4
                                ScheduleList(League.GameDate - 196)(game).Home = TeamList(x)
                                ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(x)
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(5 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(5 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count
                            End If
                        Next
                    Next

                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' Final-day grouping for 11a/11b: a game with home seed 1, 8, 9, 4 or 5
                        ' gives slot 1, and any other conference game gives slot 2.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 9 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
NextGame_31:
                    Next


                End If
            ElseIf ConferenceList(Team1).GetTournType = "12a" Or ConferenceList(Team1).GetTournType = "12b" Then
                ' 12a and 12b share this branch. With four games today, yesterday's home seeds 5
                ' to 8 give slots 5 to 8.
                If ScheduleCount = 4 Then
                    'Quarter-Final Game
                    For x As Integer = 5 To 8
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_32:
                        Next
                    Next
                    'Loadup Quarter-Final Games with first round winners
                    For x As Integer = 1 To 4
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' Each of today's seeded games takes its visitor from slot 9 - x: home
                            ' seed 1 meets slot 8, 2 meets 7, 3 meets 6, and 4 meets 5.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Seed 1v2
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(9 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(9 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count
                            End If
NextGame_33:
                        Next
                    Next

                ElseIf ScheduleCount = 2 Then
                    'Semi-Final Game
                    For x As Integer = 1 To 4
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            ' With two games today, yesterday's home seeds 1 to 4 give the four
                            ' semifinal slots.
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_34:
                        Next
                    Next
                    'Play Game
                    For x As Integer = 1 To 2
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' x = 1 fills the first open game with slots 1 and 4, and x = 2 fills
                            ' the next with slots 2 and 3.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                                'Game Found
                                'Seed 1v2 vs 3v4
                                ScheduleList(League.GameDate - 196)(game).Home = TeamList(x)
                                ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(x)
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(5 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(5 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count
                            End If
NextGame_35:
                        Next
                    Next
                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' The final-day grouping adds home seed 12: a game with home seed 1, 8, 9,
                        ' 4, 5 or 12 gives slot 1, and any other conference game gives slot 2.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 9 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 12) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
NextGame_36:
                    Next


                End If
            ElseIf ConferenceList(Team1).GetTournType = "13a" Or ConferenceList(Team1).GetTournType = "13b" Then
                ' 13a and 13b share this branch. With four games today, yesterday's home seeds 4
                ' to 8 give slots 4 to 8, so slot 4 holds the winner of yesterday's home-seed-4
                ' game.
                If ScheduleCount = 4 Then
                    'Quarter-Final Game
                    For x As Integer = 4 To 8
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_37:
                        Next
                    Next
                    'No bye for this team
                    'Loadup Quarter-Final Games with first round winners
                    For x As Integer = 1 To 4
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' For x = 1 to 3, today's home-seed-x game takes slot 9 - x as
                            ' visitor. For x = 4, the first conference game met with home seed 4
                            ' or home seed 0 is used: a seed-4 game only gets slot 5 as visitor,
                            ' while an open game gets slot 4 at home and slot 5 as visitor.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Seed 1v2
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(9 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(9 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count

                            ElseIf ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 And x = 4 Then
                                'Team with a bye
                                'Seed 1v2
                                ScheduleList(League.GameDate - 196)(game).Home = TeamList(4)
                                ' The open game's HomeSeed becomes slot 4's seed. The next day's
                                ' lookup for slot 4 accepts home seed 4 or 13.
                                ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(4)
                                'Which ever game the teams bye goes to
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(9 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(9 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count
                            End If

NextGame_38:
                        Next
                    Next
                ElseIf ScheduleCount = 2 Then
                    'Semi-Final Game
                    For x As Integer = 1 To 3
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            ' With two games today, yesterday's home seeds 1 to 3 give slots 1 to
                            ' 3. Slot 4 is read separately below.
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_39:
                        Next
                    Next
                    'Team With the Bye
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' Slot 4 comes from yesterday's first conference game with home seed 4 or
                        ' 13, so it is found whichever of those two seeds held the home side.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 13) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(4) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(4) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(4) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(4) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                            'Seed 1v2
                            game = ScheduleList(League.GameDate - 1 - 196).Count

                        End If
NextGame_40:
                    Next
                    'Play Game
                    For x As Integer = 1 To 2
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' x = 1 fills the first open game with slots 1 and 4, and x = 2 fills
                            ' the next with slots 2 and 3.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                                'Game Found
                                'Seed 1v2 vs 3v4
                                ScheduleList(League.GameDate - 196)(game).Home = TeamList(x)
                                ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(x)
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(5 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(5 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count
                            End If
NextGame_41:
                        Next
                    Next
                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' The final-day grouping adds home seeds 12 and 13: a game with home seed
                        ' 1, 8, 9, 4, 5, 12 or 13 gives slot 1, and any other conference game
                        ' gives slot 2.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 9 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 12 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 13) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If

                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
NextGame_42:
                    Next


                End If
            ElseIf ConferenceList(Team1).GetTournType = "14a" Or ConferenceList(Team1).GetTournType = "14b" Then
                ' Cleared before the round test, so a play-in result from an earlier 14- or
                ' 15-team conference cannot carry into this one.
                bGameFound = False
                If ScheduleCount = 4 Then
                    'Quarter-Final Game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' Only the first conference game found yesterday is judged, and a home
                        ' seed of 11 or more marks yesterday as the play-in day. If yesterday had
                        ' no conference game, the flag stays False and the first-round path runs.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Game Found, Determine if the tournament has play-In
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed >= 11 Then
                                ' The flag reflects only that first game, because the scan exits
                                ' right after setting it.
                                bGameFound = True
                            Else
                                bGameFound = False
                            End If
                            'Found Game Exit Loop '
                            game = ScheduleList(League.GameDate - 1 - 196).Count
                        End If
NextGame_43:
                    Next
                    'Play-In Game Completed
                    If bGameFound Then
                        'Its a Play-In Round
                        For x As Integer = 11 To 12
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                                ' Play-in day: yesterday's home seeds 11 and 12 give slots 11 and
                                ' 12.
                                If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Which team won
                                    If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                    Else
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                    End If
                                    'Seed 1v2
                                    game = ScheduleList(League.GameDate - 1 - 196).Count
                                End If
NextGame_44:
                            Next
                        Next
                        'Quarter-Final Game
                        For x As Integer = 5 To 6
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                                ' Home seed 5 takes slot 17 - 5 = 12 and home seed 6 takes slot
                                ' 11. Today's other conference games are not changed here.
                                If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Seed 1v2
                                    ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(17 - x)
                                    ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(17 - x)
                                    'Set loop to finish.
                                    game = ScheduleList(League.GameDate - 196).Count
                                End If
NextGame_45:
                            Next
                        Next
                    Else
                        '8 Teams in Tournament
                        For x As Integer = 5 To 8
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                                ' With no play-in yesterday, yesterday's home seeds 5 to 8 give
                                ' slots 5 to 8.
                                If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Which team won
                                    If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                    Else
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                    End If
                                    'Seed 1v2
                                    game = ScheduleList(League.GameDate - 1 - 196).Count
                                End If
NextGame_46:
                            Next
                        Next
                        'No bye for this team
                        'Loadup Quarter-Final Games with first round winners
                        For x As Integer = 1 To 4
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                                ' Home seed x takes slot 9 - x: 1 meets 8, 2 meets 7, 3 meets 6,
                                ' and 4 meets 5.
                                If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Seed 1v2
                                    ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(9 - x)
                                    ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(9 - x)
                                    'Set loop to finish.
                                    game = ScheduleList(League.GameDate - 196).Count
                                End If
NextGame_47:
                            Next
                        Next
                    End If
                ElseIf ScheduleCount = 2 Then
                    'Semi-Final Game
                    For x As Integer = 1 To 4
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            ' With two games today, yesterday's home seeds 1 to 4 give slots 1 to
                            ' 4.
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_48:
                        Next
                    Next
                    'Play Game
                    For x As Integer = 1 To 2
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' x = 1 fills the first open game with slots 1 and 4, and x = 2 fills
                            ' the next with slots 2 and 3.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                                'Game Found
                                'Seed 1v2 vs 3v4
                                ScheduleList(League.GameDate - 196)(game).Home = TeamList(x)
                                ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(x)
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(5 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(5 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count

                            End If
NextGame_49:
                        Next
                    Next
                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' Final-day grouping for 14a/14b: a game with home seed 1, 8, 9, 4, 5, 12
                        ' or 13 gives slot 1, and any other conference game gives slot 2.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 9 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 12 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 13) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
NextGame_50:
                    Next


                End If
            ElseIf ConferenceList(Team1).GetTournType = "15a" Then
                ' Cleared for each conference, as in the 14-team branch, so an earlier verdict
                ' cannot leak in.
                bGameFound = False
                If ScheduleCount = 4 Then
                    'Quarter-Final Game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' Here the play-in test is home seed 10 or more, matching the play-in
                        ' seeds 10 to 12 read below. Only the first conference game found
                        ' yesterday decides.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Game Found, Determine if the tournament has play-In
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed >= 10 Then
                                bGameFound = True
                            Else
                                bGameFound = False
                            End If
                            'Found Game Exit Loop '
                            game = ScheduleList(League.GameDate - 1 - 196).Count
                        End If
NextGame_51:
                    Next
                    'Play-In Game Completed
                    If bGameFound Then
                        'Its a Play-In Round
                        For x As Integer = 10 To 12
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                                ' Play-in day: yesterday's home seeds 10, 11 and 12 give slots 10
                                ' to 12.
                                If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Which team won
                                    If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                    Else
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                    End If
                                    'Seed 1v2
                                    game = ScheduleList(League.GameDate - 1 - 196).Count
                                End If
NextGame_52:
                            Next
                        Next
                        'Quarter-Final Game
                        For x As Integer = 5 To 7
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                                ' Home seeds 5, 6 and 7 take visitors from slot 17 - x, that is
                                ' 12, 11 and 10. Today's home-seed-8 game is not changed here.
                                If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Seed 1v2
                                    ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(17 - x)
                                    ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(17 - x)
                                    'Set loop to finish.
                                    game = ScheduleList(League.GameDate - 196).Count
                                End If
NextGame_53:
                            Next
                        Next
                    Else
                        '8 Teams in Tournament
                        For x As Integer = 5 To 8
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                                ' With no play-in yesterday, home seeds 5 to 8 give slots 5 to 8.
                                If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Which team won
                                    If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                    Else
                                        SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                        TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                    End If
                                    'Seed 1v2
                                    game = ScheduleList(League.GameDate - 1 - 196).Count
                                End If
NextGame_54:
                            Next
                        Next
                        'No bye for this team
                        'Loadup Quarter-Final Games with first round winners
                        For x As Integer = 1 To 4
                            'Find if they played a game
                            For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                                ' Visitors come from slot 9 - x: 1 meets 8, 2 meets 7, 3 meets 6,
                                ' and 4 meets 5.
                                If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = x Then
                                    'Game Found
                                    'Seed 1v2
                                    ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(9 - x)
                                    ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(9 - x)
                                    'Set loop to finish.
                                    game = ScheduleList(League.GameDate - 196).Count
                                End If
NextGame_55:
                            Next
                        Next
                    End If
                ElseIf ScheduleCount = 2 Then
                    'Semi-Final Game
                    For x As Integer = 1 To 4
                        'Find if they played a game
                        For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                            ' With two games today, yesterday's home seeds 1 to 4 give slots 1 to
                            ' 4.
                            If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = x Then
                                'Game Found
                                'Which team won
                                If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                                Else
                                    SeedList(x) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                    TeamList(x) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                                End If
                                'Seed 1v2
                                game = ScheduleList(League.GameDate - 1 - 196).Count
                            End If
NextGame_56:
                        Next
                    Next
                    'Play Game
                    For x As Integer = 1 To 2
                        For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                            ' x = 1 fills the first open game with slots 1 and 4, and x = 2 fills
                            ' the next with slots 2 and 3.
                            If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                                'Game Found
                                'Seed 1v2 vs 3v4
                                ScheduleList(League.GameDate - 196)(game).Home = TeamList(x)
                                ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(x)
                                ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(5 - x)
                                ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(5 - x)
                                'Set loop to finish.
                                game = ScheduleList(League.GameDate - 196).Count

                            End If
NextGame_57:
                        Next
                    Next
                ElseIf ScheduleCount = 1 Then
                    'Final Game Determined
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 1 - 196).Count
                        ' The final-day grouping is the same as in the 14-team shapes: a game with
                        ' home seed 1, 8, 9, 4, 5, 12 or 13 gives slot 1, and other conference
                        ' games give slot 2.
                        If ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And (ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 1 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 8 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 9 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 4 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 5 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 12 Or ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed = 13) Then
                            'Game Found
                            'Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(1) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(1) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        ElseIf ScheduleList(League.GameDate - 1 - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID Then
                            'Second Game Found Which team won
                            If ScheduleList(League.GameDate - 1 - 196)(game).HomeScore > ScheduleList(League.GameDate - 1 - 196)(game).VisitorScore Then
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).HomeSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Home
                            Else
                                SeedList(2) = ScheduleList(League.GameDate - 1 - 196)(game).VisitorSeed
                                TeamList(2) = ScheduleList(League.GameDate - 1 - 196)(game).Visitor
                            End If
                        End If
                    Next
                    'Find if they played a game
                    For game As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                        ' The open game gets slot 1 at home and slot 2 as visitor, and its
                        ' HomeSeed becomes slot 1's seed.
                        If ScheduleList(League.GameDate - 196)(game).TournamentNumber - 19 = ConferenceList(Team1).ConferenceID And ScheduleList(League.GameDate - 196)(game).HomeSeed = 0 Then
                            'Seed 1v2
                            ScheduleList(League.GameDate - 196)(game).Home = TeamList(1)
                            ScheduleList(League.GameDate - 196)(game).HomeSeed = SeedList(1)
                            ScheduleList(League.GameDate - 196)(game).Visitor = TeamList(2)
                            ScheduleList(League.GameDate - 196)(game).VisitorSeed = SeedList(2)
                        End If
NextGame_58:
                    Next


                End If
            End If
' Both skip jumps above land here, and so does every conference that finishes its branch; each
' then moves on to the next conference.
NextTeam1:
        Next
        ' ModGlobals.TeamList is named in full because the local TeamList array hides it. The team
        ' count is read once here.
        Dim TeamCount As Integer = ModGlobals.TeamList.Count
        ' A team counts as human-controlled when either of two CoachList entries is human: the one
        ' at GetCoachID(1), or the one at GetCoachID applied to GetAssignedCoach(2).
        For Team1 = 1 To TeamCount
            'Human Controlled
            If CoachList(ModGlobals.TeamList(Team1).GetCoachID(1)).IsHuman Or CoachList(ModGlobals.TeamList(Team1).GetCoachID(ModGlobals.TeamList(Team1).GetAssignedCoach(2))).IsHuman Then
                ' Stage is today's index, the same GameDate - 196 used in the filling pass, so the
                ' home and visitor read here are the ones just written into the brackets.
                Dim Stage As Integer = League.GameDate - 196
                ' This ScheduleCount is a separate local that holds the number of all games today,
                ' not the per-conference count used above.
                Dim ScheduleCount As Integer = ScheduleList(Stage).Count
                For game As Integer = 1 To ScheduleCount
                    Dim bTourney As Boolean
                    ' Only games flagged Tournament can lead to a rating; any other game sets
                    ' bTourney False and is skipped.
                    If ScheduleList(Stage)(game).Tournament = True Then
                        bTourney = True
                        If ConferenceList(ModGlobals.TeamList(Team1).ConferenceID).Prestige > 23 Then
                            If ConferenceList(ModGlobals.TeamList(Team1).ConferenceID).Prestige <= 39 Then
                            ElseIf ConferenceList(ModGlobals.TeamList(Team1).ConferenceID).Prestige <= 59 Or ConferenceList(ModGlobals.TeamList(Team1).ConferenceID).GetTournType = "14a" Then
                            ElseIf ConferenceList(ModGlobals.TeamList(Team1).ConferenceID).GetTournType = "15a" Then
                            End If
                        End If
                    Else
                        bTourney = False
                    End If
                    If bTourney Then
                        ' The team's TeamID is compared with Home first and Visitor second;
                        ' whichever side holds the team, the other side is the opponent.
                        If ScheduleList(Stage)(game).Home = ModGlobals.TeamList(Team1).TeamID Then
                            OpponentID = ScheduleList(Stage)(game).Visitor
                        ElseIf ScheduleList(Stage)(game).Visitor = ModGlobals.TeamList(Team1).TeamID Then
                            OpponentID = ScheduleList(Stage)(game).Home
                        Else
                            ' Resetting to 0 for a game without this team keeps an opponent found
                            ' in an earlier game from triggering another rating.
                            OpponentID = 0
                        End If
                        If OpponentID > 0 Then
                            ' RatePlayers receives the team's ID first and the opponent's second,
                            ' once for each of today's tournament games that lists the team. A
                            ' side left at 0 because no winner was found gives OpponentID 0, so no
                            ' call is made.
                            RatePlayers(ModGlobals.TeamList(Team1).TeamID, OpponentID)
                        End If
                    End If
                Next
            End If
        Next
        'Update Progress
        g_iProgress = 1
    End Sub

End Module
