' Decides, for each qualified recruit, whether he verbally commits to a school from his top-ten
' list, using an interest threshold and a random roll that both depend on League.GameDate. A
' commitment changes the recruit's entry in RecruitList, moves the chosen school to the top of his
' list, and writes a Signings row and a MediaNews story to the game database. Human coaches of the
' chosen school get a "verbal" email, written into each coach's own database. The other schools
' lose their scholarship offer and get the scholarship and any recorded payment back. Human
' coaches of schools that had offered get a "noverbal" email.
Partial Public Class CRecruiting


    ''' <summary>
    ''' Works only on shared ModGlobals state: League.GameDate, RecruitList, TeamList, CoachList,
    ''' g_gameDB, g_ownerDB and g_webUI. All of it must be loaded before the call. Nothing is
    ''' returned; the results are the changed list entries and the inserted rows. Each call gives a
    ''' recruit at most one new commitment. CommittedTeam and the top-list values are used directly
    ''' as TeamList indexes, and GetCoachID results are used directly as CoachList indexes.
    ''' </summary>
    Private Sub CheckVerbals()

        ' a walks RecruitList and b walks the ten top-list slots. c records whether the current
        ' recruit is committed. d first holds the commit chance for a slot, then is reused as the
        ' team index in the cleanup loop.
        Dim a, b As Integer
        Dim c As Boolean
        Dim d, intLoop, intTemp As Integer
        Dim s1, s2, s3 As String
        Dim modLoop As Integer
        Dim sS As String

        Dim ip As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        ' Minimum interest a school needs before the recruit rolls for it at all. It falls as the
        ' season goes on: 120 up to day 127, then 80, 70, 60, 50 and 30, and 10 after day 330.
        ' Late in the season, schools with much lower interest can land a commitment.
        Dim minInterest As Integer

        If ModGlobals.League.GameDate <= 127 Then
            minInterest = 120
        ElseIf ModGlobals.League.GameDate <= 239 Then
            minInterest = 80
        ElseIf ModGlobals.League.GameDate <= 274 Then
            minInterest = 70
        ElseIf ModGlobals.League.GameDate <= 302 Then
            minInterest = 60
        ElseIf ModGlobals.League.GameDate <= 316 Then
            minInterest = 50
        ElseIf ModGlobals.League.GameDate <= 330 Then
            minInterest = 30
        Else
            minInterest = 10
        End If

        ' RecruitList is read from 1 to Count, and the index a is also stored as the recruit key
        ' in Signings rows and email Player fields.
        For a = 1 To ModGlobals.RecruitList.Count
            'Verbal Commitments
            If ModGlobals.RecruitList.Item(a).Qualified = True Then
                ' c starts from the recruit's existing Verbal flag, so a recruit who committed on
                ' an earlier call skips the offer walk but still goes through the cleanup after
                ' it.
                c = ModGlobals.RecruitList.Item(a).Verbal
                ' Slots are tried from 1 to 10, so the best-ranked school that has an offer and
                ' enough interest gets the first roll.
                For b = 1 To 10
                    ' The c = False test stops further commitments once one is made in this pass.
                    ' A slot whose school has no scholarship offer is skipped, and the walk goes
                    ' on to the next slot.
                    If ModGlobals.RecruitList.Item(a).ScholarshipOffer(ModGlobals.RecruitList.Item(a).GetPlayerTop(b)) = True And c = False Then
                        If ModGlobals.RecruitList.Item(a).Interest(ModGlobals.RecruitList.Item(a).GetPlayerTop(b)) >= minInterest Then
                            ' A new roll r is drawn for each slot that passes both tests and is
                            ' compared against d below.
                            Dim r = ModGlobals.RandomRange(1, 100)
                            ' d uses the same day breakpoints as minInterest, but the amount
                            ' subtracted from interest shrinks from 50 to 10. Example: on day 200
                            ' with interest 90, d = 10 + (90 - 45) = 55, so a roll of 55 or less
                            ' commits. On day 320 the same interest gives 10 + (90 - 20) = 80. Up
                            ' to day 127, interest must already be at least 120, so d is at least
                            ' 80.
                            If ModGlobals.League.GameDate <= 127 Then
                                d = 10 + (ModGlobals.RecruitList.Item(a).Interest(ModGlobals.RecruitList.Item(a).GetPlayerTop(b)) - 50)
                            ElseIf ModGlobals.League.GameDate <= 239 Then
                                d = 10 + (ModGlobals.RecruitList.Item(a).Interest(ModGlobals.RecruitList.Item(a).GetPlayerTop(b)) - 45)
                            ElseIf ModGlobals.League.GameDate <= 274 Then
                                d = 10 + (ModGlobals.RecruitList.Item(a).Interest(ModGlobals.RecruitList.Item(a).GetPlayerTop(b)) - 40)
                            ElseIf ModGlobals.League.GameDate <= 302 Then
                                d = 10 + (ModGlobals.RecruitList.Item(a).Interest(ModGlobals.RecruitList.Item(a).GetPlayerTop(b)) - 35)
                            ElseIf ModGlobals.League.GameDate <= 316 Then
                                d = 10 + (ModGlobals.RecruitList.Item(a).Interest(ModGlobals.RecruitList.Item(a).GetPlayerTop(b)) - 30)
                            ElseIf ModGlobals.League.GameDate <= 330 Then
                                d = 10 + (ModGlobals.RecruitList.Item(a).Interest(ModGlobals.RecruitList.Item(a).GetPlayerTop(b)) - 20)
                            Else
                                d = 10 + (ModGlobals.RecruitList.Item(a).Interest(ModGlobals.RecruitList.Item(a).GetPlayerTop(b)) - 10)
                            End If

                            ' Success: mark the recruit verbal and record the school from this
                            ' slot as CommittedTeam before the top list is reordered.
                            If r <= d Then
                                c = True
                                ModGlobals.RecruitList.Item(a).Verbal = True
                                ModGlobals.RecruitList.Item(a).CommittedTeam = ModGlobals.RecruitList.Item(a).GetPlayerTop(b)

                                ' Moves the committed school into slot 1 and shifts slots 1 to b-1
                                ' down by one; SetPlayerTop takes the value first and the slot
                                ' second. Example with b = 3: slot 3 is saved, slot 3 gets slot 2,
                                ' slot 2 gets slot 1, and slot 1 gets the saved school. The news
                                ' story reads slots 1 to 3 after this shift, so the chosen school
                                ' is named first among the three.
                                If b > 1 Then
                                    intTemp = ModGlobals.RecruitList.Item(a).GetPlayerTop(b)
                                    For intLoop = b To 2 Step -1
                                        ModGlobals.RecruitList.Item(a).SetPlayerTop(ModGlobals.RecruitList.Item(a).GetPlayerTop(intLoop - 1), intLoop)
                                    Next intLoop
                                    ModGlobals.RecruitList.Item(a).SetPlayerTop(intTemp, 1)
                                End If

                                ' Each insert builds its own parameter list, so parameters from
                                ' one statement never carry over into the next. The Signings row
                                ' uses Type "V" and the current game day.
                                ip = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Recruit", .value = a})
                                ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = ModGlobals.League.GameDate})
                                ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Team", .value = RecruitList.Item(a).CommittedTeam})
                                ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "V"})
                                sS = "INSERT INTO Signings (Recruit, Day, Team, Type) VALUES (@Recruit, @Day, @Team, @Type)"
                                ModGlobals.g_gameDB.preparedInsert(sS, ip)

                                'news
                                ip = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                If ModGlobals.League.GameDate = 154 Or ModGlobals.League.GameDate >= 197 Then
                                    ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = ModGlobals.League.GameDate})
                                Else
                                    ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = ModGlobals.League.GameDate + ModGlobals.RandomRange(0, 6)})
                                End If

                                ' The title combines the recruit's name, his position text from
                                ' ConvertPosition, and "RECRUIT". RefID holds RecruitID, not the
                                ' list index. MainTeam and Conf come from the committed school,
                                ' and Conf2 is fixed at 0.
                                ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@StoryType", .value = 3})
                                ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Title", .value = ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName & " - " & ModGlobals.ConvertPosition(ModGlobals.RecruitList.Item(a).Position) & " - RECRUIT"})
                                ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@RefID", .value = ModGlobals.RecruitList.Item(a).RecruitID})
                                ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@MainTeam", .value = ModGlobals.RecruitList.Item(a).CommittedTeam})
                                ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Conf", .value = ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).ConferenceID})
                                ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Conf2", .value = 0})

                                ' Recruits with CreditsPot above 1500 get one of five longer
                                ' stories naming their top three, with StoryValue = Int(CreditsPot
                                ' / 100) + 1; for example, 2000 gives 21. Others get a one-line
                                ' story with Int(CreditsPot / 200) + 1; for example, 1000 gives 6
                                ' and 1500 gives 8.
                                If ModGlobals.RecruitList.Item(a).CreditsPot > 1500 Then
                                    ' School names default to empty strings, so a top-list slot
                                    ' holding 0 or less leaves a blank name between the commas of
                                    ' the story.
                                    s1 = ""
                                    s2 = ""
                                    s3 = ""
                                    If ModGlobals.RecruitList.Item(a).GetPlayerTop(1) > 0 Then s1 = ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).GetPlayerTop(1)).GetSchoolName
                                    If ModGlobals.RecruitList.Item(a).GetPlayerTop(2) > 0 Then s2 = ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).GetPlayerTop(2)).GetSchoolName
                                    If ModGlobals.RecruitList.Item(a).GetPlayerTop(3) > 0 Then s3 = ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).GetPlayerTop(3)).GetSchoolName

                                    ' RandomRange(1, 5) picks a template. Values 1 to 4 select the
                                    ' first four, and any other value falls through to the last.
                                    ' Each branch reads the school name in s1 on the right-hand
                                    ' side before s1 is overwritten with the full story.
                                    modLoop = ModGlobals.RandomRange(1, 5)
                                    If modLoop = 1 Then
                                        s1 = ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName & " made big news today. His top three choices were " & s1 & ", " & s2 & " and " & s3 & " and he announced that he would be attending " & ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetSchoolName & " next season."
                                    ElseIf modLoop = 2 Then
                                        s1 = "Big news in college hoops today as " & ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName & " officially announced that he has chosen " & ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetSchoolName & ". " & ModGlobals.RecruitList.Item(a).GetLastName & " had decided between " & s1 & ", " & s2 & " and " & s3 & "."
                                    ElseIf modLoop = 3 Then
                                        s1 = "Speculation has been that " & ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName & " was down to " & s1 & ", " & s2 & " and " & s3 & " as his final schools. Today he announced that he would be attending " & ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetSchoolName & "."
                                    ElseIf modLoop = 4 Then
                                        s1 = ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName & " made headlines by verbally committing to " & ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetSchoolName & ". " & ModGlobals.RecruitList.Item(a).GetLastName & "'s reported final schools were " & s1 & ", " & s2 & " and " & s3 & "."
                                    Else
                                        s1 = ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName & " let the world know today that he has chosen " & ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetSchoolName & " to attend next season. " & ModGlobals.RecruitList.Item(a).GetLastName & " had narrowed his choices to " & s1 & ", " & s2 & " and " & s3 & " before making his final decision."
                                    End If
                                    ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Story", .value = s1})
                                    ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@StoryValue", .value = Int(ModGlobals.RecruitList.Item(a).CreditsPot / 100) + 1})
                                Else
                                    ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Story", .value = ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName & " has given a verbal agreement to attend " & ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetSchoolName})
                                    ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@StoryValue", .value = Int(ModGlobals.RecruitList.Item(a).CreditsPot / 200) + 1})
                                End If
                                ' PersonType "R" is stored on every story written here, whichever
                                ' template was used.
                                ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PersonType", .value = "R"})
                                sS = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, Conf, Conf2, StoryValue, PersonType) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @Conf, @Conf2, @StoryValue, @PersonType)"
                                ModGlobals.g_gameDB.preparedInsert(sS, ip)

                                'email coach that a verbal was made

                                If ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).HumanOwned = True Then
                                    ' The first "verbal" email goes to the coach in the team's
                                    ' first coach slot, if that ID is positive and the coach is
                                    ' human. The row is written into that coach's own database,
                                    ' chosen from g_ownerDB by CoachID, rather than into g_gameDB.
                                    If ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(1) > 0 AndAlso ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(1)).IsHuman = True Then
                                        s1 = "Coach - I just wanted to let you know that I've made my decision and I've chosen your school. I look forward to playing for you in the near future.<br><br><br>" & ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName

                                        ip = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "My Decision"})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = s1})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = ModGlobals.League.GameDate})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(1)).CoachID})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = a})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(1)).TeamID})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "verbal"})
                                        sS = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                        ModGlobals.g_ownerDB.Item(ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(1)).CoachID).preparedInsert(sS, ip)
                                        ' Only when this coach is the one currently loaded does
                                        ' the web UI show a toast through executeJavaScript and
                                        ' play the email sound. Other human coaches see the
                                        ' message only in their inbox.
                                        If ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(1)).CoachID = ModGlobals.League.CoachLoaded Then
                                            ModGlobals.g_webUI.executeJavaScript("_e.include.recdecisionToast('A recruit you offered to has made a decision! Check your inbox to watch or read his school choosing.')")
                                            modAudio.PlayNonLoopSound("app\sound\email.wav")
                                        End If
                                    End If
                                    ' A second "verbal" email goes to the coach whose slot number
                                    ' comes from GetAssignedCoach(1), with the same text and
                                    ' fields. When that coach is loaded, the sound plays but no
                                    ' toast is shown.
                                    If ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetAssignedCoach(1)) > 0 Then
                                        If ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetAssignedCoach(1))).IsHuman = True Then
                                            s1 = "Coach - I just wanted to let you know that I've made my decision and I've chosen your school. I look forward to playing for you in the near future.<br><br><br>" & ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName
                                            ip = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "My Decision"})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = s1})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = ModGlobals.League.GameDate})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetAssignedCoach(1))).CoachID})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = a})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetAssignedCoach(1))).TeamID})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "verbal"})
                                            sS = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                            ModGlobals.g_ownerDB.Item(ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetAssignedCoach(1))).CoachID).preparedInsert(sS, ip)
                                            If ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetCoachID(ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetAssignedCoach(1))).CoachID = ModGlobals.League.CoachLoaded Then
                                                modAudio.PlayNonLoopSound("app\sound\email.wav")
                                            End If
                                        End If
                                    End If
                                End If

                            Else
                                ' A failed roll sets b to 10, so Next b ends the walk, and
                                ' lower-ranked schools get no roll on this call even if they
                                ' qualify. Only a failed roll does this; slots with no offer or
                                ' too little interest let the walk continue.
                                b = 10
                            End If
                        End If
                    End If
                Next b

                'If recruit commits, reset scholarship available and bid counter
                If c = True Then
                    ' Cleanup runs for every committed recruit on every call, including those who
                    ' committed earlier. Any offer or payment another school adds afterwards is
                    ' therefore undone on the next call. d now indexes TeamList from 1 to Count.
                    For d = 1 To ModGlobals.TeamList.Count
                        ' The committed school is skipped by TeamID. Its offer stays set, its
                        ' scholarship is not returned, and its GetBribes entry is kept, which the
                        ' losing coaches' message wording below depends on.
                        If ModGlobals.TeamList.Item(d).TeamID <> ModGlobals.RecruitList.Item(a).CommittedTeam Then
                            ' The refund depends on the stored level: 1 gives back 1000, 2 gives
                            ' 2000, 3 gives 5000, 4 gives 10000, 5 gives 20000 and 6 gives 35000,
                            ' added to the team's CurrentBudget. Any other positive level refunds
                            ' nothing but is still reset to 0.
                            If ModGlobals.RecruitList.Item(a).GetBribes(d) > 0 Then
                                If ModGlobals.RecruitList.Item(a).GetBribes(d) = 1 Then
                                    ModGlobals.TeamList.Item(d).CurrentBudget = ModGlobals.TeamList.Item(d).CurrentBudget + 1000
                                ElseIf ModGlobals.RecruitList.Item(a).GetBribes(d) = 2 Then
                                    ModGlobals.TeamList.Item(d).CurrentBudget = ModGlobals.TeamList.Item(d).CurrentBudget + 2000
                                ElseIf ModGlobals.RecruitList.Item(a).GetBribes(d) = 3 Then
                                    ModGlobals.TeamList.Item(d).CurrentBudget = ModGlobals.TeamList.Item(d).CurrentBudget + 5000
                                ElseIf ModGlobals.RecruitList.Item(a).GetBribes(d) = 4 Then
                                    ModGlobals.TeamList.Item(d).CurrentBudget = ModGlobals.TeamList.Item(d).CurrentBudget + 10000
                                ElseIf ModGlobals.RecruitList.Item(a).GetBribes(d) = 5 Then
                                    ModGlobals.TeamList.Item(d).CurrentBudget = ModGlobals.TeamList.Item(d).CurrentBudget + 20000
                                ElseIf ModGlobals.RecruitList.Item(a).GetBribes(d) = 6 Then
                                    ModGlobals.TeamList.Item(d).CurrentBudget = ModGlobals.TeamList.Item(d).CurrentBudget + 35000
                                End If
                                ' Resetting the level to 0 means later calls, which revisit
                                ' already-verbal recruits, do not refund the same payment twice.
                                ModGlobals.RecruitList.Item(a).SetBribes(0, d)
                            End If
                            ' The offer is withdrawn and the team's ScholarshipsAvail goes up by
                            ' one. Clearing the flag first means later calls do not return the
                            ' same scholarship again, and they send no second "noverbal" email for
                            ' it.
                            If ModGlobals.RecruitList.Item(a).ScholarshipOffer(d) = True Then
                                ModGlobals.RecruitList.Item(a).ScholarshipOffer(d) = False
                                ModGlobals.TeamList.Item(d).ScholarshipsAvail = ModGlobals.TeamList.Item(d).ScholarshipsAvail + 1
                                If ModGlobals.TeamList.Item(d).HumanOwned = True Then
                                    ' The "noverbal" email for the first coach slot follows the
                                    ' same human-coach checks and per-coach database routing as
                                    ' the "verbal" email above.
                                    If ModGlobals.TeamList.Item(d).GetCoachID(1) > 0 AndAlso ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(d).GetCoachID(1)).IsHuman = True Then
                                        ' The message says the chosen school had "compelling
                                        ' reasons" when the committed school's GetBribes entry for
                                        ' this recruit is above 0; otherwise it uses the plain
                                        ' wording.
                                        If ModGlobals.RecruitList.Item(a).GetBribes(ModGlobals.RecruitList.Item(a).CommittedTeam) > 0 Then
                                            s1 = "Coach - I just wanted to let you know that I've made my decision. It was close but " & ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetSchoolName & " had some very compelling reasons for me to sign with them. Thanks for your interest. I'm sure you will be able to use the scholarship for another great player.<br><br><br>" & ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName
                                        Else
                                            s1 = "Coach - I just wanted to let you know that I've made my decision and I've decided to go to " & ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetSchoolName & " next season. Thanks for your interest. I'm sure you will be able to use the scholarship for another great player.<br><br><br>" & ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName
                                        End If
                                        ip = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "My Decision"})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = s1})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = ModGlobals.League.GameDate})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(d).GetCoachID(1)).CoachID})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = a})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(d).GetCoachID(1)).TeamID})
                                        ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "noverbal"})
                                        sS = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                        ModGlobals.g_ownerDB.Item(ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(d).GetCoachID(1)).CoachID).preparedInsert(sS, ip)
                                        ' As with the "verbal" email, the toast and sound happen
                                        ' only when this coach is the one currently loaded.
                                        If ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(d).GetCoachID(1)).CoachID = ModGlobals.League.CoachLoaded Then
                                            ModGlobals.g_webUI.executeJavaScript("_e.include.recdecisionToast('A recruit you offered to has made a decision! Check your inbox to watch or read his school choosing.')")
                                            modAudio.PlayNonLoopSound("app\sound\email.wav")
                                        End If
                                    End If
                                    ' The coach reached through GetAssignedCoach(1) always gets
                                    ' the plain wording, whatever the committed school's GetBribes
                                    ' value. When that coach is loaded, only the sound plays, with
                                    ' no toast.
                                    If ModGlobals.TeamList.Item(d).GetCoachID(ModGlobals.TeamList.Item(d).GetAssignedCoach(1)) > 0 Then
                                        If ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(d).GetCoachID(ModGlobals.TeamList.Item(d).GetAssignedCoach(1))).IsHuman = True Then
                                            s1 = "Coach - I just wanted to let you know that I've made my decision and I've decided to go to " & ModGlobals.TeamList.Item(ModGlobals.RecruitList.Item(a).CommittedTeam).GetSchoolName & " next season. Thanks for your interest. I'm sure you will be able to use the scholarship for another great player.<br><br><br>" & ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName
                                            ip = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = ModGlobals.RecruitList.Item(a).GetFirstName & " " & ModGlobals.RecruitList.Item(a).GetLastName})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "My Decision"})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = s1})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = ModGlobals.League.GameDate})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(d).GetCoachID(ModGlobals.TeamList.Item(d).GetAssignedCoach(1))).CoachID})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = a})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(d).GetCoachID(ModGlobals.TeamList.Item(d).GetAssignedCoach(1))).TeamID})
                                            ip.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "noverbal"})
                                            sS = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                            ModGlobals.g_ownerDB.Item(ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(d).GetCoachID(ModGlobals.TeamList.Item(d).GetAssignedCoach(1))).CoachID).preparedInsert(sS, ip)
                                            If ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(d).GetCoachID(ModGlobals.TeamList.Item(d).GetAssignedCoach(1))).CoachID = ModGlobals.League.CoachLoaded Then
                                                modAudio.PlayNonLoopSound("app\sound\email.wav")
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next d

                End If

            End If
        Next a

    End Sub

End Class
