' Decides which college players leave school early for the draft and which committed recruits lose
' their scholarships. Both changes are written back into the shared TeamList scholarship counts,
' and human coaches are told through rows inserted into each coach's own Emails table.
' DeclarePlayers works in two passes. The first sets each player's Declaring flag and builds one
' HTML list of early leavers. The second reads those flags and that list to write a message per
' human coach, so the first pass must finish before the second starts. RevokeScholarships walks
' RecruitList and undoes commitments that fail the test-score rules.
Imports ElectricUI.Au.DataAccess

Partial Module modProcesses

    ''' <summary>
    ''' PlayerList, CurrentStatsList and TeamList are walked as 1-based collections. PlayerList and
    ''' CurrentStatsList share the index i, so they must stay aligned entry for entry.
    ''' </summary>
    Private Sub DeclarePlayers()
        Dim i, n As Integer
        Dim ssql As String
        Dim WithDegreeScore As Long
        Dim assignedNum As Integer
        Dim NumEarlyDeclares As Integer
        Dim playerParams As New List(Of insertParameterSQLite)()
        Dim sQuery As String
        Dim message As String
        Dim list As String = ""
        Dim maxNumber As Integer
        Dim OKtoLeave As Boolean
        Dim yearValue As Integer

        ' Declaring is cleared for every player first, so a flag left over from an earlier run
        ' cannot carry into this one.
        For i = 1 To PlayerList.Count
            PlayerList(i).Declaring = False

            ' Players with Experience 4 or more who are not redshirts declare outright. They never
            ' reach the scholarship increment or the HTML list below, which are only inside the
            ' OKtoLeave branch. A redshirt with high Experience falls through to the ElseIf
            ' instead.
            If PlayerList(i).Experience >= 4 And Not PlayerList(i).Redshirt Then
                PlayerList(i).Declaring = True
            ElseIf PlayerList(i).Experience >= League.MaxReqYears Then
                OKtoLeave = False
                ' yearValue widens every roll threshold below by 5 per year past the first.
                ' Experience 2 gives 5 and Experience 3 gives 10.
                yearValue = (PlayerList(i).Experience - 1) * 5   ' Upperclassmen

                ' The gate to leave works in three bands. CreditsPot of 1000 or more always allows
                ' it. From 600 to 999, at least one current-season stat must meet its threshold.
                ' Below 600 the player never leaves by this route.
                If PlayerList(i).CreditsPot >= 600 Then
                    If PlayerList(i).CreditsPot >= 1000 Then
                        OKtoLeave = True
                    Else
                        ' CurrentStatsList is read with the player's PlayerList index, not with a
                        ' PlayerID.
                        With CurrentStatsList(i)
                            '15 Points / 8 Assists / 10 Rebounds / 3 Steals / 3 Blocks
                            If .PPG >= 15 Or .APG >= 8 Or .RPG >= 10 Or .SPG >= 3 Or .BPG >= 3 Then OKtoLeave = True
                        End With
                    End If
                End If

                If OKtoLeave Then
                    ' Each rating is rescaled from 30–100 to 0–1 and weighted 30, 11, 4.5, 11, 3.5
                    ' and 2.5, then scoring/20 + 2.3 is subtracted. With all ratings at 60: 0.4286
                    ' × 62.5 = 26.79, minus 5.3 gives 21.49, and Int gives 21. With all ratings at
                    ' 50 the result is 13. Ratings near 30 give a negative result, and Int floors
                    ' it.
                    WithDegreeScore = (Int(((PlayerList(i).GetScoring(2) - 30) / 70 * 30) + ((PlayerList(i).GetPassing(2) - 30) / 70 * 11) + ((PlayerList(i).GetOReb(2) - 30) / 70 * 4.5) + ((PlayerList(i).GetDReb(2) - 30) / 70 * 11) + ((PlayerList(i).GetBlock(2) - 30) / 70 * 3.5) + ((PlayerList(i).GetSteal(2) - 30) / 70 * 2.5) - ((PlayerList(i).GetScoring(2) / 20) + 2.3)))
                    ' The score is truncated before multiplying, so it moves in steps of 82.
                    ' All-60 ratings give 21 × 82 = 1722 and all-50 ratings give 1066.
                    WithDegreeScore = Int(WithDegreeScore * 82)  ' Multiply
                    ' A defender rating of 85 or more adds 200 plus 15 per point above 85. For
                    ' example, a rating of 90 adds 275.
                    If PlayerList(i).GetDefender(2) >= 85 Then WithDegreeScore = Int(WithDegreeScore + 200 + ((PlayerList(i).GetDefender(2) - 85) * 15))
                    ' A player declares when this roll is at most the tier's maxNumber.
                    assignedNum = RandomRange(1, 100)

                    ' The tiers are checked from highest to lowest, so only the first matching one
                    ' applies. LeaveEarlyLevel 1 gives the lowest thresholds, 2 the middle ones,
                    ' and any other value the highest. Example: score 1722 at level 2 with
                    ' Experience 3 gives 95 + 10 = 105, which no roll from 1 to 100 can exceed.
                    If WithDegreeScore >= 1950 Then
                        If League.LeaveEarlyLevel = 1 Then
                            maxNumber = 95 + yearValue
                        ElseIf League.LeaveEarlyLevel = 2 Then
                            maxNumber = 99 + yearValue
                        Else
                            maxNumber = 100 + yearValue
                        End If
                        If assignedNum <= maxNumber Then PlayerList(i).Declaring = True
                    ElseIf WithDegreeScore >= 1600 Then
                        If League.LeaveEarlyLevel = 1 Then
                            maxNumber = 90 + yearValue
                        ElseIf League.LeaveEarlyLevel = 2 Then
                            maxNumber = 95 + yearValue
                        Else
                            maxNumber = 100 + yearValue
                        End If
                        If assignedNum <= maxNumber Then PlayerList(i).Declaring = True
                    ElseIf WithDegreeScore >= 1250 Then
                        If League.LeaveEarlyLevel = 1 Then
                            maxNumber = 80 + yearValue
                        ElseIf League.LeaveEarlyLevel = 2 Then
                            maxNumber = 90 + yearValue
                        Else
                            maxNumber = 95 + yearValue
                        End If
                        If assignedNum <= maxNumber Then PlayerList(i).Declaring = True
                    ElseIf WithDegreeScore >= 1000 Then
                        If League.LeaveEarlyLevel = 1 Then
                            maxNumber = 60 + yearValue
                        ElseIf League.LeaveEarlyLevel = 2 Then
                            maxNumber = 70 + yearValue
                        Else
                            maxNumber = 85 + yearValue
                        End If
                        If assignedNum <= maxNumber Then PlayerList(i).Declaring = True
                    ElseIf WithDegreeScore >= 600 Then
                        If League.LeaveEarlyLevel = 1 Then
                            maxNumber = 20 + yearValue
                        ElseIf League.LeaveEarlyLevel = 2 Then
                            maxNumber = 35 + yearValue
                        Else
                            maxNumber = 50 + yearValue
                        End If
                        If assignedNum <= maxNumber Then PlayerList(i).Declaring = True
                    End If

                    ' A GPA of 1.8 or lower forces the player to declare whatever the roll was,
                    ' but only at a score of 600 or more.
                    If WithDegreeScore >= 600 AndAlso PlayerList(i).GPA <= 1.8 Then PlayerList(i).Declaring = True
                    ' A declaring player frees one scholarship on his team. His entry is an anchor
                    ' carrying playerID and the player-link class, which the message view can use.
                    ' TeamID 0 means no team, so that entry has no school name and no scholarship
                    ' count changes.
                    If PlayerList(i).Declaring Then
                        If PlayerList(i).TeamID > 0 Then
                            TeamList(PlayerList(i).TeamID).ScholarshipsAvail = TeamList(PlayerList(i).TeamID).ScholarshipsAvail + 1
                            list &= "<a playerID=" & PlayerList(i).PlayerID & " class='player-link'>" & ConvertPosition(PlayerList(i).Position) & " " & PlayerList(i).GetFirstName() & " " & PlayerList(i).GetLastName() & "</a>, " & ConvertFullYear(PlayerList(i).Experience) & " - " & TeamList(PlayerList(i).TeamID).GetSchoolName() & "<br>"
                        Else
                            list &= "<a playerID=" & PlayerList(i).PlayerID & " class='player-link'>" & ConvertPosition(PlayerList(i).Position) & " " & PlayerList(i).GetFirstName() & " " & PlayerList(i).GetLastName() & "</a>, " & ConvertFullYear(PlayerList(i).Experience) & "<br>"
                        End If
                    End If
                End If
            End If
        Next

        ' The second pass reads the Declaring flags and the full list from the first pass. It runs
        ' only for human-owned teams.
        For i = 1 To TeamList.Count
            If TeamList(i).HumanOwned Then
                ssql = ""
                ' ssql holds HTML, not SQL. It and the counter are reset per team so names from
                ' one team never reach another team's message.
                NumEarlyDeclares = 0

                ' GetCurrentPlayers(n) is used directly as a PlayerList index.
                For n = 1 To TeamList(i).NumPlayers
                    If PlayerList(TeamList(i).GetCurrentPlayers(n)).Declaring Then
                        ' Only declarers with Experience under 4 are named here. Those who
                        ' declared outright in the first branch are left out.
                        If PlayerList(TeamList(i).GetCurrentPlayers(n)).Experience < 4 Then
                            NumEarlyDeclares = NumEarlyDeclares + 1
                            ssql &= "<a playerID=" & PlayerList(TeamList(i).GetCurrentPlayers(n)).PlayerID & " class='player-link'>" & PlayerList(TeamList(i).GetCurrentPlayers(n)).GetFirstName() & " " & PlayerList(TeamList(i).GetCurrentPlayers(n)).GetLastName() & "</a><br>"
                        End If
                    End If
                Next

                ' All four coach slots are checked, and each human coach gets a separate email.
                For n = 1 To 4
                    If CoachList(TeamList(i).GetCoachID(n)).IsHuman Then
                        If NumEarlyDeclares > 0 Then
                            ' Both messages append the league-wide list, so every human coach sees
                            ' all early declarers, not just their own.
                            message = "Coach - The following player(s) have decided to leave school early to play professional basketball.<br><br>" & ssql & "<br><br>Here is the full list of players declaring early for the draft.<br><br>" & list
                        Else
                            message = "Coach - Good news for you. None of our underclassmen have decided to leave school to go pro this year.<br><br>Here is the full list of players declaring early for the draft.<br><br>" & list
                        End If
                        ' The parameter list is rebuilt for each email, so an insert never reuses
                        ' parameters from a previous one.
                        playerParams = New List(Of insertParameterSQLite)()
                        playerParams.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        playerParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Players Declaring For Draft"})
                        playerParams.Add(New insertParameterSQLite With {.name = "@Message", .value = message})
                        ' This email's Day is a fixed value, 308, whereas RevokeScholarships uses
                        ' League.GameDate.
                        playerParams.Add(New insertParameterSQLite With {.name = "@Day", .value = 308})
                        playerParams.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList(TeamList(i).GetCoachID(n)).CoachID})
                        playerParams.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        playerParams.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        playerParams.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        playerParams.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        playerParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(i).GetCoachID(n)).TeamID})
                        playerParams.Add(New insertParameterSQLite With {.name = "@Type", .value = "declare"})
                        ' [From] is bracketed because FROM is an SQL keyword. Each value is bound
                        ' through a named parameter, not spliced into the text.
                        sQuery = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        ' The row goes into the database held in g_ownerDB for that coach's
                        ' CoachID.
                        g_ownerDB(CoachList(TeamList(i).GetCoachID(n)).CoachID).preparedInsert(sQuery, playerParams, Nothing)
                        ' The sound plays only when the recipient is the coach currently loaded.
                        If CoachList(TeamList(i).GetCoachID(n)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each committed recruit, the check decides whether to revoke the scholarship. On
    ''' revocation the team gets the scholarship back, the signing state and the Signings row are
    ''' cleared, and the team's human coaches are mailed. Recruits with CommittedTeam 0 are left
    ''' untouched.
    ''' </summary>
    Private Sub RevokeScholarships()
        Dim i As Integer
        Dim playerParams As New List(Of insertParameterSQLite)()
        Dim sQuery As String
        Dim message As String

        'Loop through recruits
        For i = 1 To RecruitList.Count
            With RecruitList(i)
                'Remove scholarships from players who lost their eligibility
                If Not .Qualified Then
                    ' An unqualified recruit with no committed team needs nothing undone.
                    If .CommittedTeam > 0 Then
                        TeamList(.CommittedTeam).ScholarshipsAvail = TeamList(.CommittedTeam).ScholarshipsAvail + 1
                        .Signed = False
                        .Verbal = False
                        ' Clearing the offer for that team stops the revoked commitment from still
                        ' appearing as an open offer to him.
                        .ScholarshipOffer(.CommittedTeam) = False
                        ' Signings rows are keyed by the RecruitList index i, not by any recruit
                        ' ID.
                        g_gameDB.executeSQL("DELETE FROM Signings WHERE Recruit = " & i, Nothing)
                        If TeamList(.CommittedTeam).HumanOwned Then
                            ' The coach in slot 1 is mailed if human. The block after it mails the
                            ' coach found through GetAssignedCoach(1). When both lookups reach the
                            ' same human coach, that coach gets two identical emails.
                            If CoachList(TeamList(.CommittedTeam).GetCoachID(1)).IsHuman Then
                                message = "Coach - I'm sorry to inform you that " & .GetFirstName() & " " & .GetLastName() & " did not qualify to attend college because of his poor test scores. We have revoked his scholarship for you. Good luck in finding a replacement."
                                playerParams = New List(Of insertParameterSQLite)()
                                playerParams.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Recruit " & RecruitList(i).GetFirstName() & " " & RecruitList(i).GetLastName()})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Message", .value = message})
                                ' Unlike DeclarePlayers, the email is dated with the current
                                ' League.GameDate.
                                playerParams.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                playerParams.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList(TeamList(RecruitList(i).CommittedTeam).GetCoachID(1)).CoachID})
                                playerParams.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(RecruitList(i).CommittedTeam).GetCoachID(1)).TeamID})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Type", .value = "non-qualifier"})
                                sQuery = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                g_ownerDB(CoachList(TeamList(.CommittedTeam).GetCoachID(1)).CoachID).preparedInsert(sQuery, playerParams, Nothing)
                                ' As above, the sound plays only for the coach currently loaded.
                                If CoachList(TeamList(.CommittedTeam).GetCoachID(1)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
                            End If
                            ' GetAssignedCoach(1) gives a coach slot number, which is then turned
                            ' into a coach through GetCoachID.
                            If CoachList(TeamList(.CommittedTeam).GetCoachID(TeamList(.CommittedTeam).GetAssignedCoach(1))).IsHuman Then
                                message = "Coach - I'm sorry to inform you that " & .GetFirstName() & " " & .GetLastName() & " did not qualify to attend college because of his poor test scores. We have revoked his scholarship for you. Good luck in finding a replacement."
                                playerParams = New List(Of insertParameterSQLite)()
                                playerParams.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Recruit " & RecruitList(i).GetFirstName() & " " & RecruitList(i).GetLastName()})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Message", .value = message})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                playerParams.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList(TeamList(RecruitList(i).CommittedTeam).GetCoachID(TeamList(RecruitList(i).CommittedTeam).GetAssignedCoach(1))).CoachID})
                                playerParams.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(RecruitList(i).CommittedTeam).GetCoachID(TeamList(RecruitList(i).CommittedTeam).GetAssignedCoach(1))).TeamID})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Type", .value = "non-qualifier"})
                                sQuery = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                g_ownerDB(CoachList(TeamList(.CommittedTeam).GetCoachID(TeamList(.CommittedTeam).GetAssignedCoach(1))).CoachID).preparedInsert(sQuery, playerParams, Nothing)
                                If CoachList(TeamList(.CommittedTeam).GetCoachID(TeamList(.CommittedTeam).GetAssignedCoach(1))).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
                            End If
                        End If
                        ' CommittedTeam is zeroed only after every lookup above has used it.
                        ' Zeroing it earlier would point the team and coach lookups at index 0.
                        .CommittedTeam = 0
                    End If
                ' A qualified recruit is still revoked when his SAT is below the committed team's
                ' minimum from GetMinTestScore, but only while Year is 0.
                ElseIf .CommittedTeam > 0 Then
                    If .SAT < GetMinTestScore(.CommittedTeam) And .Year = 0 Then
                        TeamList(.CommittedTeam).ScholarshipsAvail = TeamList(.CommittedTeam).ScholarshipsAvail + 1
                        .Signed = False
                        .Verbal = False
                        .ScholarshipOffer(.CommittedTeam) = False
                        ' The same clean-up as for non-qualifiers runs here, so both paths leave
                        ' the recruit uncommitted with no Signings row.
                        g_gameDB.executeSQL("DELETE FROM Signings WHERE Recruit = " & i, Nothing)
                        If TeamList(.CommittedTeam).HumanOwned Then
                            ' The message differs from the non-qualifier case, but the email Type
                            ' stays "non-qualifier".
                            If CoachList(TeamList(.CommittedTeam).GetCoachID(1)).IsHuman Then
                                message = "Coach - I'm sorry to inform you that while " & .GetFirstName() & " " & .GetLastName() & " has met the minimum test score to qualify to play college basketball he has not met the minimum score we require to attend our school. We have revoked his scholarship for you. Good luck in finding a replacement."
                                playerParams = New List(Of insertParameterSQLite)()
                                playerParams.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Recruit " & RecruitList(i).GetFirstName() & " " & RecruitList(i).GetLastName()})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Message", .value = message})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                playerParams.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList(TeamList(RecruitList(i).CommittedTeam).GetCoachID(1)).CoachID})
                                playerParams.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(RecruitList(i).CommittedTeam).GetCoachID(1)).TeamID})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Type", .value = "non-qualifier"})
                                sQuery = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                g_ownerDB(CoachList(TeamList(.CommittedTeam).GetCoachID(1)).CoachID).preparedInsert(sQuery, playerParams, Nothing)
                                If CoachList(TeamList(.CommittedTeam).GetCoachID(1)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
                            End If
                            ' The second notice again goes to the coach found through
                            ' GetAssignedCoach(1), checked separately from slot 1.
                            If CoachList(TeamList(.CommittedTeam).GetCoachID(TeamList(.CommittedTeam).GetAssignedCoach(1))).IsHuman Then
                                message = "Coach - I'm sorry to inform you that while " & .GetFirstName() & " " & .GetLastName() & " has met the minimum test score to qualify to play college basketball he has not met the minimum score we require to attend our school. We have revoked his scholarship for you. Good luck in finding a replacement."
                                playerParams = New List(Of insertParameterSQLite)()
                                playerParams.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Recruit " & RecruitList(i).GetFirstName() & " " & RecruitList(i).GetLastName()})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Message", .value = message})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                playerParams.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList(TeamList(RecruitList(i).CommittedTeam).GetCoachID(TeamList(RecruitList(i).CommittedTeam).GetAssignedCoach(1))).CoachID})
                                playerParams.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                playerParams.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(RecruitList(i).CommittedTeam).GetCoachID(TeamList(RecruitList(i).CommittedTeam).GetAssignedCoach(1))).TeamID})
                                playerParams.Add(New insertParameterSQLite With {.name = "@Type", .value = "non-qualifier"})
                                sQuery = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                g_ownerDB(CoachList(TeamList(.CommittedTeam).GetCoachID(TeamList(.CommittedTeam).GetAssignedCoach(1))).CoachID).preparedInsert(sQuery, playerParams, Nothing)
                                If CoachList(TeamList(.CommittedTeam).GetCoachID(TeamList(.CommittedTeam).GetAssignedCoach(1))).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
                            End If
                        End If
                        ' As in the first case, the reset comes last because every line above
                        ' indexes TeamList through CommittedTeam.
                        .CommittedTeam = 0
                    End If
                End If
            End With
        Next i
    End Sub

End Module
