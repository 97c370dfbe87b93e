' Updates the GPA of each team's current players once per call. The direction and size of each
' change come from the team's Academics rating, the player's work ethic and experience, and random
' rolls. A player whose GPA ends at 1.99 or lower is marked with InjuryID 55, dropped from the
' team's lineup, and logged to the Transactions table in the game database. For a human-owned team
' with a human first coach, an email is also written to that coach's own database.
Imports ElectricUI.Au

Partial Module modProcesses
    Private Sub CheckGrades()
        'Assign grades to all players
        Dim A, B, MinGrade, ApV, Randomy, T2, TmpRoll, MaxGrade As Integer
        ' One roster helper is shared across all teams and is used only when a player becomes
        ' ineligible.
        Dim TmpCRoster As New CRosterSetup
        Dim sSQL As String
        Dim params As New List(Of DataAccess.insertParameterSQLite)

        For A = 1 To TeamList.Count
            ' Lower Academics values here give a larger ApV, which raises the pass chance below,
            ' and a smaller MinGrade, which limits the drop on a failed roll. For example,
            ' Academics 8 gives MaxGrade 3, MinGrade 4 and ApV 15, while Academics 1 gives
            ' MaxGrade 3, MinGrade 1 and ApV 65.
            If TeamList.Item(A).Academics >= 10 Then
                MaxGrade = 2
                MinGrade = 4
                ApV = 5
            ElseIf TeamList.Item(A).Academics >= 7 Then
                MaxGrade = 3
                MinGrade = 4
                ApV = 15
            ElseIf TeamList.Item(A).Academics >= 4 Then
                MaxGrade = 3
                MinGrade = 3
                ApV = 25
            ElseIf TeamList.Item(A).Academics >= 2 Then
                MaxGrade = 3
                MinGrade = 2
                ApV = 40
            Else
                MaxGrade = 3
                MinGrade = 1
                ApV = 65
            End If

            For B = 1 To TeamList.Item(A).NumPlayers
                Dim Tmp As clsPlayer = PlayerList.Item(TeamList.Item(A).GetCurrentPlayers(B))

                If TeamList.Item(A).HumanOwned = False Then
                    'computer managed player
                    If Tmp.GPA < 2.5 Then
                        ' Computer-run players under 2.5 get an extra boost first. With WorkEthic
                        ' 50, a roll up to 40 adds 0.3, a roll of 41 to 60 adds 0.1, and higher
                        ' rolls add nothing.
                        TmpRoll = RandomRange(1, 100)
                        If TmpRoll <= Tmp.WorkEthic - 10 Then
                            Tmp.GPA += 0.3
                        ElseIf TmpRoll <= Tmp.WorkEthic + 10 Then
                            Tmp.GPA += 0.1
                        End If
                    End If
                End If

                ' A player already marked 55 is cleared at the start of each pass and gets TmpRoll
                ' 10. This adds 10 to the pass threshold and 1 to the positive bound. If the new
                ' GPA is still 1.99 or lower, the mark is set again further down.
                If Tmp.InjuryID = 55 Then
                    TmpRoll = 10
                    Tmp.InjuryID = 0
                    Tmp.TimeInjured = 0
                    Tmp.DayInjured = 0
                Else
                    TmpRoll = 0
                End If

                Dim iExperience As Integer = Tmp.Experience

                ' A used redshirt counts as one extra year, so a redshirted player reaches the
                ' halved ranges one year sooner.
                If Tmp.RedshirtUsed = True Then iExperience += 1

                Randomy = RandomRange(1, 100)

                ' For example, WorkEthic 60 with ApV 15 and no 55 mark passes on a roll up to 75.
                If Randomy <= Tmp.WorkEthic + ApV + TmpRoll Then
                    If iExperience > 2 Then
                        ' T2 is the upper bound of the gain in tenths. MaxGrade 3 gives 4 for
                        ' experience up to 2, and Int(1.5)+1 = 2 above that. Each bound is one
                        ' higher when TmpRoll is 10.
                        T2 = CInt(Int(MaxGrade / 2) + 1 + TmpRoll / 10)
                    Else
                        T2 = CInt(MaxGrade + 1 + TmpRoll / 10)
                    End If
                Else
                    ' On a failure the bound is MinGrade+1, or Int(MinGrade/2)+1 above experience
                    ' 2, and is then negated. So MinGrade 4 gives -5 or -3.
                    If iExperience > 2 Then
                        T2 = CInt(Int(MinGrade / 2) + 1)
                    Else
                        T2 = MinGrade + 1
                    End If
                    T2 *= -1
                End If

                ' The lower bound is passed first to RandomRange, so a negative T2 becomes the low
                ' end with 0 as the high end.
                If T2 < 0 Then T2 = RandomRange(T2, 0) Else T2 = RandomRange(0, T2)

                ' T2 counts tenths, so a pick of -3 lowers GPA by 0.3 before it is clamped to the
                ' range 1.5 to 4.
                Tmp.GPA += T2 / 10

                If Tmp.GPA < 1.5 Then
                    Tmp.GPA = 1.5
                ElseIf Tmp.GPA > 4 Then
                    Tmp.GPA = 4
                End If

                ' A player marked 56 is never made ineligible here. The mark 55 is set together
                ' with fixed TimeInjured and DayInjured values.
                If Tmp.GPA <= 1.99 And Tmp.InjuryID <> 56 Then
                    Tmp.InjuryID = 55
                    Tmp.TimeInjured = 127
                    Tmp.DayInjured = 238

                    ' Computer teams, or any team while League.AutoDepth is on or its first coach
                    ' is not human, are rebuilt through Initialize. Otherwise the human coach's
                    ' existing depth chart is edited in place.
                    If TeamList.Item(Tmp.TeamID).HumanOwned = False Or League.AutoDepth = True Or CoachList.Item(TeamList.Item(Tmp.TeamID).GetCoachID(1)).IsHuman = False Then
                        TmpCRoster.Initialize(Tmp.TeamID, False)
                    Else
                        'need to remove them from depth chart 
                        Dim X As Integer
                        Dim Y As Integer
                        ' Sets to 0 each of the 5 by 22 SubMatrix slots that hold this player.
                        For X = 1 To 5
                            For Y = 1 To 22
                                If TeamList.Item(Tmp.TeamID).GetSubMatrix(X, Y) = Tmp.PlayerID Then TeamList.Item(Tmp.TeamID).SetSubMatrix(0, X, Y)
                            Next Y
                        Next X

                        For X = 1 To TeamList.Item(Tmp.TeamID).NumPlayers
                            If TeamList.Item(Tmp.TeamID).GetDepthChart(X) = Tmp.PlayerID Then
                                ' Shifts every entry after the player's slot up by one and puts
                                ' the player in the last slot. Setting X to NumPlayers then ends
                                ' the scan after the first match.
                                For Y = X To TeamList.Item(Tmp.TeamID).NumPlayers - 1
                                    TeamList.Item(Tmp.TeamID).SetDepthChart(TeamList.Item(Tmp.TeamID).GetDepthChart(Y + 1), Y)
                                Next Y
                                TeamList.Item(Tmp.TeamID).SetDepthChart(Tmp.PlayerID, TeamList.Item(Tmp.TeamID).NumPlayers)
                                X = TeamList.Item(Tmp.TeamID).NumPlayers
                            End If
                        Next X

                        ' Runs only after the manual depth-chart edits, not after Initialize.
                        TmpCRoster.UpdateSubMatrix(Tmp.TeamID)
                    End If

                    ' A fresh list is built for each record so parameters from an earlier insert
                    ' are not carried over.
                    params = New List(Of DataAccess.insertParameterSQLite)

                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(TeamList.Item(A).GetCurrentPlayers(B)).UniquePID})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(TeamList.Item(A).GetCurrentPlayers(B)).GetFirstName & " " & PlayerList.Item(TeamList.Item(A).GetCurrentPlayers(B)).GetLastName()})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@Transaction", .value = "Declared academically ineligible on " & ConvertDate(League.GameDate)})
                    params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = 0})
                    sSQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(sSQL, params, Nothing)

                    ' The email is written only when both the team and its first coach are human.
                    If TeamList.Item(A).HumanOwned = True Then
                        If CoachList.Item(TeamList.Item(A).GetCoachID(1)).IsHuman = True Then
                            Dim tmpSubject As String
                            tmpSubject = "Coach - I'm sorry to inform you that " & Tmp.GetFirstName & " " & Tmp.GetLastName & " has failed to maintain a 2.0 GPA and is academically ineligible for the rest of the season. Players can regain eligibility at the start of next season."
                            params = New List(Of DataAccess.insertParameterSQLite)

                            params.Add(New DataAccess.insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(TeamList.Item(A).GetCurrentPlayers(B)).GetFirstName & " " & PlayerList.Item(TeamList.Item(A).GetCurrentPlayers(B)).GetLastName()})
                            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Message", .value = tmpSubject})
                            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                            params.Add(New DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID})
                            params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                            params.Add(New DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                            params.Add(New DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(A).GetCoachID(1)).TeamID})
                            params.Add(New DataAccess.insertParameterSQLite With {.name = "@Type", .value = "ineligble"})
                            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"

                            ' Each coach has a separate database in g_ownerDB, indexed by CoachID
                            ' converted to Short.
                            g_ownerDB(CShort(CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID)).preparedInsert(sSQL, params, Nothing)

                            ' The sound plays only when the email goes to the coach currently
                            ' loaded.
                            If CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                Call PlayNonLoopSound("app\sound\email.wav")
                            End If
                        End If
                    End If
                End If
                Tmp = Nothing
            Next B
        Next A

    End Sub
End Module
