' Builds one team's scouted view of a single player, with an error that depends on how well the
' team's coaches scout. A random error is drawn for the head coach and for the assigned coach,
' using bands set by the player's experience and each coach's scouting. The weighted sum of these
' errors becomes one inflation value that shifts every rating before it is stored. With that value
' the sub computes scouted current and potential credits and writes scouted copies of the ratings
' into slots 3 and 4, converting them to the display scale. It may also store a scouting report in
' the head coach's owner database, and it always adds scout points to both coaches.
Partial Module modRatePlayers
    Public Sub RateIndivPlayer(ByVal iRatingTeam As Integer, ByVal iPlayer As Integer)
        'This sub will take a given team, and, based on the scouting skill of the coaches, rate each player
        'The player's ratings are inflated/deflated based on a random value
        'The random number will be divided between the Low values and the High values.

        Dim I As Integer
        Dim iRatingCoach As Integer
        Dim iRandom As Integer
        Dim iRandom2 As Integer
        ' Sum of the weighted errors from both coaches, added to every rating the sub reads;
        ' negative values deflate the scouted view.
        Dim iInflation As Integer
        Dim cParams As List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim sQuery As String
        ' True only when the head coach is flagged human and that coach's .coa file exists in the
        ' current save folder; it decides whether a report row is written to the database.
        Dim hasHumanCoach As Boolean
        ' Coach slot (2 to 4) on the team that acts as the second scout; the loops compare
        ' iRatingCoach against it.
        Dim assignedCoachID As Integer
        ' Scale multiplier for the real-draft display modes: 1 gives a 1 to 10 scale, 10 gives a
        ' 10 to 100 scale.
        Dim i2 As Integer
        Dim dblcredits As Double


        cParams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)

        ' In a multiplayer league the whole scouting pass is skipped, but the scout point awards
        ' at the end still run.
        If League.IsMPLeague = False Then

            ' The file name is built from the head coach's first and last names joined by a space.
            ' Both the file and the IsHuman flag must be present for hasHumanCoach to be True.
            If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName() & "/" & CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).GetFirstName() & " " & CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).GetLastName() & ".coa") And CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).IsHuman = True Then
                hasHumanCoach = True
            Else
                hasHumanCoach = False
            End If

            ' Read once before the loops, so every experience branch compares coach slots against
            ' the same value.
            assignedCoachID = TeamList.Item(iRatingTeam).GetAssignedCoach(2)

            ' Players whose Experience is below 1 match no branch below and keep an inflation of
            ' 0, so their scouted ratings equal their true ratings.
            iInflation = 0

            With PlayerList.Item(iPlayer)
                ' Scouted credits and potential are zeroed first, so they hold 0 rather than a
                ' stale value until they are recomputed further down.
                .SetScoutedCredits(0, 1)
                .SetScoutedPotential(0, 1)

                'DETERMINE INFLATED/DEFLATED VALUES
                If .Experience = 1 Then 'Rookies have more opportunity for inflation
                    ' Slots 1 to 4 are visited, but inflation is added only for slot 1 (head
                    ' coach) and for the slot equal to assignedCoachID; other slots may still draw
                    ' a roll that is never used.
                    For iRatingCoach = 1 To 4 'GET BOTH HEAD COACH AND ASSIGNED COACH
                        If (iRatingCoach = 1 Or assignedCoachID) Then
                            ' Int(Rnd() * 100) + 1 gives a whole roll from 1 to 100.
                            iRandom = Int(Rnd() * 100) + 1
                            ' Rookies use the widest error bands, which RookieError chooses from
                            ' the coach's scouting in slot 1.
                            RookieError(CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1), iRandom, iRandom2)
                            ' Slot 3 scoring is the scouted value left from an earlier rating of
                            ' this player, because this call writes slot 3 only later. If it is
                            ' above 0, the two coaches weigh equally; otherwise the assigned coach
                            ' counts three times as much as the head coach.
                            If .GetScoring(3) > 0 Then
                                If iRatingCoach = 1 Then 'Primary coach being used
                                    ' Int rounds toward negative infinity, so halves of odd
                                    ' negative errors round away from zero: an error of -3 adds
                                    ' Int(-1.5) = -2, and an error of +3 adds Int(1.5) = 1.
                                    iInflation = iInflation + Int(iRandom2 * 0.5)
                                ElseIf iRatingCoach = assignedCoachID Then 'Secondary coach being used
                                    iInflation = iInflation + Int(iRandom2 * 0.5)
                                End If
                            Else
                                If iRatingCoach = 1 Then 'Primary coach being used
                                    ' Example with no earlier scouted scoring: a head coach error
                                    ' of -8 adds Int(-2) = -2, and an assigned coach error of 6
                                    ' adds Int(4.5) = 4, giving an inflation of 2.
                                    iInflation = iInflation + Int(iRandom2 * 0.25)
                                ElseIf iRatingCoach = assignedCoachID Then 'Secondary coach being used
                                    iInflation = iInflation + Int(iRandom2 * 0.75)
                                End If
                            End If
                        End If
                    Next
                ' Second-year players use narrower bands than rookies. Each band keeps a middle
                ' range of rolls at zero error, and the two tails give the roll as a negative
                ' error or 100 minus the roll as a positive error.
                ElseIf .Experience = 2 Then
                    For iRatingCoach = 1 To 4
                        If (iRatingCoach = 1 Or assignedCoachID) Then
                            iRandom = Int(Rnd() * 100) + 1
                            ' For scouting 80 or more, zero error covers rolls 6 to 95. Roll 3
                            ' gives -3, roll 97 gives 3, and roll 100 gives 0, so the positive
                            ' tail peaks at 4 and never reaches the size of the negative tail.
                            If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 80 Then
                                If iRandom > 5 And iRandom <= 95 Then
                                    iRandom2 = 0
                                ElseIf iRandom <= 5 Then
                                    iRandom2 = -iRandom
                                Else
                                    ' With an upper bound of 95, rolls 96 to 100 map to errors 4
                                    ' down to 0.
                                    iRandom2 = 100 - iRandom
                                End If
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 60 Then
                                If iRandom > 7 And iRandom <= 92 Then
                                    iRandom2 = 0
                                ElseIf iRandom <= 7 Then
                                    iRandom2 = -iRandom
                                Else
                                    iRandom2 = 100 - iRandom
                                End If
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 40 Then
                                If iRandom > 12 And iRandom <= 87 Then
                                    iRandom2 = 0
                                ElseIf iRandom <= 12 Then
                                    iRandom2 = -iRandom
                                Else
                                    iRandom2 = 100 - iRandom
                                End If
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 20 Then
                                If iRandom > 15 And iRandom <= 85 Then
                                    iRandom2 = 0
                                ElseIf iRandom <= 15 Then
                                    iRandom2 = -iRandom
                                Else
                                    iRandom2 = 100 - iRandom
                                End If
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 0 Then
                                ' The lowest band (scouting 0 to 19) errs on 40 of 100 rolls, with
                                ' errors from -1 to -20 or from 19 down to 0. A scouting below 0
                                ' matches no band, and iRandom2 keeps whatever value the previous
                                ' coach slot left.
                                If iRandom > 20 And iRandom <= 80 Then
                                    iRandom2 = 0
                                ElseIf iRandom <= 20 Then
                                    iRandom2 = -iRandom
                                Else
                                    iRandom2 = 100 - iRandom
                                End If
                            End If
                            ' Same weighting as in the rookie branch; only the bands differ by
                            ' experience.
                            If .GetScoring(3) > 0 Then
                                If iRatingCoach = 1 Then
                                    iInflation = iInflation + Int(iRandom2 * 0.5)
                                ElseIf iRatingCoach = assignedCoachID Then
                                    iInflation = iInflation + Int(iRandom2 * 0.5)
                                End If
                            Else
                                If iRatingCoach = 1 Then
                                    iInflation = iInflation + Int(iRandom2 * 0.25)
                                ElseIf iRatingCoach = assignedCoachID Then
                                    iInflation = iInflation + Int(iRandom2 * 0.75)
                                End If
                            End If
                        End If
                    Next
                ' Third-year players: a coach with scouting 80 or more always reads them exactly,
                ' and lower scouting opens gradually wider tails.
                ElseIf .Experience = 3 Then
                    For iRatingCoach = 1 To 4
                        If (iRatingCoach = 1 Or assignedCoachID) Then
                            iRandom = Int(Rnd() * 100) + 1
                            ' Error is zero here whatever the roll, although a roll is still
                            ' drawn.
                            If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 80 Then
                                iRandom2 = 0
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 60 Then
                                If iRandom > 2 And iRandom <= 95 Then
                                    iRandom2 = 0
                                ElseIf iRandom <= 2 Then
                                    iRandom2 = -iRandom
                                Else
                                    iRandom2 = 100 - iRandom
                                End If
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 40 Then
                                If iRandom > 5 And iRandom <= 95 Then
                                    iRandom2 = 0
                                ElseIf iRandom <= 5 Then
                                    iRandom2 = -iRandom
                                Else
                                    iRandom2 = 100 - iRandom
                                End If
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 20 Then
                                If iRandom > 10 And iRandom <= 90 Then
                                    iRandom2 = 0
                                ElseIf iRandom <= 10 Then
                                    iRandom2 = -iRandom
                                Else
                                    iRandom2 = 100 - iRandom
                                End If
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 0 Then
                                If iRandom > 15 And iRandom <= 85 Then
                                    iRandom2 = 0
                                ElseIf iRandom <= 15 Then
                                    iRandom2 = -iRandom
                                Else
                                    iRandom2 = 100 - iRandom
                                End If
                            End If
                            If .GetScoring(3) > 0 Then
                                If iRatingCoach = 1 Then
                                    iInflation = iInflation + Int(iRandom2 * 0.5)
                                ElseIf iRatingCoach = assignedCoachID Then
                                    iInflation = iInflation + Int(iRandom2 * 0.5)
                                End If
                            Else
                                If iRatingCoach = 1 Then
                                    iInflation = iInflation + Int(iRandom2 * 0.25)
                                ElseIf iRatingCoach = assignedCoachID Then
                                    iInflation = iInflation + Int(iRandom2 * 0.75)
                                End If
                            End If
                        End If
                    Next
                ' Veterans with Experience 4 or more are misread only by coaches whose scouting is
                ' below 40, and by at most 10 points.
                ElseIf .Experience >= 4 Then
                    For iRatingCoach = 1 To 4
                        If (iRatingCoach = 1 Or assignedCoachID) Then
                            iRandom = Int(Rnd() * 100) + 1
                            If CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 80 Then
                                iRandom2 = 0
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 60 Then
                                iRandom2 = 0
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 40 Then
                                iRandom2 = 0
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 20 Then
                                ' Scouting 20 to 39: zero error for rolls 6 to 95, otherwise -1 to
                                ' -5 on the low tail or 4 to 0 on the high tail.
                                If iRandom > 5 And iRandom <= 95 Then
                                    iRandom2 = 0
                                ElseIf iRandom <= 5 Then
                                    iRandom2 = -iRandom
                                Else
                                    iRandom2 = 100 - iRandom
                                End If
                            ElseIf CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(iRatingCoach)).GetScouting(1) >= 0 Then
                                If iRandom > 10 And iRandom <= 90 Then
                                    iRandom2 = 0
                                ElseIf iRandom <= 10 Then
                                    iRandom2 = -iRandom
                                Else
                                    iRandom2 = 100 - iRandom
                                End If
                            End If
                            If .GetScoring(3) > 0 Then
                                If iRatingCoach = 1 Then
                                    iInflation = iInflation + Int(iRandom2 * 0.5)
                                ElseIf iRatingCoach = assignedCoachID Then
                                    iInflation = iInflation + Int(iRandom2 * 0.5)
                                End If
                            Else
                                If iRatingCoach = 1 Then
                                    iInflation = iInflation + Int(iRandom2 * 0.25)
                                ElseIf iRatingCoach = assignedCoachID Then
                                    iInflation = iInflation + Int(iRandom2 * 0.75)
                                End If
                            End If
                        End If
                    Next
                End If

                'Calculate Current Potential
                dblcredits = 0
                ' Current credits use the slot 1 ratings plus inflation, with the same piecewise
                ' formulas that PotentialCredits applies to slot 2. A skill below 10 adds nothing,
                ' a skill from 10 to 29 adds 0.053 per point above 10, and a skill at 30 or more
                ' starts at exactly 1.0 and grows with its own slope.
                If (.GetScoring(1) + iInflation) >= 30 Then
                    ' Example: scoring 50 with no inflation adds (50 - 29) * 0.4143 + 0.5857 =
                    ' 9.286. At exactly 30 it adds 1.0, while 29 in the lower branch adds 1.007,
                    ' so the two pieces nearly meet.
                    dblcredits = dblcredits + ((.GetScoring(1) + iInflation - 29) * 0.4143) + 0.5857
                ElseIf (.GetScoring(1) + iInflation) >= 10 Then
                    dblcredits = dblcredits + ((.GetScoring(1) + iInflation - 10) * 0.053)
                End If

                If (.GetPassing(1) + iInflation) >= 30 Then
                    dblcredits = dblcredits + ((.GetPassing(1) + iInflation - 29) * 0.1429) + 0.8571
                ElseIf (.GetPassing(1) + iInflation) >= 10 Then
                    dblcredits = dblcredits + ((.GetPassing(1) + iInflation - 10) * 0.053)
                End If

                If (.GetOReb(1) + iInflation) >= 30 Then
                    ' Offensive rebounding gains only 0.05 per point above 29, so a 50 adds 2.0,
                    ' against 9.286 for the same scoring.
                    dblcredits = dblcredits + ((.GetOReb(1) + iInflation - 29) * 0.05) + 0.95
                ElseIf (.GetOReb(1) + iInflation) >= 10 Then
                    dblcredits = dblcredits + ((.GetOReb(1) + iInflation - 10) * 0.053)
                End If

                If (.GetDReb(1) + iInflation) >= 30 Then
                    dblcredits = dblcredits + ((.GetDReb(1) + iInflation - 29) * 0.1429) + 0.8571
                ElseIf (.GetDReb(1) + iInflation) >= 10 Then
                    dblcredits = dblcredits + ((.GetDReb(1) + iInflation - 10) * 0.053)
                End If

                If (.GetBlock(1) + iInflation) >= 30 Then
                    dblcredits = dblcredits + ((.GetBlock(1) + iInflation - 29) * 0.0357) + 0.9643
                ElseIf (.GetBlock(1) + iInflation) >= 10 Then
                    dblcredits = dblcredits + ((.GetBlock(1) + iInflation - 10) * 0.053)
                End If

                If (.GetSteal(1) + iInflation) >= 30 Then
                    dblcredits = dblcredits + ((.GetSteal(1) + iInflation - 29) * 0.0214) + 0.9786
                ElseIf (.GetSteal(1) + iInflation) >= 10 Then
                    dblcredits = dblcredits + ((.GetSteal(1) + iInflation - 10) * 0.053)
                End If

                ' The summed skill credits are scaled by 82 before the defender bonus is applied.
                dblcredits = dblcredits * 82

                ' A flat 200 is added when the inflated defender rating reaches 85, so inflation
                ' can move a player across this step.
                If (.GetDefender(1) + iInflation) >= 85 Then
                    dblcredits = dblcredits + 200
                End If

                ' Int cuts off the fraction, so 745.9 is stored as 745.
                .SetScoutedCredits(Int(dblcredits - 00), 1)

                ' Values of 400 or more lose a flat 190, and smaller values are halved. 500
                ' becomes 310, 400 becomes 210, and 399 becomes Int(199.5) = 199, so the result
                ' jumps at the boundary.
                If .GetScoutedCredits(1) >= 400 Then
                    .SetScoutedCredits(.GetScoutedCredits(1) - 190, 1)
                Else
                    .SetScoutedCredits(Int(.GetScoutedCredits(1) * 0.5), 1)
                End If

                'CALC POTENTIAL
                dblcredits = PotentialCredits(PlayerList.Item(iPlayer), iInflation)

                ' PotentialCredits runs the same formulas on slot 2 with the same inflation, and
                ' 390 is taken off here. For example, 800 potential credits are stored as 410, and
                ' values under 390 become negative.
                .SetScoutedPotential(Int(dblcredits - 390), 1)

                ' In both real-draft modes the scouted ratings are converted to a coarse scale.
                ' Any other display mode adds inflation to the ratings directly and stays on the
                ' 10 to 100 range.
                If League.DisplayMode = eDisplayMode.RealDraft Or League.DisplayMode = eDisplayMode.RealDraftDecimal Then

                    ' RealDraft shows whole 1 to 10 grades, while RealDraftDecimal uses the same
                    ' formulas times 10, giving 10 to 100.
                    If League.DisplayMode = eDisplayMode.RealDraft Then
                        i2 = 1 'GateKeeper
                    Else
                        i2 = 10 'GateKeeper
                    End If

                    ' i = 1 reads the current ratings into slot 3, and i = 2 reads the potential
                    ' ratings into slot 4.
                    For i = 1 To 2
                        ' Example on the 1 to 10 scale: an inflated athletic of 93 gives (93 - 20)
                        ' / 7.3 = 10, and 27.3 gives 1. Defender subtracts 0 instead of 20, so the
                        ' same rating grades about 2.7 higher.
                        .SetAthletic(Int(((.GetAthletic(i) + iInflation - 20) / (7.3)) * i2), i + 2)
                        .SetBballIQ(Int(((.GetBballIQ(i) + iInflation - 20) / (7.3)) * i2), i + 2)
                        .SetDefender(Int(((.GetDefender(i) + iInflation - 0) / (7.3)) * i2), i + 2)
                        .SetDiscipline(Int(((.GetDiscipline(i) + iInflation - 20) / (7.3)) * i2), i + 2)
                        .SetHandling(Int(((.GetHandling(i) + iInflation - 20) / (7.3)) * i2), i + 2)
                        ' The rebounding, blocking, passing, scoring and steal grades use two
                        ' slopes that meet at 30: above it, each 10 points add one grade on top of
                        ' 7; at or below it, each 3 points above 12 add one grade on top of 1.
                        If .GetBlock(i) + iInflation > 30 Then
                            ' Example: an inflated block of 60 gives (60 - 30) / 10 + 7 = 10, and
                            ' 31 gives Int(7.1) = 7.
                            .SetBlock(Int((((.GetBlock(i) + iInflation - 30) / 10) + 7) * i2), i + 2)
                        Else
                            ' Example: 30 gives (30 - 12) / 3 + 1 = 7, and 12 gives 1. A rating of
                            ' 11 or less gives 0 or less here, which the clamps below raise.
                            .SetBlock(Int((((.GetBlock(i) + iInflation - 12) / 3) + 1) * i2), i + 2)
                        End If
                        If .GetDReb(i) + iInflation > 30 Then
                            .SetDReb(Int((((.GetDReb(i) + iInflation - 30) / 10) + 7) * i2), i + 2)
                        Else
                            .SetDReb(Int((((.GetDReb(i) + iInflation - 12) / 3) + 1) * i2), i + 2)
                        End If
                        If .GetOReb(i) + iInflation > 30 Then
                            .SetOReb(Int((((.GetOReb(i) + iInflation - 30) / 10) + 7) * i2), i + 2)
                        Else
                            .SetOReb(Int((((.GetOReb(i) + iInflation - 12) / 3) + 1) * i2), i + 2)
                        End If
                        If .GetPassing(i) + iInflation > 30 Then
                            .SetPassing(Int((((.GetPassing(i) + iInflation - 30) / 10) + 7) * i2), i + 2)
                        Else
                            .SetPassing(Int((((.GetPassing(i) + iInflation - 12) / 3) + 1) * i2), i + 2)
                        End If
                        If .GetScoring(i) + iInflation > 30 Then
                            .SetScoring(Int((((.GetScoring(i) + iInflation - 30) / 10) + 7) * i2), i + 2)
                        Else
                            .SetScoring(Int((((.GetScoring(i) + iInflation - 12) / 3) + 1) * i2), i + 2)
                        End If
                        If .GetSteal(i) + iInflation > 30 Then
                            .SetSteal(Int((((.GetSteal(i) + iInflation - 30) / 10) + 7) * i2), i + 2)
                        Else
                            .SetSteal(Int((((.GetSteal(i) + iInflation - 12) / 3) + 1) * i2), i + 2)
                        End If
                        ' DrawFoul takes no inflation. 24.3 maps to 10 on the 1 to 10 scale, and
                        ' this value is not clamped below.
                        .SetDrawFoul(Int(((.GetDrawFoul(i) / (2.7)) + 1) * i2), i + 2)
                        ' Shooting percentages are scaled by inflation rather than shifted by it:
                        ' FT 80 with an inflation of -5 becomes Int(80 * 0.95) = 76. FGD stays on
                        ' this scale, with no later grading or clamp.
                        .SetFG3(Int(.GetFG3(i) * ((100 + iInflation) / 100)), i + 2)
                        .SetFGD(Int(.GetFGD(i) * ((100 + iInflation) / 100)), i + 2)
                        .SetFGI(Int(.GetFGI(i) * ((100 + iInflation) / 100)), i + 2)
                        .SetFGJ(Int(.GetFGJ(i) * ((100 + iInflation) / 100)), i + 2)
                        .SetFT(Int(.GetFT(i) * ((100 + iInflation) / 100)), i + 2)

                        ' FGI is then recomputed from the dunk, post and drive preferences and the
                        ' true slot i scoring and FGI, so inflation reaches it only through the
                        ' slot i + 2 value that the next grading step reads back. A scoring below
                        ' 30 is treated as 30, with a fixed +3 in place of scoring / 10.
                        If .GetScoring(i) >= 30 Then
                            .SetFGI(Int((.PrefDunk + .PrefPost + (.PrefDrive / 2)) * .GetScoring(i) / 100 + (.PrefPost * (.GetFGI(i) - 45) / 100) + (.GetScoring(i) / 10)), i + 2)
                        Else
                            .SetFGI(Int(((.PrefDunk + .PrefPost + (.PrefDrive / 2)) * (30) / 100) + (.PrefPost * (.GetFGI(i) - 45) / 100) + 3), i + 2)
                        End If

                        ' The grading steps read back the slot i + 2 values written just above, so
                        ' they must follow those writes. FGI divides by 6, so 60 grades as 10.
                        .SetFGI(Int((.GetFGI(i + 2) / 6) * i2), i + 2)
                        ' FT 95 gives (95 - 40) / 5.5 = 10, and FT 40 or less gives 0 or below
                        ' before the clamp.
                        .SetFT(Int(((.GetFT(i + 2) - 40) / (5.5)) * i2), i + 2)
                        ' FG3 50 gives 10.
                        .SetFG3(Int((.GetFG3(i + 2) / 5) * i2), i + 2)
                        ' FGJ 55 gives (55 - 20) / 3.5 = 10.
                        .SetFGJ(Int(((.GetFGJ(i + 2) - 20) / (3.5)) * i2), i + 2)

                        ' Clamping keeps each graded skill in the range of its mode: 1 to 10 for
                        ' RealDraft, 10 to 100 for RealDraftDecimal. Values outside that range
                        ' from inflation or the linear formulas are moved to the nearer bound.
                        If League.DisplayMode = eDisplayMode.RealDraft Then

                            If .GetAthletic(i + 2) > 10 Then
                                .SetAthletic(10, i + 2)
                            ElseIf .GetAthletic(i + 2) < 1 Then
                                .SetAthletic(1, i + 2)
                            End If
                            If .GetBballIQ(i + 2) > 10 Then
                                .SetBballIQ(10, i + 2)
                            ElseIf .GetBballIQ(i + 2) < 1 Then
                                .SetBballIQ(1, i + 2)
                            End If
                            If .GetScoring(i + 2) > 10 Then
                                .SetScoring(10, i + 2)
                            ElseIf .GetScoring(i + 2) < 1 Then
                                .SetScoring(1, i + 2)
                            End If
                            If .GetPassing(i + 2) > 10 Then
                                .SetPassing(10, i + 2)
                            ElseIf .GetPassing(i + 2) < 1 Then
                                .SetPassing(1, i + 2)
                            End If
                            If .GetHandling(i + 2) > 10 Then
                                .SetHandling(10, i + 2)
                            ElseIf .GetHandling(i + 2) < 1 Then
                                .SetHandling(1, i + 2)
                            End If
                            If .GetOReb(i + 2) > 10 Then
                                .SetOReb(10, i + 2)
                            ElseIf .GetOReb(i + 2) < 1 Then
                                .SetOReb(1, i + 2)
                            End If
                            If .GetDReb(i + 2) > 10 Then
                                .SetDReb(10, i + 2)
                            ElseIf .GetDReb(i + 2) < 1 Then
                                .SetDReb(1, i + 2)
                            End If
                            If .GetBlock(i + 2) > 10 Then
                                .SetBlock(10, i + 2)
                            ElseIf .GetBlock(i + 2) < 1 Then
                                .SetBlock(1, i + 2)
                            End If
                            If .GetSteal(i + 2) > 10 Then
                                .SetSteal(10, i + 2)
                            ElseIf .GetSteal(i + 2) < 1 Then
                                .SetSteal(1, i + 2)
                            End If
                            If .GetDefender(i + 2) > 10 Then
                                .SetDefender(10, i + 2)
                            ElseIf .GetDefender(i + 2) < 1 Then
                                .SetDefender(1, i + 2)
                            End If
                            If .GetDiscipline(i + 2) > 10 Then
                                .SetDiscipline(10, i + 2)
                            ElseIf .GetDiscipline(i + 2) < 1 Then
                                .SetDiscipline(1, i + 2)
                            End If
                            If .GetFGI(i + 2) > 10 Then
                                .SetFGI(10, i + 2)
                            ElseIf .GetFGI(i + 2) < 1 Then
                                .SetFGI(1, i + 2)
                            End If
                            If .GetFGJ(i + 2) > 10 Then
                                .SetFGJ(10, i + 2)
                            ElseIf .GetFGJ(i + 2) < 1 Then
                                .SetFGJ(1, i + 2)
                            End If
                            If .GetFG3(i + 2) > 10 Then
                                .SetFG3(10, i + 2)
                            ElseIf .GetFG3(i + 2) < 1 Then
                                .SetFG3(1, i + 2)
                            End If
                            If .GetFT(i + 2) > 10 Then
                                .SetFT(10, i + 2)
                            ElseIf .GetFT(i + 2) < 1 Then
                                .SetFT(1, i + 2)
                            End If
                        Else
                            ' RealDraftDecimal bounds are ten times the RealDraft ones, matching
                            ' i2 = 10.
                            If .GetAthletic(i + 2) > 100 Then
                                .SetAthletic(100, i + 2)
                            ElseIf .GetAthletic(i + 2) < 10 Then
                                .SetAthletic(10, i + 2)
                            End If
                            If .GetBballIQ(i + 2) > 100 Then
                                .SetBballIQ(100, i + 2)
                            ElseIf .GetBballIQ(i + 2) < 10 Then
                                .SetBballIQ(10, i + 2)
                            End If
                            If .GetScoring(i + 2) > 100 Then
                                .SetScoring(100, i + 2)
                            ElseIf .GetScoring(i + 2) < 10 Then
                                .SetScoring(10, i + 2)
                            End If
                            If .GetPassing(i + 2) > 100 Then
                                .SetPassing(100, i + 2)
                            ElseIf .GetPassing(i + 2) < 10 Then
                                .SetPassing(10, i + 2)
                            End If
                            If .GetHandling(i + 2) > 100 Then
                                .SetHandling(100, i + 2)
                            ElseIf .GetHandling(i + 2) < 10 Then
                                .SetHandling(10, i + 2)
                            End If
                            If .GetOReb(i + 2) > 100 Then
                                .SetOReb(100, i + 2)
                            ElseIf .GetOReb(i + 2) < 10 Then
                                .SetOReb(10, i + 2)
                            End If
                            If .GetDReb(i + 2) > 100 Then
                                .SetDReb(100, i + 2)
                            ElseIf .GetDReb(i + 2) < 10 Then
                                .SetDReb(10, i + 2)
                            End If
                            If .GetBlock(i + 2) > 100 Then
                                .SetBlock(100, i + 2)
                            ElseIf .GetBlock(i + 2) < 10 Then
                                .SetBlock(10, i + 2)
                            End If
                            If .GetSteal(i + 2) > 100 Then
                                .SetSteal(100, i + 2)
                            ElseIf .GetSteal(i + 2) < 10 Then
                                .SetSteal(10, i + 2)
                            End If
                            If .GetDefender(i + 2) > 100 Then
                                .SetDefender(100, i + 2)
                            ElseIf .GetDefender(i + 2) < 10 Then
                                .SetDefender(10, i + 2)
                            End If
                            If .GetDiscipline(i + 2) > 100 Then
                                .SetDiscipline(100, i + 2)
                            ElseIf .GetDiscipline(i + 2) < 10 Then
                                .SetDiscipline(10, i + 2)
                            End If
                            If .GetFGI(i + 2) > 100 Then
                                .SetFGI(100, i + 2)
                            ElseIf .GetFGI(i + 2) < 10 Then
                                .SetFGI(10, i + 2)
                            End If
                            If .GetFGJ(i + 2) > 100 Then
                                .SetFGJ(100, i + 2)
                            ElseIf .GetFGJ(i + 2) < 10 Then
                                .SetFGJ(10, i + 2)
                            End If
                            If .GetFG3(i + 2) > 100 Then
                                .SetFG3(100, i + 2)
                            ElseIf .GetFG3(i + 2) < 10 Then
                                .SetFG3(10, i + 2)
                            End If
                            If .GetFT(i + 2) > 100 Then
                                .SetFT(100, i + 2)
                            ElseIf .GetFT(i + 2) < 10 Then
                                .SetFT(10, i + 2)
                            End If
                        End If

                    Next
                Else
                    ' Non-draft display: the core ratings are copied with inflation added and no
                    ' rescaling, while the shooting values still go through the same grading as
                    ' RealDraftDecimal, with a fixed multiplier of 10.
                    For i = 1 To 2
                        .SetAthletic(.GetAthletic(i) + iInflation, i + 2)
                        .SetBballIQ(.GetBballIQ(i) + iInflation, i + 2)
                        .SetDefender(.GetDefender(i) + iInflation, i + 2)
                        .SetDiscipline(.GetDiscipline(i) + iInflation, i + 2)
                        .SetHandling(.GetHandling(i) + iInflation, i + 2)
                        .SetBlock(.GetBlock(i) + iInflation, i + 2)
                        .SetDReb(.GetDReb(i) + iInflation, i + 2)
                        .SetOReb(.GetOReb(i) + iInflation, i + 2)
                        .SetPassing(.GetPassing(i) + iInflation, i + 2)
                        .SetScoring(.GetScoring(i) + iInflation, i + 2)
                        .SetSteal(.GetSteal(i) + iInflation, i + 2)
                        ' DrawFoul is graded onto the 10 to 100 scale even though the core ratings
                        ' above are not rescaled.
                        .SetDrawFoul(Int(((.GetDrawFoul(i) / (2.7)) + 1) * 10), i + 2)
                        .SetFG3(Int(.GetFG3(i) * ((100 + iInflation) / 100)), i + 2)
                        .SetFGD(Int(.GetFGD(i) * ((100 + iInflation) / 100)), i + 2)
                        .SetFGI(Int(.GetFGI(i) * ((100 + iInflation) / 100)), i + 2)
                        .SetFGJ(Int(.GetFGJ(i) * ((100 + iInflation) / 100)), i + 2)
                        .SetFT(Int(.GetFT(i) * ((100 + iInflation) / 100)), i + 2)

                        ' Same FGI rebuild from preferences as in the real-draft branch, before
                        ' the times-10 grading below.
                        If .GetScoring(i) >= 30 Then
                            .SetFGI(Int((.PrefDunk + .PrefPost + (.PrefDrive / 2)) * .GetScoring(i) / 100 + (.PrefPost * (.GetFGI(i) - 45) / 100) + (.GetScoring(i) / 10)), i + 2)
                        Else
                            .SetFGI(Int(((.PrefDunk + .PrefPost + (.PrefDrive / 2)) * (30) / 100) + (.PrefPost * (.GetFGI(i) - 45) / 100) + 3), i + 2)
                        End If

                        ' Example: a rebuilt FGI of 45 becomes Int(45 / 6 * 10) = 75.
                        .SetFGI(Int((.GetFGI(i + 2) / 6) * 10), i + 2)
                        .SetFT(Int(((.GetFT(i + 2) - 40) / (5.5)) * 10), i + 2)
                        .SetFG3(Int((.GetFG3(i + 2) / 5) * 10), i + 2)
                        .SetFGJ(Int(((.GetFGJ(i + 2) - 20) / (3.5)) * 10), i + 2)

                        ' Everything except DrawFoul and FGD is clamped to 10 to 100, so a true 98
                        ' with an inflation of +5 is stored as 100.
                        If .GetAthletic(i + 2) > 100 Then
                            .SetAthletic(100, i + 2)
                        ElseIf .GetAthletic(i + 2) < 10 Then
                            .SetAthletic(10, i + 2)
                        End If
                        If .GetBballIQ(i + 2) > 100 Then
                            .SetBballIQ(100, i + 2)
                        ElseIf .GetBballIQ(i + 2) < 10 Then
                            .SetBballIQ(10, i + 2)
                        End If
                        If .GetScoring(i + 2) > 100 Then
                            .SetScoring(100, i + 2)
                        ElseIf .GetScoring(i + 2) < 10 Then
                            .SetScoring(10, i + 2)
                        End If
                        If .GetPassing(i + 2) > 100 Then
                            .SetPassing(100, i + 2)
                        ElseIf .GetPassing(i + 2) < 10 Then
                            .SetPassing(10, i + 2)
                        End If
                        If .GetHandling(i + 2) > 100 Then
                            .SetHandling(100, i + 2)
                        ElseIf .GetHandling(i + 2) < 10 Then
                            .SetHandling(10, i + 2)
                        End If
                        If .GetOReb(i + 2) > 100 Then
                            .SetOReb(100, i + 2)
                        ElseIf .GetOReb(i + 2) < 10 Then
                            .SetOReb(10, i + 2)
                        End If
                        If .GetDReb(i + 2) > 100 Then
                            .SetDReb(100, i + 2)
                        ElseIf .GetDReb(i + 2) < 10 Then
                            .SetDReb(10, i + 2)
                        End If
                        If .GetBlock(i + 2) > 100 Then
                            .SetBlock(100, i + 2)
                        ElseIf .GetBlock(i + 2) < 10 Then
                            .SetBlock(10, i + 2)
                        End If
                        If .GetSteal(i + 2) > 100 Then
                            .SetSteal(100, i + 2)
                        ElseIf .GetSteal(i + 2) < 10 Then
                            .SetSteal(10, i + 2)
                        End If
                        If .GetDefender(i + 2) > 100 Then
                            .SetDefender(100, i + 2)
                        ElseIf .GetDefender(i + 2) < 10 Then
                            .SetDefender(10, i + 2)
                        End If
                        If .GetDiscipline(i + 2) > 100 Then
                            .SetDiscipline(100, i + 2)
                        ElseIf .GetDiscipline(i + 2) < 10 Then
                            .SetDiscipline(10, i + 2)
                        End If
                        If .GetFGI(i + 2) > 100 Then
                            .SetFGI(100, i + 2)
                        ElseIf .GetFGI(i + 2) < 10 Then
                            .SetFGI(10, i + 2)
                        End If
                        If .GetFGJ(i + 2) > 100 Then
                            .SetFGJ(100, i + 2)
                        ElseIf .GetFGJ(i + 2) < 10 Then
                            .SetFGJ(10, i + 2)
                        End If
                        If .GetFG3(i + 2) > 100 Then
                            .SetFG3(100, i + 2)
                        ElseIf .GetFG3(i + 2) < 10 Then
                            .SetFG3(10, i + 2)
                        End If
                        If .GetFT(i + 2) > 100 Then
                            .SetFT(100, i + 2)
                        ElseIf .GetFT(i + 2) < 10 Then
                            .SetFT(10, i + 2)
                        End If
                    Next
                End If

                ' A scouting report is kept only for human head coaches, in the database found by
                ' that coach's CoachID in g_ownerDB.
                If hasHumanCoach = True Then
                    ' PlayerID comes from the player object and is joined into the SQL text
                    ' directly; the insert below uses parameters.
                    sQuery = "SELECT * FROM Scouted WHERE PlayerID = " & .PlayerID
                    ' A report is written only once per player: if any Scouted row already exists
                    ' for this PlayerID, nothing is inserted, even after the scouted values
                    ' change.
                    If CType(g_ownerDB(CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).CoachID).loadDataListSQL(sQuery), List(Of Dictionary(Of String, Object))).Count = 0 Then
                        ' GetQuotes receives the scouted current credits just computed, and the
                        ' insert then reads sStrengths and sWeaknesses for the report text.
                        GetQuotes(.PlayerID, .GetScoutedPotential(1))
                        cParams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                        ' The report is keyed by PlayerID alone, so one row per player and owner
                        ' database is the rule that the count check above enforces.
                        cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(iPlayer).PlayerID})
                        cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Strengths", .value = sStrengths})
                        cParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Weaknesses", .value = sWeaknesses})
                        sQuery = "INSERT INTO Scouted (PlayerID, Strengths, Weaknesses) VALUES (@PlayerID, @Strengths, @Weaknesses)"
                        g_ownerDB(CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).CoachID).preparedInsert(sQuery, cParams, Nothing)
                    End If
                End If

            End With
        End If

        ' Runs for every call, including multiplayer leagues where the scouting pass is skipped:
        ' the head coach gains 1 scout point.
        CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).ScoutPoints = CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(1)).ScoutPoints + 1
        ' The assigned coach slot from GetAssignedCoach(2) is turned into a coach ID through
        ' GetCoachID, and that coach gains 2 scout points, so two points go to the head coach when
        ' the assigned slot is 1.
        CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(TeamList.Item(iRatingTeam).GetAssignedCoach(2))).ScoutPoints = CoachList.Item(TeamList.Item(iRatingTeam).GetCoachID(TeamList.Item(iRatingTeam).GetAssignedCoach(2))).ScoutPoints + 2
    End Sub

    ''' <summary>
    ''' Sets iRandom2 to the error in one coach's reading of a rookie, from the coach's scouting
    ''' iScouting and a roll iRandom of 1 to 100. RateIndivPlayer uses it for its rookies and
    ''' RateRecruit for recruits. Below a scouting of 0 no band applies and iRandom2 is left as it was.
    ''' </summary>
    Private Sub RookieError(ByVal iScouting As Integer, ByVal iRandom As Integer, ByRef iRandom2 As Integer)
        ' Higher scouting narrows both tails. At 80 or more, rolls 11 to 90 give no error, so 80
        ' of 100 rolls are exact; roll 7 gives -7, and roll 95 gives 5.
        If iScouting >= 80 Then
            If iRandom > 10 And iRandom <= 90 Then
                iRandom2 = 0
            ElseIf iRandom <= 10 Then
                iRandom2 = -iRandom
            Else
                ' The positive tail maps 91 to 100 onto 9 down to 0, so roll 100 is exact and the
                ' largest overestimate is one point smaller than the largest underestimate.
                iRandom2 = 100 - iRandom
            End If
        ElseIf iScouting >= 60 Then
            If iRandom > 12 And iRandom <= 87 Then
                iRandom2 = 0
            ElseIf iRandom <= 12 Then
                iRandom2 = -iRandom
            Else
                iRandom2 = 100 - iRandom
            End If
        ElseIf iScouting >= 40 Then
            ' Scouting 40 to 59: 65 rolls are exact, with errors down to -17 on the low tail and
            ' up to 17 on the high tail.
            If iRandom > 17 And iRandom <= 82 Then
                iRandom2 = 0
            ElseIf iRandom <= 17 Then
                iRandom2 = -iRandom
            Else
                iRandom2 = 100 - iRandom
            End If
        ElseIf iScouting >= 20 Then
            If iRandom > 20 And iRandom <= 80 Then
                iRandom2 = 0
            ElseIf iRandom <= 20 Then
                iRandom2 = -iRandom
            Else
                iRandom2 = 100 - iRandom
            End If
        ElseIf iScouting >= 0 Then
            ' Scouting 0 to 19 is exact on only 50 rolls, from 26 to 75; errors reach -25 on the
            ' low tail and 24 on the high tail.
            If iRandom > 25 And iRandom <= 75 Then
                iRandom2 = 0
            ElseIf iRandom <= 25 Then
                iRandom2 = -iRandom
            Else
                iRandom2 = 100 - iRandom
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the potential credits of objRated (a clsPlayer or a clsRecruit) as one reading sees
    ''' them: its slot 2 ratings, each raised by iInflation, go through the per-skill credit formulas
    ''' below, the sum is scaled by 82, and 200 is added when the inflated defender rating is 85 or
    ''' more. The callers take 390 off the result.
    ''' </summary>
    Private Function PotentialCredits(ByVal objRated As Object, ByVal iInflation As Integer) As Double
        Dim dblcredits As Double

        ' objRated is typed Object, so these Get calls are resolved at run time; any object passed
        ' must provide GetScoring, GetPassing, GetOReb, GetDReb, GetBlock, GetSteal and
        ' GetDefender taking a slot number.
        With objRated
            dblcredits = 0
            ' Slot 2 holds the potential ratings. Each skill uses the same piecewise curve as the
            ' current-credit block in RateIndivPlayer, worth 1.0 at a rating of 30 and 0 below 10.
            ' For example, a passing of 60 with an inflation of -5 gives (55 - 29) * 0.1429 +
            ' 0.8571 = 4.57.
            If (.GetScoring(2) + iInflation) >= 30 Then
                dblcredits = dblcredits + ((.GetScoring(2) + iInflation - 29) * 0.4143) + 0.5857
            ElseIf (.GetScoring(2) + iInflation) >= 10 Then
                dblcredits = dblcredits + ((.GetScoring(2) + iInflation - 10) * 0.053)
            End If

            If (.GetPassing(2) + iInflation) >= 30 Then
                dblcredits = dblcredits + ((.GetPassing(2) + iInflation - 29) * 0.1429) + 0.8571
            ElseIf (.GetPassing(2) + iInflation) >= 10 Then
                dblcredits = dblcredits + ((.GetPassing(2) + iInflation - 10) * 0.053)
            End If

            If (.GetOReb(2) + iInflation) >= 30 Then
                dblcredits = dblcredits + ((.GetOReb(2) + iInflation - 29) * 0.05) + 0.95
            ElseIf (.GetOReb(2) + iInflation) >= 10 Then
                dblcredits = dblcredits + ((.GetOReb(2) + iInflation - 10) * 0.053)
            End If

            If (.GetDReb(2) + iInflation) >= 30 Then
                dblcredits = dblcredits + ((.GetDReb(2) + iInflation - 29) * 0.1429) + 0.8571
            ElseIf (.GetDReb(2) + iInflation) >= 10 Then
                dblcredits = dblcredits + ((.GetDReb(2) + iInflation - 10) * 0.053)
            End If

            ' Block and steal have the flattest slopes above 30, at 0.0357 and 0.0214 per point,
            ' so high values in these skills add little beyond their base 1.0.
            If (.GetBlock(2) + iInflation) >= 30 Then
                dblcredits = dblcredits + ((.GetBlock(2) + iInflation - 29) * 0.0357) + 0.9643
            ElseIf (.GetBlock(2) + iInflation) >= 10 Then
                dblcredits = dblcredits + ((.GetBlock(2) + iInflation - 10) * 0.053)
            End If

            If (.GetSteal(2) + iInflation) >= 30 Then
                dblcredits = dblcredits + ((.GetSteal(2) + iInflation - 29) * 0.0214) + 0.9786
            ElseIf (.GetSteal(2) + iInflation) >= 10 Then
                dblcredits = dblcredits + ((.GetSteal(2) + iInflation - 10) * 0.053)
            End If

            ' Scaling by 82 comes before the defender bonus, so the bonus stays a flat 200 and is
            ' not multiplied.
            dblcredits = dblcredits * 82

            If (.GetDefender(2) + iInflation) >= 85 Then
                dblcredits = dblcredits + 200
            End If
        End With
        ' The raw value is returned with no rounding; callers apply Int after subtracting 390.
        PotentialCredits = dblcredits
    End Function
End Module
