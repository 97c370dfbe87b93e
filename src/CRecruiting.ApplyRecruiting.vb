' Runs one recruiting pass over every team and recruit, turning each team's queued actions into
' changes in recruit interest and then refreshing each recruit's ranked list of teams. Each team's
' phone calls, game tapes, live scouting, campus visits and home visits are handled in turn. These
' steps read the team's slot lists, the coach in slot 1 and the coach picked by
' GetAssignedCoach(1), and write Interest, PointsSpent, Visited and coach RecPoints. Human-run
' teams with human coaches get emails, recruit notes and a sound through g_ownerDB. After all
' teams are done it marks which teams may be ranked, rebuilds the top-10 list of each recruit not
' yet verbal or signed (from GameDate 64 on), then rolls for phone call feedback, so that feedback
' sees interest after this pass's changes.
Imports ElectricUI.Au.DataAccess

Partial Public Class CRecruiting
    ''' <summary>
    ''' Takes no arguments and returns nothing, so every effect is a change to the shared TeamList,
    ''' RecruitList and CoachList objects or a database row. Several sections roll RandomRange, so
    ''' two runs on the same state can give different results. A slot value of 0 in any of the
    ''' team's action lists means an empty slot and is skipped.
    ''' </summary>
    Private Sub ApplyRecruiting()
        Dim s As Integer
        ' PointsRemaining and RecruitID are scratch buffers for the top-10 ranking below: for one
        ' recruit at a time, slot k holds the k-th qualifying team's interest and that team's
        ' TeamID. Slots 1 to 363 are used, so the ranking relies on TeamList.Count staying within
        ' that bound.
        Dim PointsRemaining(0 To 363) As Integer
        Dim RecruitID(0 To 363) As Integer
        ' scoutroll is shared by every section; in the difficulty branches only
        ' RecruitingDifficulty 0 to 3 assigns it, so any other value leaves the previous roll in
        ' place.
        Dim x, y, z, xx, scoutroll, iSpend, pvalue, discDiff, tempDiff, interestLevel As Integer
        Dim temp, swap, temp2, swap2 As Integer
        Dim anyoffer As Boolean
        ' madeOffer is indexed by position in TeamList and marks the teams allowed into a
        ' recruit's top-10 ranking.
        Dim madeOffer(0 To 363) As Boolean
        Dim values As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)
        Dim sql As String
        Dim val As String
        Dim noteText As String
        Dim fee As Integer
        Dim increase As Integer

        ' Each team's actions run in a fixed order: calls, tapes, live scouting, campus visits,
        ' home visits. Interest raised by a call is already in place when the campus and home
        ' visit tables read Interest for the same team later in this pass.
        For x = 1 To TeamList.Count
            With TeamList.Item(x)
                'phone calls
                For y = 1 To 50
                    ' A call slot counts only when it names a recruit and the team has an assigned
                    ' coach, whose GetRecruiting(1) is the target for the roll below. Up to 50
                    ' calls are processed per team.
                    If (.GetCallList(y) > 0) And (.GetCoachID(.GetAssignedCoach(1)) > 0) Then
                        With RecruitList.Item(.GetCallList(y))
                            If TeamList.Item(x).HumanOwned = True Then
                                ' Human-run teams roll against a wider range as
                                ' RecruitingDifficulty rises, so the same coach rating fails more
                                ' often: with GetRecruiting(1) = 60, rolls of 61 and above fail,
                                ' which is 20 of the values from 1 to 80 but 115 of those from 1
                                ' to 175.
                                If League.RecruitingDifficulty = 0 Then
                                    scoutroll = RandomRange(1, 80)
                                ElseIf League.RecruitingDifficulty = 1 Then
                                    scoutroll = RandomRange(1, 105)
                                ElseIf League.RecruitingDifficulty = 2 Then
                                    scoutroll = RandomRange(1, 140)
                                ElseIf League.RecruitingDifficulty = 3 Then
                                    scoutroll = RandomRange(1, 175)
                                End If
                            Else
                                ' Computer-run teams always roll 1 to 100 whatever the difficulty,
                                ' so in this section the difficulty setting only affects human
                                ' teams.
                                scoutroll = RandomRange(1, 100)
                            End If
                            ' Success needs a roll no higher than the assigned coach's
                            ' GetRecruiting(1). Inside this With block the leading dot means the
                            ' recruit, so the team is reached through TeamList.Item(x) and
                            ' Interest is indexed by that team's TeamID.
                            If scoutroll <= CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).GetRecruiting(1) Then
                                'and recruit likes us - bonus
                                If .Interest(TeamList.Item(x).TeamID) > 0 Then
                                    'increase interest here
                                    If .Interest(TeamList.Item(x).TeamID) >= 5 Then
                                        ' A recruit already warm to the team gains 2 from a
                                        ' successful call once interest is 5 or more, and 1 while
                                        ' it is between 1 and 4.
                                        .Interest(TeamList.Item(x).TeamID) += 2
                                    Else
                                        .Interest(TeamList.Item(x).TeamID) += 1
                                    End If
                                Else
                                    ' A recruit with no interest (0 or less) is harder to win over
                                    ' before GameDate 252, when the roll must also clear two
                                    ' further caps; from 252 on, any roll of 50 or less is enough.
                                    If League.GameDate < 252 Then
                                        ' Worked example: CurrentPrestige 60 and
                                        ' HistoricalPrestige 50 give Int(110 / 3) = 36, and
                                        ' GetRecruiting(1) = 60 gives Int(60 / 2) = 30, so only a
                                        ' roll of 30 or less adds the point; the smaller cap
                                        ' decides.
                                        If scoutroll <= Int((TeamList.Item(x).CurrentPrestige + TeamList.Item(x).HistoricalPrestige) / 3) Then
                                            If scoutroll <= Int(CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).GetRecruiting(1) / 2) Then
                                                .Interest(TeamList.Item(x).TeamID) += 1
                                            End If
                                        End If
                                    Else
                                        ' From GameDate 252 the bonus depends only on the roll
                                        ' being 50 or less, not on prestige.
                                        If scoutroll <= 50 Then
                                            .Interest(TeamList.Item(x).TeamID) += 1
                                        End If
                                    End If
                                End If
                            Else
                                ' On a failed roll a recruit with interest above 5 still gains 1,
                                ' so an established relationship keeps growing slowly; lower
                                ' interest is left unchanged.
                                If .Interest(TeamList.Item(x).TeamID) > 5 Then
                                    .Interest(TeamList.Item(x).TeamID) += 1
                                End If
                            End If


                            ' PointsSpent grows by 2 for every counted call, whether the roll
                            ' succeeded or not.
                            .PointsSpent(TeamList.Item(x).TeamID) += 2
                        End With
                    End If
                Next y
                'game tapes
                For y = 1 To 10
                    ' Game tapes (up to 10 slots) always call RateRecruit for the team and never
                    ' change Interest here.
                    If (.GetGameTapes(y) > 0) And (.GetCoachID(.GetAssignedCoach(1)) > 0) Then
                        RateRecruit(TeamList.Item(x).TeamID, .GetGameTapes(y), False)
                        If TeamList.Item(x).HumanOwned = True Then
                            scoutroll = RandomRange(1, 100)
                            ' For human-run teams a second roll, ignoring difficulty, against the
                            ' assigned coach's GetScouting(1) decides whether GetGameFeedback is
                            ' produced.
                            If scoutroll <= CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).GetScouting(1) Then
                                GetGameFeedback(TeamList.Item(x).TeamID, .GetGameTapes(y), False)
                            End If

                        End If

                    End If
                Next y

                'live scouting
                For y = 1 To 3
                    ' Live scouting (up to 3 slots) rates the recruit, may add 1 interest, and for
                    ' human-run teams always produces feedback.
                    If (.GetScoutLive(y) > 0) And (.GetCoachID(.GetAssignedCoach(1)) > 0) Then
                        RateRecruit(TeamList.Item(x).TeamID, .GetScoutLive(y), False)
                        For z = 1 To 10
                            ' The recruit's top-10 list is read here before it is rebuilt further
                            ' down, so membership is judged on the ranking from the previous pass;
                            ' any rank from 1 to 10 earns the bonus.
                            If RecruitList.Item(.GetScoutLive(y)).GetPlayerTop(z) = TeamList.Item(x).TeamID Then

                                If TeamList.Item(x).HumanOwned = True Then
                                    ' For human-run teams the bonus applies only at
                                    ' RecruitingDifficulty 0 or 1; computer-run teams always get
                                    ' it.
                                    If League.RecruitingDifficulty <= 1 Then
                                        RecruitList.Item(.GetScoutLive(y)).Interest(TeamList.Item(x).TeamID) += 1
                                    End If
                                Else
                                    RecruitList.Item(.GetScoutLive(y)).Interest(TeamList.Item(x).TeamID) += 1
                                End If

                                ' Setting z to 10 ends the For loop after this iteration, so the
                                ' +1 is applied once even if the team's ID sits in more than one
                                ' rank.
                                z = 10
                            End If
                        Next z
                        ' Unlike game tapes, live scouting feedback needs no roll.
                        If TeamList.Item(x).HumanOwned = True Then
                            GetGameFeedback(TeamList.Item(x).TeamID, .GetScoutLive(y), True)
                        End If
                    End If
                Next y
                'campus visits
                For y = 1 To 3
                    ' Campus visits (up to 3 hosting slots) build an interest change in iSpend
                    ' from a roll, a facilities bonus and penalties for unmet wants, then clamp,
                    ' apply and report it.
                    If (.GetHosting(y) > 0) And (.GetCoachID(.GetAssignedCoach(1)) > 0) Then

                        If .HumanOwned = True Then
                            ' Same scheme as the call roll but with slightly wider ranges at
                            ' difficulties 1 to 3 (110, 150, 200 instead of 105, 140, 175), so
                            ' human teams land visits less often than calls.
                            If League.RecruitingDifficulty = 0 Then
                                scoutroll = RandomRange(1, 80)
                            ElseIf League.RecruitingDifficulty = 1 Then
                                scoutroll = RandomRange(1, 110)
                            ElseIf League.RecruitingDifficulty = 2 Then
                                scoutroll = RandomRange(1, 150)
                            ElseIf League.RecruitingDifficulty = 3 Then
                                scoutroll = RandomRange(1, 200)
                            End If
                        Else
                            scoutroll = RandomRange(1, 100)
                        End If
                        ' The base gain depends on the roll and on current interest: a successful
                        ' visit with interest 10 or more draws from 25 to 40, interest 3 or more
                        ' (under 10) from 15 to 25, and lower interest from 1 to 10.
                        If scoutroll <= CoachList.Item(.GetCoachID(.GetAssignedCoach(1))).GetRecruiting(1) Then
                            If RecruitList.Item(.GetHosting(y)).Interest(TeamList.Item(x).TeamID) >= 10 Then
                                iSpend = RandomRange(25, 40)
                            ElseIf RecruitList.Item(.GetHosting(y)).Interest(TeamList.Item(x).TeamID) >= 3 Then
                                iSpend = RandomRange(15, 25)
                            Else
                                iSpend = RandomRange(1, 10)
                            End If
                        Else
                            ' A failed roll still yields a positive base, roughly halved: 10 to
                            ' 20, 5 to 10, or 1 to 5 for the same interest bands.
                            If RecruitList.Item(.GetHosting(y)).Interest(TeamList.Item(x).TeamID) >= 10 Then
                                iSpend = RandomRange(10, 20)
                            ElseIf RecruitList.Item(.GetHosting(y)).Interest(TeamList.Item(x).TeamID) >= 3 Then
                                iSpend = RandomRange(5, 10)
                            Else
                                iSpend = RandomRange(1, 5)
                            End If
                        End If

                        'facilities factor
                        If RecruitList.Item(.GetHosting(y)).GetPlayerWants(7) >= 8 Then

                            ' pvalue is the weight this recruit puts on want 7, taken in four
                            ' bands (80, 60, 40, 20); it scales the facilities score below.
                            pvalue = 80
                        ElseIf RecruitList.Item(.GetHosting(y)).GetPlayerWants(7) >= 6 Then
                            pvalue = 60
                        ElseIf RecruitList.Item(.GetHosting(y)).GetPlayerWants(7) >= 4 Then
                            pvalue = 40
                        Else
                            pvalue = 20
                        End If

                        ' discDiff scores the school: Facilities / 12 scaled to 75 plus up to 25
                        ' from FacAmenityRank, where rank 1 earns the full 25. Example: Facilities
                        ' 9, NumTeams 100, rank 1 gives Int(0.75 * 75) = 56 plus Int(100 / 100 *
                        ' 25) = 25, so discDiff = 81.
                        discDiff = CInt(Int((.Facilities / 12) * 75) + Int(((League.NumTeams + 1 - TeamList.Item(x).FacAmenityRank) / League.NumTeams) * 25))

                        ' The facilities bonus is discDiff percent of pvalue, truncated: discDiff
                        ' 81 with pvalue 80 adds Int(0.81 * 80) = 64, more than any base roll.
                        iSpend += CInt(Int(((discDiff) / 100) * pvalue))

                        'now the recruit's wants
                        For z = 1 To 6
                            ' Wants 1, 2, 4 and 6 can only subtract from iSpend; wants 3 and 5
                            ' have no case here. A want of 8 or more uses the strict thresholds
                            ' (Academics 10, prestige 70, depth slot 6, conference 70), a want of
                            ' 6 or 7 the looser ones below, and lower wants cost nothing.
                            If RecruitList.Item(.GetHosting(y)).GetPlayerWants(z) >= 8 Then
                                Select Case z
                                    Case 1
                                        ' Each point of Academics under 10 costs 5, so Academics 6
                                        ' takes 20 off iSpend.
                                        If .Academics < 10 Then
                                            iSpend -= (5 * (10 - .Academics))
                                        End If
                                    Case 2
                                        ' Each point by which CurrentPrestige plus
                                        ' HistoricalPrestige falls short of 70 costs 2: a sum of
                                        ' 55 costs 30.
                                        If .CurrentPrestige + .HistoricalPrestige < 70 Then
                                            iSpend -= (Int(2 * ((70 - ((.CurrentPrestige + .HistoricalPrestige))))))
                                        End If
                                    Case 4
                                        If .NumPlayers > 6 Then
                                            ' With more than 6 players, the player at depth chart
                                            ' slot 6 is compared by CreditsPot; if that player's
                                            ' value is higher than the recruit's, 10 is taken off.
                                            If PlayerList.Item(.GetDepthChart(6)).CreditsPot > RecruitList.Item(.GetHosting(y)).CreditsPot Then
                                                iSpend -= 10
                                            End If
                                        End If
                                    Case 6
                                        ' Conference prestige below 70 costs one point per missing
                                        ' point, truncated by Int.
                                        If ConferenceList.Item(.ConferenceID).Prestige < 70 Then
                                            iSpend -= (Int(70 - ConferenceList.Item(.ConferenceID).Prestige))
                                        End If
                                End Select
                            ElseIf RecruitList.Item(.GetHosting(y)).GetPlayerWants(z) >= 6 Then
                                ' For wants of 6 or 7 the thresholds relax to Academics 7,
                                ' combined prestige 50, depth chart slot 8 with more than 8
                                ' players, and conference prestige 50.
                                Select Case z
                                    Case 1
                                        If .Academics < 7 Then
                                            iSpend -= (5 * (7 - .Academics))
                                        End If
                                    Case 2
                                        If .CurrentPrestige + .HistoricalPrestige < 50 Then
                                            iSpend -= (Int(2 * ((50 - ((.CurrentPrestige + .HistoricalPrestige))))))
                                        End If
                                    Case 4
                                        If .NumPlayers > 8 Then
                                            If PlayerList.Item(.GetDepthChart(8)).CreditsPot > RecruitList.Item(.GetHosting(y)).CreditsPot Then
                                                iSpend -= 10
                                            End If
                                        End If
                                    Case 6
                                        If ConferenceList.Item(.ConferenceID).Prestige < 50 Then
                                            iSpend -= (Int(50 - ConferenceList.Item(.ConferenceID).Prestige))
                                        End If
                                    Case Else

                                End Select
                            End If
                        Next z

                        ' The sum is floored at -5, so a campus visit can cost at most 5 interest,
                        ' and from GameDate 252 it is raised to at least 1 so it never lowers
                        ' interest. Example: base 12, facilities 20 and penalties 50 give -18,
                        ' stored as -5, or as 1 from day 252.
                        If iSpend < -5 Then iSpend = -5
                        If League.GameDate >= 252 Then
                            If iSpend < 1 Then iSpend = 1
                        End If

                        ' The clamped change goes into this team's Interest entry, and the recruit
                        ' is marked Visited for the team whatever the outcome.
                        RecruitList.Item(.GetHosting(y)).Interest(TeamList.Item(x).TeamID) += iSpend


                        RecruitList.Item(.GetHosting(y)).Visited(TeamList.Item(x).TeamID) = True

                        ' The assigned coach earns 1 RecPoint per campus visit, whereas the home
                        ' visit section credits the slot 1 coach with 5.
                        CoachList.Item(.GetCoachID(.GetAssignedCoach(1))).RecPoints += 1

                        ' Reporting only happens for human-run teams. The slot 1 coach, if human,
                        ' gets an email and a recruit note; the assigned coach, if human, gets an
                        ' email without a note; the two checks are independent.
                        If .HumanOwned = True Then
                            'ok we need to let the user know what's happening
                            If .GetCoachID(1) > 0 AndAlso CoachList.Item(.GetCoachID(1)).IsHuman = True Then
                                val = ""

                                val = GetCampusVisitText(iSpend, .GetHosting(y))

                                ' The note follows the clamped iSpend: 40 or more excellent, 20 to
                                ' 39 good, 10 to 19 ok, 0 to 9 indifferent; a negative value can
                                ' only occur before GameDate 252 because of the floor of 1 above.
                                If iSpend >= 40 Then
                                    noteText = RecruitList.Item(.GetHosting(y)).GetFirstName & " had an excellent campus visit."
                                ElseIf iSpend >= 20 Then
                                    noteText = RecruitList.Item(.GetHosting(y)).GetFirstName & " had a good campus visit."
                                ElseIf iSpend >= 10 Then
                                    noteText = RecruitList.Item(.GetHosting(y)).GetFirstName & " had an ok campus visit."
                                ElseIf iSpend >= 0 Then
                                    noteText = RecruitList.Item(.GetHosting(y)).GetFirstName & " was indifferent about his campus visit."
                                ElseIf iSpend < 0 Then
                                    noteText = RecruitList.Item(.GetHosting(y)).GetFirstName & " did not enjoy his campus visit."
                                End If

                                ' A fresh parameter list is built for each insert and the SQL
                                ' binds the values by name, so the recruit's name and the message
                                ' text reach SQLite as parameters rather than as part of the query
                                ' text.
                                values = New List(Of insertParameterSQLite)
                                values.Add(New insertParameterSQLite With {.name = "@From", .value = RecruitList.Item(TeamList.Item(x).GetHosting(y)).GetFirstName & " " & RecruitList.Item(TeamList.Item(x).GetHosting(y)).GetLastName})
                                values.Add(New insertParameterSQLite With {.name = "@Subject", .value = RecruitList.Item(TeamList.Item(x).GetHosting(y)).GetFirstName & " " & RecruitList.Item(TeamList.Item(x).GetHosting(y)).GetLastName & " Campus Visit"})
                                values.Add(New insertParameterSQLite With {.name = "@Message", .value = val})
                                values.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                values.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(1)).CoachID})
                                values.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = enumNoYes.No})
                                values.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = enumNoYes.No})
                                values.Add(New insertParameterSQLite With {.name = "@Read", .value = enumNoYes.No})
                                values.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                values.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(1)).TeamID})
                                values.Add(New insertParameterSQLite With {.name = "@Type", .value = "campusvisit"})

                                sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                ' Rows go into the database that g_ownerDB returns for the
                                ' receiving coach's CoachID.
                                g_ownerDB(CoachList.Item(TeamList.Item(x).GetCoachID(1)).CoachID).preparedInsert(sql, values, Nothing)


                                ' The recruit note stores the short noteText under the same
                                ' GameDate; only the slot 1 coach receives it.
                                values = New List(Of insertParameterSQLite)
                                values.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = RecruitList.Item(TeamList.Item(x).GetHosting(y)).RecruitID})
                                values.Add(New insertParameterSQLite With {.name = "@Date", .value = League.GameDate})
                                values.Add(New insertParameterSQLite With {.name = "@Note", .value = noteText})

                                sql = "INSERT INTO RecruitNotes (RecruitID, Date, Note) VALUES (@RecruitID, @Date, @Note)"
                                g_ownerDB(CoachList.Item(TeamList.Item(x).GetCoachID(1)).CoachID).preparedInsert(sql, values, Nothing)


                                ' The sound plays only when the email's recipient is the coach
                                ' held in League.CoachLoaded.
                                If CoachList.Item(TeamList.Item(x).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                    PlayNonLoopSound("app\sound\email.wav")
                                End If
                            End If

                            ' The assigned coach's email carries that coach's CoachID and TeamID,
                            ' with message text from a second GetCampusVisitText call on the same
                            ' iSpend.
                            If CoachList.Item(.GetCoachID(.GetAssignedCoach(1))).IsHuman = True Then
                                val = ""

                                val = GetCampusVisitText(iSpend, .GetHosting(y))

                                values = New List(Of insertParameterSQLite)
                                values.Add(New insertParameterSQLite With {.name = "@From", .value = RecruitList.Item(TeamList.Item(x).GetHosting(y)).GetFirstName & " " & RecruitList.Item(TeamList.Item(x).GetHosting(y)).GetLastName})
                                values.Add(New insertParameterSQLite With {.name = "@Subject", .value = RecruitList.Item(TeamList.Item(x).GetHosting(y)).GetFirstName & " " & RecruitList.Item(TeamList.Item(x).GetHosting(y)).GetLastName & " Campus Visit"})
                                values.Add(New insertParameterSQLite With {.name = "@Message", .value = val})
                                values.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                values.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).CoachID})
                                values.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = enumNoYes.No})
                                values.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = enumNoYes.No})
                                values.Add(New insertParameterSQLite With {.name = "@Read", .value = enumNoYes.No})
                                values.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                values.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).TeamID})
                                values.Add(New insertParameterSQLite With {.name = "@Type", .value = "campusvisit"})

                                sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                g_ownerDB(CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).CoachID).preparedInsert(sql, values, Nothing)

                                If CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).CoachID = League.CoachLoaded Then
                                    PlayNonLoopSound("app\sound\email.wav")
                                End If


                            End If

                        End If
                    End If
                Next y

                'home visits
                For y = 1 To 4
                    ' Home visits (up to 4 slots) need only a coach in slot 1, whose
                    ' GetRecruiting(1) decides the roll; the assigned coach only adds a pipeline
                    ' bonus. Bases are far larger than for campus visits and there is no -5 floor.
                    If (.GetVisiting(y) > 0) And (.GetCoachID(1) > 0) Then

                        ' Unlike calls and campus visits, the difficulty ranges apply to every
                        ' team here, human-run or not.
                        If League.RecruitingDifficulty = 0 Then
                            scoutroll = RandomRange(1, 80)
                        ElseIf League.RecruitingDifficulty = 1 Then
                            scoutroll = RandomRange(1, 105)
                        ElseIf League.RecruitingDifficulty = 2 Then
                            scoutroll = RandomRange(1, 140)
                        ElseIf League.RecruitingDifficulty = 3 Then
                            scoutroll = RandomRange(1, 175)
                        End If
                        ' Success bases: interest above 5 draws 50 to 65, interest 1 to 5 draws 40
                        ' to 55, and 0 or less draws 15 to 30.
                        If scoutroll <= CoachList.Item(.GetCoachID(1)).GetRecruiting(1) Then
                            If RecruitList.Item(.GetVisiting(y)).Interest(TeamList.Item(x).TeamID) > 5 Then
                                iSpend = RandomRange(50, 65)
                            ElseIf RecruitList.Item(.GetVisiting(y)).Interest(TeamList.Item(x).TeamID) > 0 Then

                                iSpend = RandomRange(40, 55)
                            Else
                                iSpend = RandomRange(15, 30)
                            End If
                        Else
                            ' Failed roll bases for the same interest bands: 15 to 35, 10 to 30, 1
                            ' to 15.
                            If RecruitList.Item(.GetVisiting(y)).Interest(TeamList.Item(x).TeamID) > 5 Then

                                iSpend = RandomRange(15, 35)
                            ElseIf RecruitList.Item(.GetVisiting(y)).Interest(TeamList.Item(x).TeamID) > 0 Then

                                iSpend = RandomRange(10, 30)
                            Else
                                iSpend = RandomRange(1, 15)
                            End If
                        End If

                        'pipelines
                        If Not (RecruitList.Item(.GetVisiting(y)).GetHomeState = .GetState) And GetStateNumber(RecruitList.Item(.GetVisiting(y)).GetHomeState) > 0 Then
                            ' Out-of-state bonus from the slot 1 coach's pipeline for the
                            ' recruit's state number: 100 or more adds 10, 50 or more adds 5, 10
                            ' or more adds 3. A state number of 0 skips both pipeline branches.
                            If CoachList.Item(.GetCoachID(1)).GetPipeline(GetStateNumber(RecruitList.Item(.GetVisiting(y)).GetHomeState)) >= 100 Then
                                iSpend += 10
                            ElseIf CoachList.Item(.GetCoachID(1)).GetPipeline(GetStateNumber(RecruitList.Item(.GetVisiting(y)).GetHomeState)) >= 50 Then
                                iSpend += 5
                            ElseIf CoachList.Item(.GetCoachID(1)).GetPipeline(GetStateNumber(RecruitList.Item(.GetVisiting(y)).GetHomeState)) >= 10 Then
                                iSpend += 3
                            End If

                            ' When the team has an assigned coach, that coach's pipeline for the
                            ' same state adds a smaller 5, 3 or 1 on top.
                            If .GetCoachID(.GetAssignedCoach(1)) > 0 Then
                                If CoachList.Item(.GetCoachID(.GetAssignedCoach(1))).GetPipeline(GetStateNumber(RecruitList.Item(.GetVisiting(y)).GetHomeState)) >= 100 Then
                                    iSpend += 5
                                ElseIf CoachList.Item(.GetCoachID(.GetAssignedCoach(1))).GetPipeline(GetStateNumber(RecruitList.Item(.GetVisiting(y)).GetHomeState)) >= 50 Then
                                    iSpend += 3
                                ElseIf CoachList.Item(.GetCoachID(.GetAssignedCoach(1))).GetPipeline(GetStateNumber(RecruitList.Item(.GetVisiting(y)).GetHomeState)) >= 10 Then
                                    iSpend += 1
                                End If
                            End If


                        ElseIf (RecruitList.Item(.GetVisiting(y)).GetHomeState = .GetState) And GetStateNumber(RecruitList.Item(.GetVisiting(y)).GetHomeState) > 0 Then
                            ' In-state recruits get a smaller bonus from the slot 1 coach only: 4
                            ' at 100 or more, 2 at 50 or more, nothing below 50.
                            If CoachList.Item(.GetCoachID(1)).GetPipeline(GetStateNumber(RecruitList.Item(.GetVisiting(y)).GetHomeState)) >= 100 Then
                                iSpend += 4
                            ElseIf CoachList.Item(.GetCoachID(1)).GetPipeline(GetStateNumber(RecruitList.Item(.GetVisiting(y)).GetHomeState)) >= 50 Then
                                iSpend += 2
                            End If
                        End If

                        ' ParentInfluence decides whose wants are charged: 4 charges the parents'
                        ' and then the player's, 5 only the parents', and any other value only the
                        ' player's. Each parent school slot matching the team adds 3, 5 or 1 in
                        ' those cases.
                        If RecruitList.Item(.GetVisiting(y)).ParentInfluence = 4 Then
                            'affect parent wants first then player
                            For z = 1 To 6
                                ' Parent wants use the same bands as campus visits but add want 3
                                ' (the slot 1 coach's Discipline) and double the costs: 10 per
                                ' Academics point and 20 for a stronger depth chart player.
                                If RecruitList.Item(.GetVisiting(y)).GetParentWants(z) >= 8 Then
                                    Select Case z
                                        Case 1
                                            If .Academics < 10 Then
                                                iSpend -= (10 * (10 - .Academics))
                                            End If
                                        Case 2
                                            If .CurrentPrestige + .HistoricalPrestige < 70 Then
                                                iSpend -= 2 * ((70 - (.CurrentPrestige + .HistoricalPrestige)))
                                            End If
                                        Case 3
                                            ' Each point of the slot 1 coach's Discipline below 4
                                            ' costs 20, so Discipline 2 costs 40.
                                            If CoachList.Item(.GetCoachID(1)).Discipline < 4 Then
                                                iSpend -= (20 * (4 - CoachList.Item(.GetCoachID(1)).Discipline))
                                            End If
                                        Case 4
                                            If .NumPlayers > 6 Then
                                                If PlayerList.Item(.GetDepthChart(6)).CreditsPot > RecruitList.Item(.GetVisiting(y)).CreditsPot Then
                                                    iSpend -= 20
                                                End If
                                            End If
                                        Case 6
                                            If ConferenceList.Item(.ConferenceID).Prestige < 70 Then
                                                iSpend -= (Int(70 - ConferenceList.Item(.ConferenceID).Prestige))
                                            End If
                                    End Select
                                ElseIf RecruitList.Item(.GetVisiting(y)).GetParentWants(z) >= 6 Then
                                    Select Case z
                                        Case 1
                                            If .Academics < 7 Then
                                                iSpend -= (10 * (7 - .Academics))
                                            End If
                                        Case 2
                                            If .CurrentPrestige + .HistoricalPrestige < 50 Then
                                                iSpend -= 2 * (50 - (.CurrentPrestige + .HistoricalPrestige))
                                            End If
                                        Case 3
                                            If CoachList.Item(.GetCoachID(1)).Discipline < 3 Then
                                                iSpend -= (20 * (3 - CoachList.Item(.GetCoachID(1)).Discipline))
                                            End If
                                        Case 4
                                            If .NumPlayers > 8 Then
                                                If PlayerList.Item(.GetDepthChart(8)).CreditsPot > RecruitList.Item(.GetVisiting(y)).CreditsPot Then
                                                    iSpend -= 20
                                                End If
                                            End If
                                        Case 6
                                            If ConferenceList.Item(.ConferenceID).Prestige < 50 Then
                                                iSpend -= (Int(50 - ConferenceList.Item(.ConferenceID).Prestige))
                                            End If
                                    End Select
                                Else
                                    ' A want of 2 or less for want 3 charges the opposite case:
                                    ' Discipline above 3 costs 20 per point, and only if it is
                                    ' not, Temper above 7 costs 20 per point. Example: Discipline
                                    ' 5 costs 40 and Temper is not checked.
                                    If RecruitList.Item(.GetVisiting(y)).GetParentWants(z) <= 2 Then
                                        If z = 3 Then
                                            'if they don't tend to that type of coach but our personality is like theirs, spend less
                                            If CoachList.Item(.GetCoachID(1)).Discipline > 3 Then
                                                iSpend -= (20 * (CoachList.Item(.GetCoachID(1)).Discipline - 3))
                                            ElseIf CoachList.Item(.GetCoachID(1)).Temper > 7 Then
                                                iSpend -= (20 * (CoachList.Item(.GetCoachID(1)).Temper - 7))
                                            End If
                                        End If
                                    End If

                                End If
                            Next z


                            ' With influence 4, each of the two parent school slots matching this
                            ' TeamID adds 3.
                            If RecruitList.Item(.GetVisiting(y)).GetParentsSchools(1) = .TeamID Then iSpend += 3
                            If RecruitList.Item(.GetVisiting(y)).GetParentsSchools(2) = .TeamID Then iSpend += 3
                            ' The player's own wants are then charged with identical rules, so
                            ' under influence 4 a shortfall both sides care about is paid twice:
                            ' Academics 7 against parent and player wants of 8 costs 30 + 30 = 60.
                            For z = 1 To 6
                                If RecruitList.Item(.GetVisiting(y)).GetPlayerWants(z) >= 8 Then
                                    Select Case z
                                        Case 1
                                            If .Academics < 10 Then
                                                iSpend -= (10 * (10 - .Academics))
                                            End If
                                        Case 2
                                            If .CurrentPrestige + .HistoricalPrestige < 70 Then
                                                iSpend -= 2 * ((70 - (.CurrentPrestige + .HistoricalPrestige)))
                                            End If
                                        Case 3
                                            If CoachList.Item(.GetCoachID(1)).Discipline < 4 Then
                                                iSpend -= (20 * (4 - CoachList.Item(.GetCoachID(1)).Discipline))
                                            End If
                                        Case 4
                                            If .NumPlayers > 6 Then
                                                If PlayerList.Item(.GetDepthChart(6)).CreditsPot > RecruitList.Item(.GetVisiting(y)).CreditsPot Then
                                                    iSpend -= 20
                                                End If
                                            End If
                                        Case 6
                                            If ConferenceList.Item(.ConferenceID).Prestige < 70 Then
                                                iSpend -= (Int(70 - ConferenceList.Item(.ConferenceID).Prestige))
                                            End If
                                    End Select
                                ElseIf RecruitList.Item(.GetVisiting(y)).GetPlayerWants(z) >= 6 Then
                                    Select Case z
                                        Case 1
                                            If .Academics < 7 Then
                                                iSpend -= (10 * (7 - .Academics))
                                            End If
                                        Case 2
                                            If .CurrentPrestige + .HistoricalPrestige < 50 Then
                                                iSpend -= 2 * (50 - (.CurrentPrestige + .HistoricalPrestige))
                                            End If
                                        Case 3
                                            If CoachList.Item(.GetCoachID(1)).Discipline < 3 Then
                                                iSpend -= (20 * (3 - CoachList.Item(.GetCoachID(1)).Discipline))
                                            End If
                                        Case 4
                                            If .NumPlayers > 8 Then
                                                If PlayerList.Item(.GetDepthChart(8)).CreditsPot > RecruitList.Item(.GetVisiting(y)).CreditsPot Then
                                                    iSpend -= 20
                                                End If
                                            End If
                                        Case 6
                                            If ConferenceList.Item(.ConferenceID).Prestige < 50 Then
                                                iSpend -= (Int(50 - ConferenceList.Item(.ConferenceID).Prestige))
                                            End If
                                    End Select
                                Else
                                    If RecruitList.Item(.GetVisiting(y)).GetPlayerWants(z) <= 2 Then
                                        If z = 3 Then
                                            'if they don't tend to that type of coach but our personality is like theirs, spend less
                                            If CoachList.Item(.GetCoachID(1)).Discipline > 3 Then
                                                iSpend -= (20 * (CoachList.Item(.GetCoachID(1)).Discipline - 3))
                                            ElseIf CoachList.Item(.GetCoachID(1)).Temper > 7 Then
                                                iSpend -= (20 * (CoachList.Item(.GetCoachID(1)).Temper - 7))
                                            End If
                                        End If
                                    End If

                                End If

                            Next z
                        ElseIf RecruitList.Item(.GetVisiting(y)).ParentInfluence = 5 Then
                            ' Influence 5: only parent wants are charged, and each matching parent
                            ' school adds 5.
                            For z = 1 To 6
                                If RecruitList.Item(.GetVisiting(y)).GetParentWants(z) >= 8 Then
                                    Select Case z
                                        Case 1
                                            If .Academics < 10 Then
                                                iSpend -= (10 * (10 - .Academics))
                                            End If
                                        Case 2
                                            If .CurrentPrestige + .HistoricalPrestige < 70 Then
                                                iSpend -= 2 * ((70 - (.CurrentPrestige + .HistoricalPrestige)))
                                            End If
                                        Case 3
                                            If CoachList.Item(.GetCoachID(1)).Discipline < 4 Then
                                                iSpend -= (20 * (4 - CoachList.Item(.GetCoachID(1)).Discipline))
                                            End If
                                        Case 4
                                            If .NumPlayers > 6 Then
                                                If PlayerList.Item(.GetDepthChart(6)).CreditsPot > RecruitList.Item(.GetVisiting(y)).CreditsPot Then
                                                    iSpend -= 20
                                                End If
                                            End If
                                        Case 6
                                            If ConferenceList.Item(.ConferenceID).Prestige < 70 Then
                                                iSpend -= (Int(70 - ConferenceList.Item(.ConferenceID).Prestige))
                                            End If
                                    End Select
                                ElseIf RecruitList.Item(.GetVisiting(y)).GetParentWants(z) >= 6 Then
                                    Select Case z
                                        Case 1
                                            If .Academics < 7 Then
                                                iSpend -= (10 * (7 - .Academics))
                                            End If
                                        Case 2
                                            If .CurrentPrestige + .HistoricalPrestige < 50 Then
                                                iSpend -= 2 * (50 - (.CurrentPrestige + .HistoricalPrestige))
                                            End If
                                        Case 3
                                            If CoachList.Item(.GetCoachID(1)).Discipline < 3 Then
                                                iSpend -= (20 * (3 - CoachList.Item(.GetCoachID(1)).Discipline))
                                            End If
                                        Case 4
                                            If .NumPlayers > 8 Then
                                                If PlayerList.Item(.GetDepthChart(8)).CreditsPot > RecruitList.Item(.GetVisiting(y)).CreditsPot Then
                                                    iSpend -= 20
                                                End If
                                            End If
                                        Case 6
                                            If ConferenceList.Item(.ConferenceID).Prestige < 50 Then
                                                iSpend -= (Int(50 - ConferenceList.Item(.ConferenceID).Prestige))
                                            End If
                                    End Select
                                Else
                                    If RecruitList.Item(.GetVisiting(y)).GetParentWants(z) <= 2 Then
                                        If z = 3 Then
                                            'if they don't tend to that type of coach but our personality is like theirs, spend less
                                            If CoachList.Item(.GetCoachID(1)).Discipline > 3 Then
                                                iSpend -= (20 * (CoachList.Item(.GetCoachID(1)).Discipline - 3))
                                            ElseIf CoachList.Item(.GetCoachID(1)).Temper > 7 Then
                                                iSpend -= (20 * (CoachList.Item(.GetCoachID(1)).Temper - 7))
                                            End If
                                        End If
                                    End If

                                End If

                            Next z


                            If RecruitList.Item(.GetVisiting(y)).GetParentsSchools(1) = .TeamID Then iSpend += 5
                            If RecruitList.Item(.GetVisiting(y)).GetParentsSchools(2) = .TeamID Then iSpend += 5
                        Else

                            ' Any other influence: only the player's wants are charged, and each
                            ' matching parent school adds 1.
                            For z = 1 To 6
                                If RecruitList.Item(.GetVisiting(y)).GetPlayerWants(z) >= 8 Then
                                    Select Case z
                                        Case 1
                                            If .Academics < 10 Then
                                                iSpend -= (10 * (10 - .Academics))
                                            End If
                                        Case 2
                                            If .CurrentPrestige + .HistoricalPrestige < 70 Then
                                                iSpend -= 2 * ((70 - (.CurrentPrestige + .HistoricalPrestige)))
                                            End If
                                        Case 3
                                            If CoachList.Item(.GetCoachID(1)).Discipline < 4 Then
                                                iSpend -= (20 * (4 - CoachList.Item(.GetCoachID(1)).Discipline))
                                            End If
                                        Case 4
                                            If .NumPlayers > 6 Then
                                                If PlayerList.Item(.GetDepthChart(6)).CreditsPot > RecruitList.Item(.GetVisiting(y)).CreditsPot Then
                                                    iSpend -= 20
                                                End If
                                            End If
                                        Case 6
                                            If ConferenceList.Item(.ConferenceID).Prestige < 70 Then
                                                iSpend -= (Int(70 - ConferenceList.Item(.ConferenceID).Prestige))
                                            End If
                                    End Select
                                ElseIf RecruitList.Item(.GetVisiting(y)).GetPlayerWants(z) >= 6 Then
                                    Select Case z
                                        Case 1
                                            If .Academics < 7 Then
                                                iSpend -= (10 * (7 - .Academics))
                                            End If
                                        Case 2
                                            If .CurrentPrestige + .HistoricalPrestige < 50 Then
                                                iSpend -= 2 * (50 - (.CurrentPrestige + .HistoricalPrestige))
                                            End If
                                        Case 3
                                            If CoachList.Item(.GetCoachID(1)).Discipline < 3 Then
                                                iSpend -= (20 * (3 - CoachList.Item(.GetCoachID(1)).Discipline))
                                            End If
                                        Case 4
                                            If .NumPlayers > 8 Then
                                                If PlayerList.Item(.GetDepthChart(8)).CreditsPot > RecruitList.Item(.GetVisiting(y)).CreditsPot Then
                                                    iSpend -= 20
                                                End If
                                            End If
                                        Case 6
                                            If ConferenceList.Item(.ConferenceID).Prestige < 50 Then
                                                iSpend -= (Int(50 - ConferenceList.Item(.ConferenceID).Prestige))
                                            End If
                                    End Select
                                Else
                                    If RecruitList.Item(.GetVisiting(y)).GetPlayerWants(z) <= 2 Then
                                        If z = 3 Then
                                            'if they don't tend to that type of coach but our personality is like theirs, spend less
                                            If CoachList.Item(.GetCoachID(1)).Discipline > 3 Then
                                                iSpend -= (20 * (CoachList.Item(.GetCoachID(1)).Discipline - 3))
                                            ElseIf CoachList.Item(.GetCoachID(1)).Temper > 7 Then
                                                iSpend -= (20 * (CoachList.Item(.GetCoachID(1)).Temper - 7))
                                            End If
                                        End If
                                    End If

                                End If

                            Next z

                            If RecruitList.Item(.GetVisiting(y)).GetParentsSchools(1) = .TeamID Then iSpend += 1
                            If RecruitList.Item(.GetVisiting(y)).GetParentsSchools(2) = .TeamID Then iSpend += 1
                        End If


                        'visit pitch part
                        If .GetVisitPitch(y) > 0 Then
                            ' The pitch earns +10 when the chosen want (1 to 7) is at least as
                            ' important as every other want of the deciding side; ties still
                            ' match. No pitch, or one another want outranks, costs 5. Example:
                            ' wants 5, 9, 3 with the rest at most 9, pitch 2 matches; pitch 1 does
                            ' not because 9 > 5.
                            anyoffer = True
                            If RecruitList.Item(.GetVisiting(y)).ParentInfluence = 5 Then
                                ' Parents decide only at influence 5; tempDiff holds the pitched
                                ' want's importance and any other want strictly greater clears
                                ' anyoffer.
                                tempDiff = RecruitList.Item(.GetVisiting(y)).GetParentWants(.GetVisitPitch(y))
                                For z = 1 To 7
                                    If Not (z = .GetVisitPitch(y)) Then
                                        If RecruitList.Item(.GetVisiting(y)).GetParentWants(z) > tempDiff Then
                                            anyoffer = False
                                        End If
                                    End If
                                Next z
                            Else
                                ' Influence 4 compares the pitch against the player's wants, even
                                ' though parent wants were charged above.
                                tempDiff = RecruitList.Item(.GetVisiting(y)).GetPlayerWants(.GetVisitPitch(y))
                                For z = 1 To 7
                                    If Not (z = .GetVisitPitch(y)) Then
                                        If RecruitList.Item(.GetVisiting(y)).GetPlayerWants(z) > tempDiff Then
                                            anyoffer = False
                                        End If
                                    End If
                                Next z
                            End If
                        Else
                            anyoffer = False
                        End If

                        If anyoffer = True Then
                            iSpend += 10
                        Else
                            iSpend -= 5
                        End If

                        ' Only the floor of 1 from GameDate 252 applies, so before then a home
                        ' visit can lower interest by as much as the penalties reach.
                        If League.GameDate >= 252 Then
                            If iSpend < 1 Then iSpend = 1
                        End If

                        RecruitList.Item(.GetVisiting(y)).Interest(TeamList.Item(x).TeamID) += iSpend
                        ' The slot 1 coach earns 5 RecPoints per home visit, regardless of
                        ' outcome.
                        CoachList.Item(TeamList.Item(x).GetCoachID(1)).RecPoints += 5
                        ' Reporting mirrors the campus visit: the slot 1 coach gets an email and a
                        ' note, the assigned coach an email only, and the loaded coach hears the
                        ' sound.
                        If .HumanOwned = True Then
                            If .GetCoachID(1) > 0 Then
                                If CoachList.Item(.GetCoachID(1)).IsHuman = True Then
                                    val = ""

                                    ' Home visit notes use higher bands than campus visits: 50 or
                                    ' more, 25 to 49, 10 to 24, 0 to 9, and negative.
                                    val = GetHomeVisitText(iSpend, .GetVisiting(y))
                                    'Here if Coach is controlling a team then let them know
                                    If iSpend >= 50 Then
                                        noteText = RecruitList.Item(.GetVisiting(y)).GetFirstName & " was really impressed with your home visit."
                                    ElseIf iSpend >= 25 Then
                                        noteText = RecruitList.Item(.GetVisiting(y)).GetFirstName & " was very happy with your home visit."
                                    ElseIf iSpend >= 10 Then
                                        noteText = RecruitList.Item(.GetVisiting(y)).GetFirstName & " was happy with your home visit."
                                    ElseIf iSpend >= 0 Then
                                        noteText = RecruitList.Item(.GetVisiting(y)).GetFirstName & " was indifferent with your home visit."
                                    ElseIf iSpend < 0 Then
                                        ' A negative result names the family when ParentInfluence
                                        ' is 4 or more, the levels at which parent wants were
                                        ' charged.
                                        If RecruitList.Item(.GetVisiting(y)).ParentInfluence < 4 Then
                                            noteText = RecruitList.Item(.GetVisiting(y)).GetFirstName & " was not impressed with your home visit."
                                        Else
                                            noteText = RecruitList.Item(.GetVisiting(y)).GetFirstName & "'s family was not impressed with your home visit."
                                        End If

                                    End If

                                    values = New List(Of insertParameterSQLite)
                                    values.Add(New insertParameterSQLite With {.name = "@From", .value = RecruitList.Item(TeamList.Item(x).GetVisiting(y)).GetFirstName & " " & RecruitList.Item(TeamList.Item(x).GetVisiting(y)).GetLastName})
                                    values.Add(New insertParameterSQLite With {.name = "@Subject", .value = RecruitList.Item(TeamList.Item(x).GetVisiting(y)).GetFirstName & " " & RecruitList.Item(TeamList.Item(x).GetVisiting(y)).GetLastName & " Home Visit"})
                                    values.Add(New insertParameterSQLite With {.name = "@Message", .value = val})
                                    values.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                    values.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(1)).CoachID})
                                    values.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = enumNoYes.No})
                                    values.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = enumNoYes.No})
                                    values.Add(New insertParameterSQLite With {.name = "@Read", .value = enumNoYes.No})
                                    values.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                    values.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(1)).TeamID})
                                    values.Add(New insertParameterSQLite With {.name = "@Type", .value = "homevisit"})

                                    sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                    g_ownerDB(CoachList.Item(TeamList.Item(x).GetCoachID(1)).CoachID).preparedInsert(sql, values, Nothing)

                                    values = New List(Of insertParameterSQLite)
                                    values.Add(New insertParameterSQLite With {.name = "@RecruitID", .value = RecruitList.Item(TeamList.Item(x).GetVisiting(y)).RecruitID})
                                    values.Add(New insertParameterSQLite With {.name = "@Date", .value = League.GameDate})
                                    values.Add(New insertParameterSQLite With {.name = "@Note", .value = noteText})

                                    sql = "INSERT INTO RecruitNotes (RecruitID, Date, Note) VALUES (@RecruitID, @Date, @Note)"
                                    g_ownerDB(CoachList.Item(TeamList.Item(x).GetCoachID(1)).CoachID).preparedInsert(sql, values, Nothing)

                                    If CoachList.Item(TeamList.Item(x).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                        PlayNonLoopSound("app\sound\email.wav")
                                    End If
                                End If
                            End If

                            ' The assigned coach check has its own existence test, since the home
                            ' visit loop only required a coach in slot 1.
                            If .GetCoachID(.GetAssignedCoach(1)) > 0 Then
                                If CoachList.Item(.GetCoachID(.GetAssignedCoach(1))).IsHuman = True Then
                                    val = ""

                                    val = GetHomeVisitText(iSpend, .GetVisiting(y))
                                    values = New List(Of insertParameterSQLite)
                                    values.Add(New insertParameterSQLite With {.name = "@From", .value = RecruitList.Item(TeamList.Item(x).GetVisiting(y)).GetFirstName & " " & RecruitList.Item(TeamList.Item(x).GetVisiting(y)).GetLastName})
                                    values.Add(New insertParameterSQLite With {.name = "@Subject", .value = RecruitList.Item(TeamList.Item(x).GetVisiting(y)).GetFirstName & " " & RecruitList.Item(TeamList.Item(x).GetVisiting(y)).GetLastName & " Home Visit"})
                                    values.Add(New insertParameterSQLite With {.name = "@Message", .value = val})
                                    values.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                    values.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).CoachID})
                                    values.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = enumNoYes.No})
                                    values.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = enumNoYes.No})
                                    values.Add(New insertParameterSQLite With {.name = "@Read", .value = enumNoYes.No})
                                    values.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                    values.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).TeamID})
                                    values.Add(New insertParameterSQLite With {.name = "@Type", .value = "homevisit"})

                                    sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                    g_ownerDB(CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).CoachID).preparedInsert(sql, values, Nothing)

                                    If CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).CoachID = League.CoachLoaded Then
                                        PlayNonLoopSound("app\sound\email.wav")
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next y
            End With
        Next x

        ' madeOffer is cleared for every team position before being recomputed from current
        ' scholarship data.
        For x = 1 To TeamList.Count
            madeOffer(x) = False
        Next x

        'find out which teams have scholarships available or have offered one
        For x = 1 To TeamList.Count
            ' A team qualifies if it still has scholarships available.
            If TeamList.Item(x).ScholarshipsAvail > 0 Then
                madeOffer(x) = True
            End If
        Next x

        For x = 1 To RecruitList.Count
            For y = 1 To TeamList.Count
                ' A team also qualifies if any recruit holds a scholarship offer from it, even
                ' with none left; ScholarshipOffer is read by TeamList position.
                If RecruitList.Item(x).ScholarshipOffer(y) Then
                    madeOffer(y) = True
                End If
            Next y
        Next x

        ' Rankings are rebuilt only from GameDate 64 on; before that each recruit keeps its
        ' existing top-10 list.
        If League.GameDate >= 64 Then
            'assign top 10 teams for each recruit by interest
            For x = 1 To RecruitList.Count
                ' Both buffers are cleared per recruit so that, when fewer than 10 teams qualify,
                ' the unused ranks pass 0 to SetPlayerTop.
                For y = 1 To 363
                    PointsRemaining(y) = 0
                    RecruitID(y) = 0
                Next y
                With RecruitList.Item(x)
                    z = 0
                    ' Recruits with a verbal or a signature keep their ranking unchanged.
                    If (.Verbal = False) And (.Signed = False) Then

                        'for each team, if the recruit is interested, add to array
                        For y = 1 To TeamList.Count
                            ' A team qualifies with positive interest and a madeOffer mark.
                            ' Interest is indexed here by list position y but by TeamID in the
                            ' visit code, so the ranking relies on each team's TeamID equalling
                            ' its position in TeamList.
                            If (.Interest(y) > 0) And madeOffer(y) Then
                                z = z + 1
                                PointsRemaining(z) = .Interest(y)
                                RecruitID(z) = TeamList.Item(y).TeamID
                            End If
                        Next y

                        'sort by interest
                        For y = 1 To z
                            ' Bubble sort in descending order of interest, moving each TeamID with
                            ' its value. Only strictly smaller neighbours are swapped, so teams
                            ' with equal interest keep their TeamList order. Example: interests 5,
                            ' 12, 8 end as 12, 8, 5.
                            For xx = 1 To z - 1
                                If PointsRemaining(xx) < PointsRemaining(xx + 1) Then
                                    temp2 = RecruitID(xx)
                                    RecruitID(xx) = RecruitID(xx + 1)
                                    RecruitID(xx + 1) = temp2
                                    temp = PointsRemaining(xx)
                                    PointsRemaining(xx) = PointsRemaining(xx + 1)
                                    PointsRemaining(xx + 1) = temp
                                End If
                            Next xx
                        Next y

                        ' SetPlayerTop is given the team ID from rank y, with rank 1 the highest
                        ' interest, for the first ten ranks only.
                        For y = 1 To 10
                            .SetPlayerTop(RecruitID(y), y)

                        Next y

                    End If

                End With
            Next x

        End If


        ' Phone call feedback for human-run teams is decided after all interest changes and the
        ' ranking rebuild, using a fresh 1 to 100 roll that ignores RecruitingDifficulty and is
        ' separate from the roll that changed interest.
        For x = 1 To TeamList.Count
            With TeamList.Item(x)
                If .HumanOwned = True Then
                    For y = 1 To 50
                        ' This check also needs a coach in slot 1, which the interest-changing
                        ' call loop did not.
                        If (.GetCallList(y) > 0) And (.GetCoachID(.GetAssignedCoach(1)) > 0) And (.GetCoachID(1) > 0) Then
                            scoutroll = RandomRange(1, 100)
                            If scoutroll <= CoachList.Item(.GetCoachID(.GetAssignedCoach(1))).GetRecruiting(1) Then
                                ' GetFeedback gets True when the recruit's current interest in the
                                ' team is positive and False otherwise; a failed roll produces no
                                ' feedback.
                                If RecruitList.Item(.GetCallList(y)).Interest(.TeamID) > 0 Then
                                    'accepted - good news
                                    GetFeedback(True, .TeamID, .GetCallList(y))
                                Else
                                    GetFeedback(False, .TeamID, .GetCallList(y))
                                End If
                            End If
                        End If
                    Next y
                End If

            End With
        Next x

    End Sub

End Class
