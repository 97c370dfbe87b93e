' Runs one recruiting-day pass that decides which unsigned, qualified recruits sign a letter of
' intent, then applies every side effect of each signing. Before day 344, only verbally committed
' recruits can sign, by a random roll against their committed school or their top choice. From day
' 344 on, a recruit signs with his committed school, or else with the first of his top ten choices
' that offered and that he qualifies for. For each signing the method emails human coaches,
' records or refunds bribes, frees other schools' offers, credits the signing staff, and writes
' the Signings table. Signed recruit indexes are buffered in TempComs so news stories can be
' written in one batch on day 203 or from day 344 on.
Imports EVVITO.ExtensionMethods

Partial Public Class CRecruiting

    'Checks qualified recruits for signing with a school that offered them a scholarship.
    Private Sub CheckSignings()


        ' i is the RecruitList index of the recruit being checked. The same index is what gets
        ' buffered in TempComs and written to Signings.Recruit, rather than the recruit's
        ' RecruitID.
        Dim i As Integer
        ' x does double duty: first it holds a random roll, then, once a recruit signs, the
        ' TeamList index of the signing school, which every later step for that recruit reads.
        Dim x As Integer
        ' z is reused as the loop index for the top-ten search, for the pass over all teams, and
        ' for the bribe and offer lookups keyed by team index.
        Dim z As Integer
        ' TempTeamArray and TempComs are parallel 1-based buffers indexed by Comms. Slot n holds
        ' the school name and the RecruitList index of the nth signing found in this call, and
        ' slot 0 is never written.
        Dim TempTeamArray(2000) As String
        Dim TempComs(2000) As Integer
        ' Comms counts signings made during this call and marks the last filled buffer slot. The
        ' news loop at the end reads slots 1 through Comms.
        Dim Comms As Integer = 0
        ' kk is set when the current recruit signs in this pass. It gates every per-signing side
        ' effect and makes the top-ten search ignore choices after the first match.
        Dim kk As Boolean
        Dim SignNewsStory As String
        Dim sqlQuery As String
        ' One parameter variable is shared by every query in the method and is replaced with a new
        ' list before each statement, so no parameters carry over between inserts.
        Dim parameters As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim returnList As New List(Of Dictionary(Of String, Object))
        ' starRank is a star rating derived from the recruit's CreditsPot and added to the signing
        ' coaches' RecPoints.
        Dim starRank As Integer
        ' elem2 is set when a Signings row already exists for the current recruit, and it decides
        ' between UPDATE and INSERT.
        Dim elem2 As Boolean

        Comms = 0
        ' Clears both buffers from slot 1, matching the 1-based Comms indexing.
        For i = 1 To 2000
            TempTeamArray(i) = ""
            TempComs(i) = 0
        Next
        For i = 1 To RecruitList.Count

            With RecruitList.Item(i)
                ' Recruits already marked Signed are skipped, so a recruit signs at most once
                ' across passes.
                If .Signed = False Then
                    If .Qualified = True Then 'checks for players who are qualified and qualifying players

                        'GET COMMIT NUMBER
                        kk = False
                        ' x is reset for each recruit, so a value left over from the previous
                        ' recruit is never read as a team index.
                        x = 0

                        ' The day picks the rule set. Before day 344, only verbal commits can
                        ' sign, and only by chance. On day 344 and after, the money game rules
                        ' sign any eligible recruit who holds an offer.
                        If League.GameDate < 344 Then

                            If .Verbal = True Then 'player's committed to play at their school
                                ' The likely path needs three things at once: the committed team
                                ' is still the recruit's top choice, it has offered him, and his
                                ' SAT meets that school's minimum.
                                If .GetPlayerTop(1) = .CommittedTeam And .ScholarshipOffer(.CommittedTeam) = True And .SAT >= GetMinTestScore(.CommittedTeam) Then

                                    ' This is a 60 percent roll: x runs from 1 to 100, and a value
                                    ' of 60 or less signs.
                                    x = RandomRange(1, 100)
                                    ' A score at least 300 over the minimum forces x to 1, so the
                                    ' signing is certain. For example, with a minimum of 900, an
                                    ' SAT of 1200 always signs, while 1199 still rolls.
                                    If .SAT >= (GetMinTestScore(.CommittedTeam) + 300) Then
                                        x = 1
                                    End If

                                    If x <= 60 Then
                                        .Signed = True
                                        kk = True
                                        ' From here on, x holds the signing school's team index
                                        ' and the roll is discarded.
                                        x = .CommittedTeam
                                        Comms = Comms + 1
                                        ' The school name and recruit index go into the next
                                        ' buffer slot, so slot Comms always describes the latest
                                        ' signing.
                                        TempTeamArray(Comms) = TeamList.Item(x).GetSchoolName
                                        TempComs(Comms) = i
                                    End If
                                Else
                                    ' Fallback for a verbal commit whose likely path failed: a 2
                                    ' in 1000 chance to sign with his current top choice. This
                                    ' branch checks neither the offer nor the SAT, only that the
                                    ' top school's ScholarshipsAvail is zero or more.
                                    If RandomRange(1, 1000) <= 2 Then
                                        If TeamList.Item(.GetPlayerTop(1)).ScholarshipsAvail >= 0 Then
                                            .Signed = True
                                            ' CommittedTeam is switched to the top choice, because
                                            ' the news stories at the end read CommittedTeam
                                            ' rather than x.
                                            .CommittedTeam = .GetPlayerTop(1)
                                            kk = True
                                            x = .GetPlayerTop(1)
                                            Comms = Comms + 1
                                            TempTeamArray(Comms) = TeamList.Item(x).GetSchoolName
                                            TempComs(Comms) = i
                                        End If
                                    End If
                                End If
                            End If

                        Else 'money game

                            ' A positive CommittedTeam means a commitment already exists, so only
                            ' that school is tried. The top-ten search runs only when
                            ' CommittedTeam is 0 or less.
                            If .CommittedTeam > 0 Then 'player committed to a team so dont check
                                If .ScholarshipOffer(.CommittedTeam) = True Then
                                    ' Recruits with Year above 0 skip the test score check. Only
                                    ' Year 0 recruits must meet the school's minimum.
                                    If .Year > 0 Or (.Year = 0 And .SAT >= GetMinTestScore(.CommittedTeam)) Then
                                        .Signed = True
                                        kk = True
                                        x = .CommittedTeam
                                        Comms = Comms + 1
                                        TempTeamArray(Comms) = TeamList.Item(x).GetSchoolName
                                        TempComs(Comms) = i
                                    End If
                                End If
                            Else
                                ' Walks the top ten choices in rank order, skipping entries of 0
                                ' or less. The loop always runs all ten, but once kk is set, later
                                ' choices are ignored. For example, if choice 1 has not offered
                                ' and choice 2 has offered and his SAT passes, he signs with
                                ' choice 2.
                                For z = 1 To 10
                                    If kk = False And .GetPlayerTop(z) > 0 Then
                                        If .ScholarshipOffer(.GetPlayerTop(z)) = True Then
                                            If .Year > 0 Or (.Year = 0 And .SAT >= GetMinTestScore(.GetPlayerTop(z))) Then
                                                .Signed = True
                                                ' CommittedTeam is set to the chosen school, so the
                                                ' news loop and later passes see the new commitment.
                                                .CommittedTeam = .GetPlayerTop(z)
                                                kk = True
                                                x = .GetPlayerTop(z)
                                                Comms = Comms + 1
                                                TempTeamArray(Comms) = TeamList.Item(x).GetSchoolName
                                                TempComs(Comms) = i
                                            End If
                                        End If
                                    End If
                                Next z
                            End If
                        End If
                        ' Everything below runs only for a recruit who signed in this pass, with x
                        ' as the signing school.
                        If kk = True Then 'same result for this player

                            ' Emails go only to human-owned schools, and within those only to
                            ' coaches whose IsHuman flag is set.
                            If TeamList.Item(x).HumanOwned = True Then  'message to the person in charge at AD

                                ' The first message goes to the coach in slot 1 of the signing
                                ' school. A slot value of 0 means no coach there, and the message
                                ' is skipped.
                                If TeamList.Item(x).GetCoachID(1) > 0 Then
                                    If CoachList.Item(TeamList.Item(x).GetCoachID(1)).IsHuman = True Then

                                        ' The body uses HTML line breaks and is signed as the
                                        ' signing school's athletic director. Type "sign" is
                                        ' stored with it below.
                                        SignNewsStory = "Coach -  " & .GetFirstName & " " & .GetLastName &
                                                                " stopped by today to officially sign his LOI. I look forward to seeing what he can do for us in the future." &
                                                                "<br><br><br>Athletic Director<br>" & TeamList.Item(x).GetSchoolName


                                        parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@From", .value = "Athletic Director"})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Subject", .value = RecruitList.Item(i).GetFirstName & " " & RecruitList.Item(i).GetLastName & " signs LOI"})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Message", .value = SignNewsStory})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(1)).CoachID})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionNeeded", .value = 0})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Read", .value = 0})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Player", .value = 0})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(1)).TeamID})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Type", .value = "sign"})


                                        sqlQuery = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                        ' Each coach's mail is written to a per-owner database
                                        ' chosen by CoachID, not to the shared game database.
                                        g_ownerDB(CoachList.Item(TeamList.Item(x).GetCoachID(1)).CoachID).preparedInsert(sqlQuery, parameters, Nothing)

                                        ' The alert sound plays only when the recipient is the
                                        ' coach currently loaded in the league.
                                        If CoachList.Item(TeamList.Item(x).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                            PlayNonLoopSound("app\sound\email.wav")
                                        End If
                                    End If
                                End If

                                ' The second message goes to the coach in the slot returned by
                                ' GetAssignedCoach(1). If that slot holds no coach, it is skipped.
                                If TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1)) > 0 Then

                                    If CoachList.Item(TeamList.Item(x).GetCoachID((TeamList.Item(x).GetAssignedCoach(1)))).IsHuman = True Then
                                        'send a message email to the ac1
                                        SignNewsStory = "Coach -  " & .GetFirstName & " " & .GetLastName &
                                                                " stopped by today to officially sign his LOI. I look forward to seeing what he can do for us in the future." &
                                                                "<br><br><br>Athletic Director<br>" & TeamList.Item(x).GetSchoolName


                                        parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@From", .value = "Athletic Director"})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Subject", .value = RecruitList.Item(i).GetFirstName & " " & RecruitList.Item(i).GetLastName & " signs LOI"})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Message", .value = SignNewsStory})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).CoachID})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionNeeded", .value = 0})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Read", .value = 0})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Player", .value = 0})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).TeamID})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Type", .value = "sign"})

                                        sqlQuery = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                        ' Uses the same per-owner database lookup as the slot-1
                                        ' message, keyed by the assigned coach's CoachID.
                                        g_ownerDB(CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).CoachID).preparedInsert(sqlQuery, parameters, Nothing)

                                        If CoachList.Item(TeamList.Item(x).GetCoachID((TeamList.Item(x).GetAssignedCoach(1)))).CoachID = League.CoachLoaded Then
                                            PlayNonLoopSound("app\sound\email.wav")
                                        End If
                                    End If
                                End If


                            End If

                            'check every team for bribes and scholarship offers to this recruit
                            For z = 1 To TeamList.Count
                                ' Every team is visited. The signing school, matched by comparing
                                ' its TeamID with x, gets a Bribes record if it bribed. Every
                                ' other school has its bribe refunded and its offer withdrawn.
                                If TeamList.Item(z).TeamID = x Then
                                    If .GetBribes(z) > 0 Then
                                        'add a bribes record to hurt this person from getting a job at the school that signed the recruit
                                        parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                        ' BribeID stores the bribe level returned by GetBribes for
                                        ' the signing school.
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@BribeID", .value = RecruitList.Item(i).GetBribes(z)})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@SeasonID", .value = League.SeasonID})
                                        ' CoachID stores the slot-1 coach's UniqueCID rather than
                                        ' its CoachID, or 0 when slot 1 is empty.
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@CoachID", .value = If(TeamList.Item(x).GetCoachID(1) > 0, CoachList.Item(TeamList.Item(x).GetCoachID(1)).UniqueCID, 0)})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = x})
                                        parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Player", .value = RecruitList.Item(i).GetFirstName & " " & RecruitList.Item(i).GetLastName})

                                        sqlQuery = "INSERT INTO Bribes (BribeID, SeasonID, CoachID, TeamID, Player) VALUES (@BribeID, @SeasonID, @CoachID, @TeamID, @Player)"
                                        ' Bribe records go to the shared game database, unlike the
                                        ' emails, which go to per-owner databases.
                                        g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
                                    End If
                                Else
                                    ' A losing school gets its bribe money back into CurrentBudget
                                    ' by level: 1 returns 1000, 2 returns 2000, 3 returns 5000, 4
                                    ' returns 10000, 5 returns 20000 and 6 returns 35000. Any
                                    ' other positive level returns nothing but is still cleared.
                                    If .GetBribes(z) > 0 Then
                                        If .GetBribes(z) = 1 Then
                                            TeamList.Item(z).CurrentBudget = TeamList.Item(z).CurrentBudget + 1000
                                        ElseIf .GetBribes(z) = 2 Then
                                            TeamList.Item(z).CurrentBudget = TeamList.Item(z).CurrentBudget + 2000
                                        ElseIf .GetBribes(z) = 3 Then
                                            TeamList.Item(z).CurrentBudget = TeamList.Item(z).CurrentBudget + 5000
                                        ElseIf .GetBribes(z) = 4 Then
                                            TeamList.Item(z).CurrentBudget = TeamList.Item(z).CurrentBudget + 10000
                                        ElseIf .GetBribes(z) = 5 Then
                                            TeamList.Item(z).CurrentBudget = TeamList.Item(z).CurrentBudget + 20000
                                        ElseIf .GetBribes(z) = 6 Then
                                            TeamList.Item(z).CurrentBudget = TeamList.Item(z).CurrentBudget + 35000
                                        End If
                                        'delete the bribe
                                        .SetBribes(0, z)
                                    End If
                                    ' Withdrawing the offer frees a scholarship: ScholarshipsAvail
                                    ' rises by one for each losing school that had offered.
                                    If .ScholarshipOffer(z) = True Then
                                        .ScholarshipOffer(z) = False
                                        TeamList.Item(z).ScholarshipsAvail = TeamList.Item(z).ScholarshipsAvail + 1

                                        ' A human-owned losing school gets a "nosign" email, sent
                                        ' to its slot-1 coach and to its assigned coach under the
                                        ' same IsHuman checks as the signing school.
                                        If TeamList.Item(z).HumanOwned = True Then
                                            'If person in charge at AD is you, send a message email to the person in charge
                                            If TeamList.Item(z).GetCoachID(1) > 0 AndAlso CoachList.Item(TeamList.Item(z).GetCoachID(1)).IsHuman = True Then
                                                ' The text names the signing school through x but is
                                                ' signed by the losing school's athletic director
                                                ' through z.
                                                SignNewsStory = "Coach - it appears that " & .GetFirstName & " " & .GetLastName & " has signed a LOI with " & TeamList.Item(x).GetSchoolName &
                                                ". His scholarship offer has been taken back for you to use elsewhere. Good luck." &
                                                "<br><br><br>" & "Athletic Director<br>" & TeamList.Item(z).GetSchoolName

                                                parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@From", .value = "Athletic Director"})
                                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Subject", .value = RecruitList.Item(i).GetFirstName & " " & RecruitList.Item(i).GetLastName & " signs LOI"})
                                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Message", .value = SignNewsStory})
                                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(z).GetCoachID(1)).CoachID})
                                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionNeeded", .value = 0})
                                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Read", .value = 0})
                                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Player", .value = 0})
                                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(z).GetCoachID(1)).TeamID})
                                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Type", .value = "nosign"})

                                                'add to database
                                                sqlQuery = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                                ' The losing coach's mail also goes to the database
                                                ' keyed by that coach's CoachID.
                                                g_ownerDB(CoachList.Item(TeamList.Item(z).GetCoachID(1)).CoachID).preparedInsert(sqlQuery, parameters, Nothing)

                                                If CoachList.Item(TeamList.Item(z).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                                    PlayNonLoopSound("app\sound\email.wav")
                                                End If
                                            End If

                                            ' The assigned coach of the losing school is reached
                                            ' through GetAssignedCoach(1) on team z, and is
                                            ' skipped when that slot is empty.
                                            If TeamList.Item(z).GetCoachID(TeamList.Item(z).GetAssignedCoach(1)) > 0 Then
                                                If CoachList.Item(TeamList.Item(z).GetCoachID((TeamList.Item(z).GetAssignedCoach(1)))).IsHuman = True Then
                                                    'send a message email to the ac1
                                                    SignNewsStory = "Coach - it appears that " & .GetFirstName & " " & .GetLastName & " has signed a LOI with " & TeamList.Item(x).GetSchoolName &
                                                        ". His scholarship offer has been taken back for you to use elsewhere. Good luck." &
                                                        "<br><br><br>" & "Athletic Director<br>" & TeamList.Item(z).GetSchoolName

                                                    parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@From", .value = "Athletic Director"})
                                                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Subject", .value = RecruitList.Item(i).GetFirstName & " " & RecruitList.Item(i).GetLastName & " signs LOI"})
                                                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Message", .value = SignNewsStory})
                                                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                                                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(z).GetCoachID(TeamList.Item(z).GetAssignedCoach(1))).CoachID})
                                                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionNeeded", .value = 0})
                                                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                                                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Read", .value = 0})
                                                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Player", .value = 0})
                                                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(z).GetCoachID(TeamList.Item(z).GetAssignedCoach(1))).TeamID})
                                                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Type", .value = "nosign"})

                                                    sqlQuery = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                                    g_ownerDB(CoachList.Item(TeamList.Item(z).GetCoachID(TeamList.Item(z).GetAssignedCoach(1))).CoachID).preparedInsert(sqlQuery, parameters, Nothing)

                                                    If CoachList.Item(TeamList.Item(z).GetCoachID((TeamList.Item(z).GetAssignedCoach(1)))).CoachID = League.CoachLoaded Then
                                                        PlayNonLoopSound("app\sound\email.wav")
                                                    End If
                                                End If
                                            End If

                                        End If
                                    End If

                                End If
                            Next
                            ' elem2 is reset for each signed recruit before the Signings table is
                            ' scanned.
                            elem2 = False

                            ' Every Signings row is loaded for each signing and scanned for a
                            ' Recruit value equal to i. Any match means a row already exists.
                            returnList = g_gameDB.loadDataListSQL("SELECT * FROM Signings")
                            For Each elem In returnList
                                If elem("Recruit") = i Then elem2 = True
                            Next

                            ' The star thresholds are checked top down, so the first match wins.
                            ' For example, a CreditsPot of 1000 gives 4 stars, 370 gives 3, 200
                            ' gives 2 and 199 gives 1.
                            Select Case .CreditsPot
                                Case Is >= 1600
                                    starRank = 5
                                Case Is >= 930
                                    starRank = 4
                                Case Is >= 370
                                    starRank = 3
                                Case Is >= 200
                                    starRank = 2
                                Case Else
                                    starRank = 1
                            End Select

                            ' The assigned coach of the signing school gains starRank recruiting
                            ' points, but only if that slot holds a coach.
                            If TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1)) > 0 Then
                                CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).RecPoints = CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).RecPoints + starRank
                                ' SetPipeline takes the new value first and the state number
                                ' second. This reads the coach's current count for the recruit's
                                ' home state, adds one and writes it back. It is skipped when
                                ' GetStateNumber returns 0 or less.
                                If GetStateNumber((.GetHomeState)) > 0 Then CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).SetPipeline((CoachList.Item(TeamList.Item(x).GetCoachID(TeamList.Item(x).GetAssignedCoach(1))).GetPipeline(GetStateNumber((.GetHomeState))) + 1), GetStateNumber((.GetHomeState)))
                            End If

                            ' The slot-1 coach of the signing school is credited the same way,
                            ' with starRank points and one pipeline point for the home state.
                            If TeamList.Item(x).GetCoachID(1) > 0 Then
                                CoachList.Item(TeamList.Item(x).GetCoachID(1)).RecPoints = CoachList.Item(TeamList.Item(x).GetCoachID(1)).RecPoints + starRank
                                If GetStateNumber((.GetHomeState)) > 0 Then CoachList.Item(TeamList.Item(x).GetCoachID(1)).SetPipeline((CoachList.Item(TeamList.Item(x).GetCoachID(1)).GetPipeline(GetStateNumber((.GetHomeState))) + 1), GetStateNumber((.GetHomeState)))
                            End If
                            ' Writes the signing to Signings with Type "S", today's day and team
                            ' x. An existing row for this recruit is updated, and otherwise a new
                            ' row is inserted.
                            If elem2 = True Then
                                parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Team", .value = x})
                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Type", .value = "S"})
                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Recruit", .value = i})

                                sqlQuery = "UPDATE Signings SET Day = @Day, Team = @Team, Type = @Type WHERE Recruit = @Recruit"
                                ' The UPDATE goes through preparedInsert with the same parameter
                                ' style as the inserts.
                                g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
                            Else
                                parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Recruit", .value = i})
                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Team", .value = x})
                                parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Type", .value = "S"})

                                ' Only recruits with no earlier Signings row reach this INSERT, so
                                ' the table keeps one row per recruit index.
                                sqlQuery = "INSERT INTO Signings (Recruit, Day, Team, Type) VALUES (@Recruit, @Day, @Team, @Type)"
                                g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)

                            End If
                        End If
                    End If
                End If
            End With
        Next i

        'PostRecruitStories
        'this is a move meant to save some processing time


        If League.GameDate = 203 Or League.GameDate >= 344 Then
            ' Stories are written only on day 203 or from day 344 on. On other days, this call's
            ' signings stay in the local buffers and produce no news story.
            For i = 1 To Comms
                ' TempComs maps each buffered slot back to a recruit index. Every signing branch
                ' has left CommittedTeam equal to the signing school, so the stories can read it.
                With RecruitList.Item(TempComs(i))
                    parameters = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = League.GameDate})
                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@StoryType", .value = 3})            'Recruiting news story ID = 3
                    ' The title joins the recruit's name, his position text from ConvertPosition,
                    ' and the word RECRUIT.
                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Title", .value = RecruitList.Item(TempComs(i)).GetFirstName & " " & RecruitList.Item(TempComs(i)).GetLastName & " - " & ConvertPosition(RecruitList.Item(TempComs(i)).Position) & " - RECRUIT"})
                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Story", .value = RecruitList.Item(TempComs(i)).GetFirstName & " " & RecruitList.Item(TempComs(i)).GetLastName & " has signed a LOI with " & TeamList.Item(RecruitList.Item(TempComs(i)).CommittedTeam).GetSchoolName})
                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@RefID", .value = RecruitList.Item(TempComs(i)).RecruitID})
                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@MainTeam", .value = RecruitList.Item(TempComs(i)).CommittedTeam})
                    ' The story is tagged with the signing school's conference, and Conf2 is set
                    ' to 0.
                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Conf", .value = TeamList.Item(RecruitList.Item(TempComs(i)).CommittedTeam).ConferenceID})
                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Conf2", .value = 0})
                    ' StoryValue is Int(CreditsPot / 1000) + 1. For example, 999 gives 1, 1600
                    ' gives 2 and 2500 gives 3.
                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@StoryValue", .value = Int(RecruitList.Item(TempComs(i)).CreditsPot / 1000) + 1})
                    parameters.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PersonType", .value = "R"})
                    sqlQuery = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, Conf, Conf2, StoryValue, PersonType) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @Conf, @Conf2, @StoryValue, @PersonType)"
                    ' Stories are written to the shared game database, one insert per buffered
                    ' signing, in the order the recruits signed.
                    g_gameDB.preparedInsert(sqlQuery, parameters, Nothing)
                End With
            Next
        End If

    End Sub


End Class
