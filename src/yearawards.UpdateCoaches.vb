' Closes a season for every coach in CoachList. Each coach's current ratings are first written to
' RatingsCoach. Sweet16s and Final4s tallies are then raised for teams and their slot-1 coaches
' from fixed schedule slots. Finally each coach ages a year and grows recruiting, scouting, player
' development and offensive/defensive skill. Coaches on a team also get a CoachHistory row whose
' postseason text comes from the tournament games the team played; growth spends the season's
' RecPoints, ScoutPoints and DevPoints and zeroes them, so the method must run once per season,
' after schedule slots up to 142 hold results.
Imports System.Math
Imports Microsoft.VisualBasic
Partial Public Class yearawards
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground


    ''' <summary>
    ''' Works only on shared state (CoachList, TeamList, ScheduleList, League, g_gameDB), walking
    ''' the lists from 1 to Count. It returns nothing: its effects are the database inserts and the
    ''' changed coach and team objects. Every rating keeps a current value at index 1 that is capped
    ''' by the value at index 2.
    ''' </summary>
    Private Sub UpdateCoaches()
        Dim j, K, C, L As Integer
        Dim thisstring As String
        Dim x, y, z As Integer
        Dim att(2) As Integer
        Dim Post As String
        Dim Flag As Boolean
        Dim parameters As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        thisstring = ""
        Dim thissql As String

        'Store each coach's ratings for the season.
        For C = 1 To CoachList.Count
            Dim thisCoach = CoachList.Item(C)

            ' A fresh parameter list is built for each coach so no value from the previous insert
            ' lingers. The ratings read here are the index-1 values before this method's growth
            ' below, so the stored row records the season as played.
            parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@CoachID", .value = CoachList.Item(C).UniqueCID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@SeasonID", .value = League.SeasonID})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@OffSkill", .value = CoachList.Item(C).GetOffSkill(1)})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@DefSkill", .value = CoachList.Item(C).GetDefSkill(1)})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@DevPlayer", .value = CoachList.Item(C).GetDevPlayer(1)})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Scouting", .value = CoachList.Item(C).GetScouting(1)})
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Recruiting", .value = CoachList.Item(C).GetRecruiting(1)})
            ' Reputation is stored as the sum of CurrentRep and HistoricalRep, not as either part
            ' alone.
            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Reputation", .value = CoachList.Item(C).CurrentRep + CoachList.Item(C).HistoricalRep})

            thissql = "INSERT INTO RatingsCoach (CoachID, SeasonID, OffSkill, DefSkill, DevPlayer, Scouting, Recruiting, Reputation) VALUES (@CoachID, @SeasonID, @OffSkill, @DefSkill, @DevPlayer, @Scouting, @Recruiting, @Reputation)"
            ' Each coach yields one RatingsCoach row per call, so a second call in the same season
            ' writes every row again.
            g_gameDB.preparedInsert(thissql, parameters, Nothing)

        Next

        ' Every game in schedule slots 131 and 132 counts as a Sweet16s appearance for both its
        ' home and visiting team, once per game the team appears in.
        For J = 131 To 132
            For K = 1 To ScheduleList(J).Count
                TeamList.Item(ScheduleList(J).Item(K).Home).TeamSweet16s += 1
                TeamList.Item(ScheduleList(J).Item(K).Visitor).TeamSweet16s += 1
                ' The team's slot-1 coach ID is used directly as the CoachList index, so that ID
                ' must equal the coach's position in the list.
                CoachList.Item(TeamList.Item(ScheduleList(J).Item(K).Home).GetCoachID(1)).Sweet16s += 1
                CoachList.Item(TeamList.Item(ScheduleList(J).Item(K).Visitor).GetCoachID(1)).Sweet16s += 1
            Next K
        Next J

        ' Same tally for slot 140: both sides of each game there raise TeamFinal4s and their
        ' slot-1 coach's Final4s.
        For K = 1 To ScheduleList(140).Count
            TeamList.Item(ScheduleList(140).Item(K).Home).TeamFinal4s += 1
            TeamList.Item(ScheduleList(140).Item(K).Visitor).TeamFinal4s += 1
            CoachList.Item(TeamList.Item(ScheduleList(140).Item(K).Home).GetCoachID(1)).Final4s += 1
            CoachList.Item(TeamList.Item(ScheduleList(140).Item(K).Visitor).GetCoachID(1)).Final4s += 1
        Next K

        For C = 1 To CoachList.Count
            With CoachList.Item(C)
                ' Age rises for every coach, whether or not the coach has a team.
                .CoachAge += 1

                ' Coaches with a TeamID of zero or below skip history and point-driven growth and
                ' take the purely random growth in the Else branch.
                If .TeamID > 0 Then
                    Flag = False
                    ' Flag marks the slot-1 coach, the one labelled HC below. Only that coach
                    ' gains experience and 20-win seasons, and Flag later selects formulas that
                    ' divide the season's points by larger numbers.
                    If TeamList.Item(.TeamID).GetCoachID(1) = .CoachID Then
                        Flag = True
                        .CoachExperience += 1
                        If TeamList.Item(.TeamID).Wins >= 20 Then
                            .TwentyWinSeasons = .TwentyWinSeasons + 1
                        End If
                    End If

                    'COACHING HISTORY TABLE
                    If TeamList.Item(.TeamID).GetCoachID(1) = .CoachID Or TeamList.Item(.TeamID).GetCoachID(2) = .CoachID Or TeamList.Item(.TeamID).GetCoachID(3) = .CoachID Or TeamList.Item(.TeamID).GetCoachID(4) = .CoachID Then
                        ' A coach in any of the four staff slots gets a CoachHistory row, and the
                        ' slot decides the role suffix added to the school name.
                        parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = League.SeasonID})
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = CoachList.Item(C).TeamID})

                        If TeamList.Item(.TeamID).GetCoachID(1) = .CoachID Then
                            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Team", .value = TeamList.Item(CoachList.Item(C).TeamID).GetSchoolName & " (HC)"})
                        ElseIf TeamList.Item(.TeamID).GetCoachID(2) = .CoachID Then
                            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Team", .value = TeamList.Item(CoachList.Item(C).TeamID).GetSchoolName & " (1st Asst)"})
                        ElseIf TeamList.Item(.TeamID).GetCoachID(3) = .CoachID Then
                            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Team", .value = TeamList.Item(CoachList.Item(C).TeamID).GetSchoolName & " (2nd Asst)"})
                        ElseIf TeamList.Item(.TeamID).GetCoachID(4) = .CoachID Then
                            parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Team", .value = TeamList.Item(CoachList.Item(C).TeamID).GetSchoolName & " (3rd Asst)"})
                        End If

                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@CoachName", .value = CoachList.Item(C).GetFirstName & " " & CoachList.Item(C).GetLastName})
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@CoachID", .value = CoachList.Item(C).UniqueCID})
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Wins", .value = TeamList.Item(CoachList.Item(C).TeamID).Wins})
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Losses", .value = TeamList.Item(CoachList.Item(C).TeamID).Losses})
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ConfWins", .value = TeamList.Item(CoachList.Item(C).TeamID).ConfWins})
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ConfLosses", .value = TeamList.Item(CoachList.Item(C).TeamID).ConfLosses})

                        ' Post starts empty and stays empty for a team found in no tagged game of
                        ' the scanned slots. The scans below choose a tournament by
                        ' TournamentNumber: 91, 93, 92 and 90 map to the second, fourth, third and
                        ' main tournament names.
                        Post = ""
                        ' Within each slot the 91 scan runs before the 93 scan, so a 93 match in
                        ' the same slot overwrites a 91 match.
                        For J = 121 To 122
                            For K = 1 To ScheduleList(J).Count
                                If (ScheduleList(J).Item(K).Home = .TeamID Or ScheduleList(J).Item(K).Visitor = .TeamID) And ScheduleList(J).Item(K).TournamentNumber = 91 Then
                                    Post = League.GetSecondTourn & " Tournament"
                                End If
                            Next K
                            For K = 1 To ScheduleList(J).Count
                                If (ScheduleList(J).Item(K).Home = .TeamID Or ScheduleList(J).Item(K).Visitor = .TeamID) And ScheduleList(J).Item(K).TournamentNumber = 93 Then
                                    Post = League.GetFourthTourn & " Tournament"
                                End If
                            Next K
                        Next J
                        ' Tag 92 is searched in slots 122 and 123 after tags 91 and 93, so a match
                        ' here replaces either of them.
                        For J = 122 To 123
                            For K = 1 To ScheduleList(J).Count
                                If (ScheduleList(J).Item(K).Home = .TeamID Or ScheduleList(J).Item(K).Visitor = .TeamID) And ScheduleList(J).Item(K).TournamentNumber = 92 Then
                                    Post = League.GetThirdTourn & " Tournament"
                                End If
                            Next K
                        Next J
                        ' The tag-90 scan runs last, so a main-tournament game in slots 122 to 125
                        ' wins over every earlier match.
                        For J = 122 To 125
                            For K = 1 To ScheduleList(J).Count
                                If (ScheduleList(J).Item(K).Home = .TeamID Or ScheduleList(J).Item(K).Visitor = .TeamID) And ScheduleList(J).Item(K).TournamentNumber = 90 Then
                                    Post = League.GetMainTourn & " Tournament"
                                End If
                            Next K
                        Next J

                        ' The name chosen above selects one of four round-finding blocks. Each
                        ' walks its tournament's slot range and keeps in L the highest slot where
                        ' the team played that tournament. That slot is then mapped to a round
                        ' label.
                        If Post = League.GetSecondTourn & " Tournament" Then
                            L = 121
                            ' L defaults to the first slot of the range, so a team with no game in
                            ' this tournament's range still gets the first-round label.
                            For J = 121 To 138
                                For K = 1 To ScheduleList(J).Count
                                    If (ScheduleList(J).Item(K).Home = .TeamID Or ScheduleList(J).Item(K).Visitor = .TeamID) And ScheduleList(J).Item(K).TournamentNumber = 91 Then
                                        L = J
                                        ' Only a game in the range's last slot (138 here) decides
                                        ' between Finals and Champions. thisstring becomes "W"
                                        ' when the team's own score is higher and "L" otherwise,
                                        ' so a tie reads as a loss.
                                        If J = 138 Then
                                            thisstring = "L"
                                            If ScheduleList(J).Item(K).Home = .TeamID And ScheduleList(J).Item(K).HomeScore > ScheduleList(J).Item(K).VisitorScore Then
                                                thisstring = "W"
                                            ElseIf ScheduleList(J).Item(K).Visitor = .TeamID And ScheduleList(J).Item(K).VisitorScore > ScheduleList(J).Item(K).HomeScore Then
                                                thisstring = "W"
                                            End If
                                        End If
                                    End If
                                Next K
                            Next J
                            ' For example, a team whose last game in this tournament sat in slot
                            ' 125 gets " (Quarterfinals)", and one in slot 136 gets "
                            ' (Semifinals)". An L matching none of these cases leaves Post with no
                            ' round suffix.
                            If L <= 122 Then
                                Post = Post & " (1st Round)"
                            ElseIf L <= 124 Then
                                Post = Post & " (2nd Round)"
                            ElseIf L <= 129 Then
                                Post = Post & " (Quarterfinals)"
                            ElseIf L = 136 Then
                                Post = Post & " (Semifinals)"
                            ElseIf L = 138 Then
                                If thisstring = "L" Then
                                    Post = Post & " (Finals)"
                                Else
                                    Post = Post & " (Champions)"
                                End If
                            End If
                        ElseIf Post = League.GetThirdTourn & " Tournament" Then
                            ' Same procedure for tag 92 over slots 122 to 137. Here slot 137
                            ' decides the title, and the labels have no second round.
                            L = 122
                            For J = 122 To 137
                                For K = 1 To ScheduleList(J).Count
                                    If (ScheduleList(J).Item(K).Home = .TeamID Or ScheduleList(J).Item(K).Visitor = .TeamID) And ScheduleList(J).Item(K).TournamentNumber = 92 Then
                                        L = J
                                        If J = 137 Then
                                            thisstring = "L"
                                            If ScheduleList(J).Item(K).Home = .TeamID And ScheduleList(J).Item(K).HomeScore > ScheduleList(J).Item(K).VisitorScore Then
                                                thisstring = "W"
                                            ElseIf ScheduleList(J).Item(K).Visitor = .TeamID And ScheduleList(J).Item(K).VisitorScore > ScheduleList(J).Item(K).HomeScore Then
                                                thisstring = "W"
                                            End If
                                        End If
                                    End If
                                Next K
                            Next J
                            ' For example, an L of 128 appends " (Quarterfinals)" and an L of 135
                            ' appends " (Semifinals)".
                            If L <= 123 Then
                                Post = Post & " (1st Round)"
                            ElseIf L <= 130 Then
                                Post = Post & " (Quarterfinals)"
                            ElseIf L = 135 Then
                                Post = Post & " (Semifinals)"
                            ElseIf L = 137 Then
                                If thisstring = "L" Then
                                    Post = Post & " (Finals)"
                                Else
                                    Post = Post & " (Champions)"
                                End If
                            End If
                        ElseIf Post = League.GetFourthTourn & " Tournament" Then
                            ' Tag 93 uses the same slot range, 121 to 138, and the same round
                            ' boundaries as tag 91.
                            L = 121
                            For J = 121 To 138
                                For K = 1 To ScheduleList(J).Count
                                    If (ScheduleList(J).Item(K).Home = .TeamID Or ScheduleList(J).Item(K).Visitor = .TeamID) And ScheduleList(J).Item(K).TournamentNumber = 93 Then
                                        L = J
                                        If J = 138 Then
                                            thisstring = "L"
                                            If ScheduleList(J).Item(K).Home = .TeamID And ScheduleList(J).Item(K).HomeScore > ScheduleList(J).Item(K).VisitorScore Then
                                                thisstring = "W"
                                            ElseIf ScheduleList(J).Item(K).Visitor = .TeamID And ScheduleList(J).Item(K).VisitorScore > ScheduleList(J).Item(K).HomeScore Then
                                                thisstring = "W"
                                            End If
                                        End If
                                    End If
                                Next K
                            Next J
                            If L <= 122 Then
                                Post = Post & " (1st Round)"
                            ElseIf L <= 124 Then
                                Post = Post & " (2nd Round)"
                            ElseIf L <= 129 Then
                                Post = Post & " (Quarterfinals)"
                            ElseIf L = 136 Then
                                Post = Post & " (Semifinals)"
                            ElseIf L = 138 Then
                                If thisstring = "L" Then
                                    Post = Post & " (Finals)"
                                Else
                                    Post = Post & " (Champions)"
                                End If
                            End If

                        ElseIf Post = League.GetMainTourn & " Tournament" Then
                            ' The main tournament spans slots 122 to 142, with slot 142 deciding
                            ' the title. The sixteen, eight and four round names come from League,
                            ' not from fixed text.
                            L = 122
                            For J = 122 To 142
                                For K = 1 To ScheduleList(J).Count
                                    If (ScheduleList(J).Item(K).Home = .TeamID Or ScheduleList(J).Item(K).Visitor = .TeamID) And ScheduleList(J).Item(K).TournamentNumber = 90 Then
                                        L = J
                                        If J = 142 Then
                                            thisstring = "L"
                                            If ScheduleList(J).Item(K).Home = .TeamID And ScheduleList(J).Item(K).HomeScore > ScheduleList(J).Item(K).VisitorScore Then
                                                thisstring = "W"
                                            ElseIf ScheduleList(J).Item(K).Visitor = .TeamID And ScheduleList(J).Item(K).VisitorScore > ScheduleList(J).Item(K).HomeScore Then
                                                thisstring = "W"
                                            End If
                                        End If
                                    End If
                                Next K
                            Next J
                            ' An L of 122 means the team's last main-tournament game was the
                            ' play-in. An L of 130 falls in the 128 to 132 band and appends
                            ' GetMainTourn16, while an L of 140 appends GetMainTourn4.
                            If L = 122 Then
                                Post = Post & " (Play-In)"
                            ElseIf L <= 125 Then
                                Post = Post & " (1st Round)"
                            ElseIf L <= 127 Then
                                Post = Post & " (2nd Round)"
                            ElseIf L <= 132 Then
                                Post = Post & " (" & League.GetMainTourn16 & ")"
                            ElseIf L <= 134 Then
                                Post = Post & " (" & League.GetMainTourn8 & ")"
                            ElseIf L = 140 Then
                                Post = Post & " (" & League.GetMainTourn4 & ")"
                            ElseIf L = 142 Then
                                If thisstring = "L" Then
                                    Post = Post & " (Finals)"
                                Else
                                    Post = Post & " (Champions)"
                                End If
                            End If
                        End If



                        ' Rank is read from the team as it stands when this method runs.
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Postseason", .value = Post})
                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Rank", .value = TeamList.Item(CoachList.Item(C).TeamID).Rank})

                        ' One CoachHistory row is written per staffed coach per call, carrying the
                        ' season ID and the coach's UniqueCID.
                        thissql = "INSERT INTO CoachHistory (Season, TeamID, Team, CoachName, CoachID, Wins, Losses, ConfWins, ConfLosses, Postseason, Rank) VALUES (@Season, @TeamID, @Team, @CoachName, @CoachID, @Wins, @Losses, @ConfWins, @ConfLosses, @Postseason, @Rank)"
                        g_gameDB.preparedInsert(thissql, parameters, Nothing)
                    End If

                    'RECRUITING
                    y = Int(Rnd() * 100) + 1
                    ' y is a roll from 1 to 100, since Rnd returns values from 0 up to but not
                    ' including 1. The head coach gets 1 on half the rolls; other staff get 2 on
                    ' rolls up to 20, 1 up to 80 and 0 otherwise.
                    If Flag = True Then
                        If y <= 50 Then
                            z = 1
                        Else
                            z = 0
                        End If
                        ' Int floors, so 45 RecPoints add 2 for the head coach (45/20 = 2.25) and
                        ' 4 for other staff (45/10 = 4.5).
                        z = z + Int(.RecPoints / 20)
                    Else
                        If y <= 20 Then
                            z = 2
                        ElseIf y <= 80 Then
                            z = 1
                        Else
                            z = 0
                        End If

                        z = z + Int(.RecPoints / 10)
                    End If

                    ' The current value is raised by z but never past the index-2 ceiling. With a
                    ' current value of 70, a ceiling of 72 and z of 4, the result is 72.
                    If .GetRecruiting(1) + z > .GetRecruiting(2) Then
                        .SetRecruiting(.GetRecruiting(2), 1)
                    Else
                        .SetRecruiting(.GetRecruiting(1) + z, 1)
                    End If
                    ' Points are spent once here and zeroed so the next season starts from
                    ' nothing.
                    .RecPoints = 0

                    'SCOUTING
                    y = Int(Rnd() * 100) + 1
                    ' Scouting repeats the recruiting pattern with its own roll. It divides
                    ' ScoutPoints by 200 for the head coach and by 175 for other staff, so 350
                    ' points add 1 or 2 respectively.
                    If Flag = True Then
                        If y <= 50 Then
                            z = 1
                        Else
                            z = 0
                        End If
                        z = z + Int(.ScoutPoints / 200)
                    Else
                        If y <= 20 Then
                            z = 2
                        ElseIf y <= 80 Then
                            z = 1
                        Else
                            z = 0
                        End If

                        z = z + Int(.ScoutPoints / 175)
                    End If

                    If .GetScouting(1) + z > .GetScouting(2) Then
                        .SetScouting(.GetScouting(2), 1)
                    Else
                        .SetScouting(.GetScouting(1) + z, 1)
                    End If
                    .ScoutPoints = 0

                    'SKILLS
                    x = 0
                    ' x is a development bonus from the team's season. The single game in slot 142
                    ' gives 50 to the home side when it outscored the visitor, or to the visitor
                    ' otherwise; the other side of that game keeps 0. Any team in the first two
                    ' games of slot 140 gets 40. Otherwise x is 10 for more wins than losses, 20
                    ' for 20 or more wins, and 30 for a game among the first four of slot 131 or
                    ' 132, each later test overwriting the earlier one. These slots must hold at
                    ' least one, two and four games respectively.
                    If ScheduleList(142).Item(1).Home = .TeamID Or ScheduleList(142).Item(1).Visitor = .TeamID Then
                        If ScheduleList(142).Item(1).HomeScore > ScheduleList(142).Item(1).VisitorScore Then
                            If ScheduleList(142).Item(1).Home = .TeamID Then
                                x = 50

                            End If
                        ElseIf ScheduleList(142).Item(1).Visitor = .TeamID Then
                            x = 50

                        End If
                    ElseIf ScheduleList(140).Item(1).Home = .TeamID Or ScheduleList(140).Item(1).Visitor = .TeamID Or ScheduleList(140).Item(2).Home = .TeamID Or ScheduleList(140).Item(2).Visitor = .TeamID Then
                        x = 40

                    Else
                        If TeamList.Item(.TeamID).Wins > TeamList.Item(.TeamID).Losses Then
                            x = 10
                        End If
                        If TeamList.Item(.TeamID).Wins >= 20 Then
                            x = 20
                        End If
                        For K = 1 To 4
                            If ScheduleList(131).Item(K).Home = .TeamID Or ScheduleList(131).Item(K).Visitor = .TeamID Then
                                x = 30
                            End If
                        Next K
                        For K = 1 To 4
                            If ScheduleList(132).Item(K).Home = .TeamID Or ScheduleList(132).Item(K).Visitor = .TeamID Then
                                x = 30
                            End If
                        Next K

                    End If

                    ' Staff other than the slot-1 coach get a scaled bonus: with x of 30 and 12
                    ' DevPoints, 30 × (12/30) / 2 = 6.
                    If TeamList.Item(.TeamID).GetCoachID(1) <> .CoachID Then
                        x = Int(x * (.DevPoints / 30) / 2)
                    End If

                    ' For the head coach, 30 DevPoints plus a bonus of 50 add Int(80/15) = 5 on
                    ' top of the roll; other staff divide the same sum by 12.
                    y = Int(Rnd() * 100) + 1
                    If Flag = True Then
                        If y <= 50 Then
                            z = 1
                        Else
                            z = 0
                        End If
                        z = z + Int((.DevPoints + x) / 15)
                    Else
                        If y <= 20 Then
                            z = 2
                        ElseIf y <= 80 Then
                            z = 1
                        Else
                            z = 0
                        End If
                        z = z + Int((.DevPoints + x) / 12)
                    End If

                    If .GetDevPlayer(1) + z > .GetDevPlayer(2) Then
                        .SetDevPlayer(.GetDevPlayer(2), 1)
                    Else
                        .SetDevPlayer(.GetDevPlayer(1) + z, 1)
                    End If
                    .DevPoints = 0

                    ' z is reused as the offense/defense total. For the head coach it is 1.75
                    ' times the uncapped development gain, converted back to Integer by rounding
                    ' to nearest with ties to even: 2 gives 4 (from 3.5) and 3 gives 5 (from
                    ' 5.25). Other staff get 6, 4 or 2 from the y rolled for development.
                    If Flag = True Then
                        z = z * 1.75
                    Else
                        If y <= 20 Then
                            z = 6
                        ElseIf y <= 80 Then
                            z = 4
                        Else
                            z = 2
                        End If
                    End If

                    ' The total is split in proportion to the offense and defense ceilings. With z
                    ' of 5, an offense ceiling of 60 and a defense ceiling of 40, offense gets
                    ' Int(5 × 0.6) = 3. When both ceilings are zero the split falls back to half,
                    ' which avoids dividing by zero.
                    If .GetOffSkill(2) + .GetDefSkill(2) > 0 Then
                        att(1) = Int(z * (.GetOffSkill(2) / (.GetOffSkill(2) + .GetDefSkill(2))))
                    Else
                        att(1) = Int(z / 2)
                    End If
                    ' Offense gets at least 1 point whenever the total exceeds 1. Defense always
                    ' receives the remainder, so the two shares add up to z before capping.
                    If att(1) < 1 And z > 1 Then
                        att(1) = 1
                    End If
                    att(2) = z - att(1)
                    ' Each share is added to its current value and capped at its ceiling, like the
                    ' other ratings.
                    If .GetOffSkill(1) + att(1) > .GetOffSkill(2) Then
                        .SetOffSkill(.GetOffSkill(2), 1)
                    Else
                        .SetOffSkill(.GetOffSkill(1) + att(1), 1)
                    End If
                    If .GetDefSkill(1) + att(2) > .GetDefSkill(2) Then
                        .SetDefSkill(.GetDefSkill(2), 1)
                    Else
                        .SetDefSkill(.GetDefSkill(1) + att(2), 1)
                    End If
                Else
                    ' Coaches without a team grow without points. Each rating has its own
                    ' RandomRange roll, compared against 10 and 70 to give 2, 1 or 0.
                    y = RandomRange(1, 100)
                    If y <= 10 Then
                        z = 2
                    ElseIf y <= 70 Then
                        z = 1
                    Else
                        z = 0
                    End If

                    ' The result is capped at index 2 as above. The points are still zeroed even
                    ' though they play no part in this branch.
                    If .GetRecruiting(1) + z > .GetRecruiting(2) Then
                        .SetRecruiting(.GetRecruiting(2), 1)
                    Else
                        .SetRecruiting(.GetRecruiting(1) + z, 1)
                    End If
                    .RecPoints = 0

                    y = RandomRange(1, 100)
                    If y <= 10 Then
                        z = 2
                    ElseIf y <= 70 Then
                        z = 1
                    Else
                        z = 0
                    End If
                    If .GetScouting(1) + z > .GetScouting(2) Then
                        .SetScouting(.GetScouting(2), 1)
                    Else
                        .SetScouting(.GetScouting(1) + z, 1)
                    End If
                    .ScoutPoints = 0

                    y = RandomRange(1, 100)
                    If y <= 10 Then
                        z = 2
                    ElseIf y <= 70 Then
                        z = 1
                    Else
                        z = 0
                    End If
                    If .GetDevPlayer(1) + z > .GetDevPlayer(2) Then
                        .SetDevPlayer(.GetDevPlayer(2), 1)
                    Else
                        .SetDevPlayer(.GetDevPlayer(1) + z, 1)
                    End If
                    .DevPoints = 0

                    ' The offense/defense total reuses the y rolled for development, giving 6, 4
                    ' or 2. It is split and capped the same way as for staffed coaches.
                    If y <= 10 Then
                        z = 6
                    ElseIf y <= 70 Then
                        z = 4
                    Else
                        z = 2
                    End If
                    If .GetOffSkill(2) + .GetDefSkill(2) > 0 Then
                        att(1) = Int(z * (.GetOffSkill(2) / (.GetOffSkill(2) + .GetDefSkill(2))))
                    Else
                        att(1) = Int(z / 2)
                    End If
                    If att(1) < 1 And z > 1 Then
                        att(1) = 1
                    End If
                    att(2) = z - att(1)
                    If .GetOffSkill(1) + att(1) > .GetOffSkill(2) Then
                        .SetOffSkill(.GetOffSkill(2), 1)
                    Else
                        .SetOffSkill(.GetOffSkill(1) + att(1), 1)
                    End If
                    If .GetDefSkill(1) + att(2) > .GetDefSkill(2) Then
                        .SetDefSkill(.GetDefSkill(2), 1)
                    Else
                        .SetDefSkill(.GetDefSkill(1) + att(2), 1)
                    End If
                End If

            End With
        Next C
    End Sub


End Class
