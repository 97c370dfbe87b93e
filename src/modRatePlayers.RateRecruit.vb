Partial Module modRatePlayers
    ''' <summary>
    ''' Rates one recruit (a RecruitList index) as seen by team iTeam's staff. The perceived
    ''' potential goes to ScoutedCredits(iTeam), on the CreditsPot scale. For a human coach, this
    ''' look's current skill readings are added to the RecruitSkills totals and TimesScouted goes
    ''' up by 1, so the card shows the average over all looks. bCamp is True at a summer camp,
    ''' where the head coach looks as well as the recruiting coach. Tapes, live scouting and the
    ''' summer setup use the recruiting coach alone.
    ''' </summary>
    Public Sub RateRecruit(ByVal iTeam As Integer, ByVal iRecruit As Integer, ByVal bCamp As Boolean)
        Dim iLook As Integer
        Dim iRatingCoach As Integer
        Dim iRandom As Integer
        Dim iRandom2 As Integer
        Dim dblWeight As Double
        Dim iInflation As Integer
        Dim dblcredits As Double
        Dim iInShooting As Integer
        Dim iUserCoachID As Integer = 0
        Dim bFound As Boolean
        Dim cParams As List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim sQuery As String
        Dim objRecruit As clsRecruit

        ' Camp slots past the attendee count hold 0 (CSummerCamp.RunCamp) and are still passed in.
        If iRecruit = 0 Then Exit Sub

        ' The recruiting coach (assigned slot 1) always looks. At a camp the head coach looks too
        ' and each read weighs half; otherwise the recruiting coach's read counts in full.
        iInflation = 0
        For iLook = 1 To 2
            If iLook = 1 Then
                iRatingCoach = TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1))
            ElseIf bCamp = True Then
                iRatingCoach = TeamList.Item(iTeam).GetCoachID(1)
            Else
                Exit For
            End If
            If bCamp = True Then
                dblWeight = 0.5
            Else
                dblWeight = 1
            End If

            ' Recruits are read with the widest bands RateIndivPlayer uses (its rookies).
            iRandom = Int(Rnd() * 100) + 1
            RookieError(CoachList.Item(iRatingCoach).GetScouting(1), iRandom, iRandom2)
            iInflation = iInflation + Int(iRandom2 * dblWeight)
        Next

        objRecruit = RecruitList.Item(iRecruit)
        With objRecruit
            ' RateIndivPlayer's potential formula, the same as CreditsPot (modCreateRecruits), on the
            ' slot 2 ratings plus the error, so AI boards and the card's Overall grade compare like
            ' with like.
            dblcredits = PotentialCredits(objRecruit, iInflation)

            .SetScoutedCredits(Int(dblcredits - 390), iTeam)

            ' The skill readings go to the coach whose database GetFeedback (CRecruiting.GetFeedback.vb)
            ' uses: the head coach when human, otherwise the recruiting coach when human.
            If CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).IsHuman = True Then
                iUserCoachID = CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).CoachID
            ElseIf CoachList.Item(TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1))).IsHuman = True Then
                iUserCoachID = CoachList.Item(TeamList.Item(iTeam).GetCoachID(TeamList.Item(iTeam).GetAssignedCoach(1))).CoachID
            End If

            If iUserCoachID > 0 Then
                bFound = False
                For Each row As Dictionary(Of String, Object) In g_ownerDB(iUserCoachID).loadDataListSQL("SELECT RecruitID FROM RecruitSkills")
                    If row.Item("RecruitID") = iRecruit Then
                        bFound = True
                    End If
                Next
                If bFound = False Then
                    cParams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@RecruitID", .value = iRecruit})
                    cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PARInfoUnlocked", .value = False})
                    sQuery = "INSERT INTO RecruitSkills (RecruitID, PARInfoUnlocked) VALUES (@RecruitID, @PARInfoUnlocked)"
                    g_ownerDB(iUserCoachID).preparedInsert(sQuery, cParams, Nothing)
                End If

                ' Inside shooting is the value RateIndivPlayer derives from shot preferences,
                ' scoring and FGI, on the current (slot 1) ratings.
                If .GetScoring(1) >= 30 Then
                    iInShooting = Int((.PrefDunk + .PrefPost + (.PrefDrive / 2)) * .GetScoring(1) / 100 + (.PrefPost * (.GetFGI(1) - 45) / 100) + (.GetScoring(1) / 10))
                Else
                    iInShooting = Int(((.PrefDunk + .PrefPost + (.PrefDrive / 2)) * (30) / 100) + (.PrefPost * (.GetFGI(1) - 45) / 100) + 3)
                End If

                ' The card divides each total by TimesScouted. Ratings take the error as points
                ' and the shooting values as a percentage, as in RateIndivPlayer.
                cParams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Scoring", .value = objRecruit.GetScoring(1) + iInflation})
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Passing", .value = objRecruit.GetPassing(1) + iInflation})
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Handling", .value = objRecruit.GetHandling(1) + iInflation})
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Rebounding", .value = Int((objRecruit.GetOReb(1) + objRecruit.GetDReb(1)) / 2) + iInflation})
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Defense", .value = objRecruit.GetDefender(1) + iInflation})
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Blocking", .value = objRecruit.GetBlock(1) + iInflation})
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Stealing", .value = objRecruit.GetSteal(1) + iInflation})
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@InShooting", .value = Int(iInShooting * ((100 + iInflation) / 100))})
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@OutShooting", .value = Int(objRecruit.GetFG3(1) * ((100 + iInflation) / 100))})
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@FTShooting", .value = Int(objRecruit.GetFT(1) * ((100 + iInflation) / 100))})
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Athletic", .value = objRecruit.GetAthletic(1) + iInflation})
                cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@RecruitID", .value = iRecruit})
                sQuery = "UPDATE RecruitSkills SET TimesScouted = TimesScouted + 1, Scoring = Scoring + @Scoring, Passing = Passing + @Passing, " &
                    "Handling = Handling + @Handling, Rebounding = Rebounding + @Rebounding, Defense = Defense + @Defense, " &
                    "Blocking = Blocking + @Blocking, Stealing = Stealing + @Stealing, InShooting = InShooting + @InShooting, " &
                    "OutShooting = OutShooting + @OutShooting, FTShooting = FTShooting + @FTShooting, Athletic = Athletic + @Athletic " &
                    "WHERE RecruitID = @RecruitID"
                g_ownerDB(iUserCoachID).preparedInsert(sQuery, cParams, Nothing)
            End If
        End With
    End Sub
End Module
