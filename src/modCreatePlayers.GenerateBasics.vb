' Generates a new player's randomized starting profile on the module-level oPlayer, driven by the
' tier string in the module-level sType and by the player's Position. Personality traits come from
' weighted rolls. Defense, basketball IQ and scoring are then derived from the tier, work ethic
' and position. A credit budget is worked out from the tier, reduced for strong scoring and
' defense, and left in the module-level lCreditsAvail and dPointsAvail. Work ethic must be set
' before defense, and scoring and defense must be set before the budget is computed, because later
' steps read those values back.
Partial Module modCreatePlayers

    ''' <summary>
    ''' Takes no arguments, so sType and oPlayer.Position must be set before the call. Tier strings
    ''' are compared exactly, so a value matching none of the listed tiers falls through to each
    ''' chain's Else branch, or to no case at all in the scoring Select blocks.
    ''' </summary>
    Private Sub GenerateBasics()
        ' iHSC2 holds one position offset for basketball IQ and a different one for scoring. As a
        ' local Integer it starts at 0, so a Position outside 1 to 5 leaves the IQ offset at 0.
        Dim iHighSchoolContribution, iHSC2 As Integer
        Dim iValue, iHighSchool, i As Integer
        With oPlayer
            .Declaring = False
            .HasTransferred = False

            'Set consistency
            iValue = ModGlobals.RandomRange(1, 100)
            ' Rnd() is in [0,1), so Int(Rnd()*20+1) gives 1..20 and the +80 band gives 80..99. A
            ' roll of 1-2 gives 1..20, 3-5 gives 21..40, 6-18 gives 41..60, 19-85 gives 61..80,
            ' and anything higher gives 80..99.
            If iValue <= 2 Then
                .Consistency = Int(Rnd() * 20 + 1)
            ElseIf iValue <= 5 Then
                .Consistency = Int(Rnd() * 20 + 21)
            ElseIf iValue <= 18 Then
                .Consistency = Int(Rnd() * 20 + 41)
            ElseIf iValue <= 85 Then
                .Consistency = Int(Rnd() * 20 + 61)
            Else
                .Consistency = Int(Rnd() * 20 + 80)
            End If

            'Set personality
            iValue = ModGlobals.RandomRange(1, 100)
            ' Personality uses six bands. A roll of 1 gives 1..10, 2-5 gives 11..20, 6-20 gives
            ' 21..40, 21-70 gives 41..60, 71-90 gives 61..80, and higher gives 80..99.
            If iValue = 1 Then
                .Personality = Int(Rnd() * 10 + 1)
            ElseIf iValue <= 5 Then
                .Personality = Int(Rnd() * 10 + 11)
            ElseIf iValue <= 20 Then
                .Personality = Int(Rnd() * 20 + 21)
            ElseIf iValue <= 70 Then
                .Personality = Int(Rnd() * 20 + 41)
            ElseIf iValue <= 90 Then
                .Personality = Int(Rnd() * 20 + 61)
            Else
                .Personality = Int(Rnd() * 20 + 80)
            End If

            'Set durability
            iValue = ModGlobals.RandomRange(1, 100)
            ' A roll of 1 gives 1..20, 2-5 gives 21..40, 6-20 gives 41..60, 21-70 gives 61..80,
            ' and higher gives 80..99. Unlike consistency, there is no band above 70 that stays in
            ' the 61..80 range.
            If iValue <= 1 Then
                .Durability = Int(Rnd() * 20 + 1)
            ElseIf iValue <= 5 Then
                .Durability = Int(Rnd() * 20 + 21)
            ElseIf iValue <= 20 Then
                .Durability = Int(Rnd() * 20 + 41)
            ElseIf iValue <= 70 Then
                .Durability = Int(Rnd() * 20 + 61)
            Else
                .Durability = Int(Rnd() * 20 + 80)
            End If

            'Set work ethic
            iValue = ModGlobals.RandomRange(1, 100)
            ' Work ethic must be set here, before the defense block below, which picks its base
            ' value from .WorkEthic. A roll of 6-20 gives 21..40, 21-60 gives 41..60, 61-95 gives
            ' 61..80, and higher gives 80..99.
            If iValue <= 5 Then
                .WorkEthic = Int(Rnd() * 20 + 1)
            ElseIf iValue <= 20 Then
                .WorkEthic = Int(Rnd() * 20 + 21)
            ElseIf iValue <= 60 Then
                .WorkEthic = Int(Rnd() * 20 + 41)
            ElseIf iValue <= 95 Then
                .WorkEthic = Int(Rnd() * 20 + 61)
            Else
                .WorkEthic = Int(Rnd() * 20 + 80)
            End If

            ' Playing time depends only on tier. 4 to 5 star gives 71..90, 3 to 3.5 star gives
            ' 41..70, 2 to 2.5 star gives 21..40, and every other tier string gives 1..40.
            If sType = "4star" Or sType = "4.5star" Or sType = "5star" Then
                .PlayingTime = Int(Rnd() * 20 + 71)
            ElseIf sType = "3star" Or sType = "3.5star" Then
                .PlayingTime = Int(Rnd() * 30 + 41)
            ElseIf sType = "2star" Or sType = "2.5star" Then
                .PlayingTime = Int(Rnd() * 20 + 21)
            Else
                .PlayingTime = Int(Rnd() * 40 + 1)
            End If

            'Set popularity
            iValue = ModGlobals.RandomRange(1, 100)
            ' The first two bands are checked before the tier, so a player of any tier has a
            ' chance of low popularity. A roll of 1 draws from 0..30 and a roll of 2-10 from
            ' 20..40; only higher rolls use the tier ranges.
            If iValue = 1 Then
                .Popularity = ModGlobals.RandomRange(0, 30)
            ElseIf iValue <= 10 Then
                .Popularity = ModGlobals.RandomRange(20, 40)
            ElseIf sType = "4star" Or sType = "4.5star" Or sType = "5star" Then
                .Popularity = ModGlobals.RandomRange(70, 95)
            ElseIf sType = "3star" Or sType = "3.5star" Then
                .Popularity = ModGlobals.RandomRange(60, 80)
            ElseIf sType = "2star" Or sType = "2.5star" Then
                .Popularity = ModGlobals.RandomRange(50, 70)
            Else
                .Popularity = ModGlobals.RandomRange(40, 60)
            End If

            'Set default value as defense, either high or low
            iValue = Int(Rnd() * 10) + 1
            ' iValue is a single 1..10 roll shared by every branch. Testing <= 4 succeeds on 4 of
            ' its 10 values and <= 2 on 2, which picks the higher of two base values within a
            ' work-ethic band.
            If sType = "5star" Or sType = "4.5star" Or sType = "4star" Or sType = "3.5star" Or sType = "3star" Then
                ' For example, a 4 star player with work ethic 85 and iValue 3 gets base 85, so
                ' the defender rating below lands in 85..94.
                If .WorkEthic >= 80 Then
                    If iValue <= 4 Then
                        iHighSchoolContribution = 85
                    Else
                        iHighSchoolContribution = 75
                    End If
                ElseIf .WorkEthic >= 65 Then
                    If iValue <= 4 Then
                        iHighSchoolContribution = 75
                    Else
                        iHighSchoolContribution = 70
                    End If
                ElseIf .WorkEthic >= 50 Then
                    If iValue <= 2 Then
                        iHighSchoolContribution = 70
                    Else
                        iHighSchoolContribution = 65
                    End If
                ElseIf .WorkEthic >= 40 Then
                    iHighSchoolContribution = 60
                ElseIf .WorkEthic >= 20 Then
                    iHighSchoolContribution = 55
                Else
                    iHighSchoolContribution = 45
                End If
            ElseIf sType = "2.5star" Or sType = "2star" Then
                If .WorkEthic >= 80 Then
                    If iValue <= 4 Then
                        iHighSchoolContribution = 75
                    Else
                        iHighSchoolContribution = 70
                    End If
                ElseIf .WorkEthic >= 65 Then
                    If iValue <= 4 Then
                        iHighSchoolContribution = 70
                    Else
                        iHighSchoolContribution = 65
                    End If
                ElseIf .WorkEthic >= 50 Then
                    If iValue <= 2 Then
                        iHighSchoolContribution = 65
                    Else
                        iHighSchoolContribution = 60
                    End If
                ElseIf .WorkEthic >= 40 Then
                    iHighSchoolContribution = 55
                ElseIf .WorkEthic >= 20 Then
                    iHighSchoolContribution = 50
                Else
                    iHighSchoolContribution = 40
                End If
            ElseIf sType = "1.5star" Or sType = "1star" Then
                If .WorkEthic >= 80 Then
                    If iValue <= 4 Then
                        iHighSchoolContribution = 65
                    Else
                        iHighSchoolContribution = 60
                    End If
                ElseIf .WorkEthic >= 65 Then
                    If iValue <= 4 Then
                        iHighSchoolContribution = 60
                    Else
                        iHighSchoolContribution = 55
                    End If
                ElseIf .WorkEthic >= 50 Then
                    If iValue <= 2 Then
                        iHighSchoolContribution = 55
                    Else
                        iHighSchoolContribution = 50
                    End If
                ElseIf .WorkEthic >= 40 Then
                    iHighSchoolContribution = 45
                ElseIf .WorkEthic >= 20 Then
                    iHighSchoolContribution = 40
                Else
                    iHighSchoolContribution = 30
                End If
            ElseIf sType = "0star" Then
                ' The 0 star tier has no bands below 50: any work ethic under 50 gives base 20.
                ' Its 80-plus band uses the 2-in-10 test rather than the 4-in-10 test.
                If .WorkEthic >= 80 Then
                    If iValue <= 2 Then
                        iHighSchoolContribution = 40
                    Else
                        iHighSchoolContribution = 35
                    End If
                ElseIf .WorkEthic >= 65 Then
                    If iValue <= 4 Then
                        iHighSchoolContribution = 35
                    Else
                        iHighSchoolContribution = 30
                    End If
                ElseIf .WorkEthic >= 50 Then
                    If iValue <= 2 Then
                        iHighSchoolContribution = 30
                    Else
                        iHighSchoolContribution = 25
                    End If
                Else
                    iHighSchoolContribution = 20
                End If
            Else
                ' The Else branch takes sub0star and any unrecognised tier string. Here work ethic
                ' of 60 or more gives base 25 or 30, and anything lower gives 20.
                If .WorkEthic >= 60 Then
                    If iValue <= 2 Then
                        iHighSchoolContribution = 30
                    Else
                        iHighSchoolContribution = 25
                    End If
                Else
                    iHighSchoolContribution = 20
                End If
            End If
            ' Int(Rnd()*10 + base) adds 0..9 to the base. Index 2 is the same one read back by
            ' GetDefender(2) when the credit budget is reduced.
            .SetDefender(Int(Rnd() * 10 + iHighSchoolContribution), 2)

            ' Position gives an offset subtracted from basketball IQ: 0, 4, 4, 6 and 10 for
            ' positions 1 to 5.
            If .Position = 1 Then
                iHSC2 = 0
            ElseIf .Position = 2 Then
                iHSC2 = 4
            ElseIf .Position = 3 Then
                iHSC2 = 4
            ElseIf .Position = 4 Then
                iHSC2 = 6
            ElseIf .Position = 5 Then
                iHSC2 = 10
            End If

            'Set BBall IQ
            iHighSchool = ModGlobals.RandomRange(1, 100)


            ' A roll of 5 or less gives the wide 40..99 range; otherwise the range is 55..79, both
            ' before the offset. For example, position 5 in the common case gets 45..69.
            If iHighSchool <= 5 Then
                .SetBballIQ(Int(Rnd() * 60) + 40 - iHSC2, 2)
            Else
                .SetBballIQ(Int(Rnd() * 25) + 55 - iHSC2, 2)
            End If

            'Set scoring variables
            lCreditsAvail = 0
            ' Both budget variables are reset so that an sType matching no Case below leaves the
            ' budget at 0, rather than keeping a value from a previous player.
            dPointsAvail = 0
            ' iHSC2 is reassigned as a scoring offset. Because it is subtracted, position 2's -3
            ' raises scoring by 3, while position 5's 8 lowers it by 8.
            If .Position = 1 Then
                iHSC2 = 4
            ElseIf .Position = 2 Then
                iHSC2 = -3
            ElseIf .Position = 5 Then
                iHSC2 = 8
            Else
                iHSC2 = 0
            End If

            iValue = ModGlobals.RandomRange(1, 100)
            ' The roll picks the scoring band: 90 and above is the high band, 6-89 the middle
            ' band, and 5 or less the low band. In the middle band, 1star, 0star and sub0star get
            ' slightly narrower credit ranges; otherwise the credit ranges are the same in all
            ' bands.
            If iValue >= 90 Then
                ' The 1star, 0star and sub0star cases ignore the position offset. If sType matches
                ' no case, SetScoring is not called here, so GetScoring(2) below reads whatever
                ' scoring value the player already holds.
                Select Case sType
                    Case "5star"
                        .SetScoring(Int(Rnd() * 20 + 80 - iHSC2), 2)
                        ' The 5 star credit roll succeeds 16 times in 100, giving 2340..3599;
                        ' otherwise the range is 2340..2999. The same split is repeated in all
                        ' three bands.
                        If ModGlobals.RandomRange(1, 100) <= 16 Then
                            lCreditsAvail = Int(Rnd() * 1260 + 2340)
                        Else
                            lCreditsAvail = Int(Rnd() * 660 + 2340)
                        End If

                    Case "4.5star"
                        .SetScoring(Int(Rnd() * 13 + 75 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 199 + 2140)

                    Case "4star"
                        .SetScoring(Int(Rnd() * 10 + 70 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 189 + 1950)

                    Case "3.5star"
                        .SetScoring(Int(Rnd() * 10 + 65 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1600)

                    Case "3star"
                        .SetScoring(Int(Rnd() * 10 + 60 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1250)

                    Case "2.5star"
                        .SetScoring(Int(Rnd() * 10 + 50 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 319 + 930)

                    Case "2star"
                        .SetScoring(Int(Rnd() * 5 + 45 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 299 + 630)

                    Case "1.5star"
                        .SetScoring(Int(Rnd() * 7 + 40 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 259 + 370)

                    Case "1star"
                        .SetScoring(Int(Rnd() * 5 + 30), 2)
                        lCreditsAvail = Int(Rnd() * 149 + 100)

                    Case "0star"
                        .SetScoring(Int(Rnd() * 10 + 10), 2)
                        lCreditsAvail = Int(Rnd() * 119 + 75)

                    Case "sub0star"
                        .SetScoring(Int(Rnd() * 10 + 10), 2)
                        lCreditsAvail = Int(Rnd() * 89 + 50)
                End Select
            ElseIf iValue > 5 Then
                ' The middle band applies to rolls of 6 through 89. Its scoring ranges are mostly
                ' narrower and slightly lower than those of the high band.
                Select Case sType
                    Case "5star"
                        .SetScoring(Int(Rnd() * 20 + 75 - iHSC2), 2)
                        If ModGlobals.RandomRange(1, 100) <= 16 Then
                            lCreditsAvail = Int(Rnd() * 1260 + 2340)
                        Else
                            lCreditsAvail = Int(Rnd() * 660 + 2340)
                        End If

                    Case "4.5star"
                        .SetScoring(Int(Rnd() * 8 + 77 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 199 + 2140)

                    Case "4star"
                        .SetScoring(Int(Rnd() * 5 + 68 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 189 + 1950)

                    Case "3.5star"
                        .SetScoring(Int(Rnd() * 10 + 60 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1600)

                    Case "3star"
                        .SetScoring(Int(Rnd() * 8 + 55 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1250)

                    Case "2.5star"
                        .SetScoring(Int(Rnd() * 10 + 48 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 319 + 930)

                    Case "2star"
                        .SetScoring(Int(Rnd() * 5 + 42 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 299 + 630)

                    Case "1.5star"
                        .SetScoring(Int(Rnd() * 5 + 40 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 259 + 370)

                    Case "1star"
                        .SetScoring(Int(Rnd() * 12 + 20), 2)
                        lCreditsAvail = Int(Rnd() * 129 + 100)

                    Case "0star"
                        .SetScoring(Int(Rnd() * 10 + 10), 2)
                        lCreditsAvail = Int(Rnd() * 99 + 75)

                    Case "sub0star"
                        .SetScoring(Int(Rnd() * 10 + 10), 2)
                        lCreditsAvail = Int(Rnd() * 69 + 50)
                End Select
            Else
                ' Rolls of 5 or less use the low band, which has the lowest scoring floors. For
                ' example, 2.5 star gets 30..44 here before the offset.
                Select Case sType
                    Case "5star"
                        .SetScoring(Int(Rnd() * 20 + 65 - iHSC2), 2)
                        If ModGlobals.RandomRange(1, 100) <= 16 Then
                            lCreditsAvail = Int(Rnd() * 1260 + 2340)
                        Else
                            lCreditsAvail = Int(Rnd() * 660 + 2340)
                        End If

                    Case "4.5star"
                        .SetScoring(Int(Rnd() * 15 + 65 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 199 + 2140)

                    Case "4star"
                        .SetScoring(Int(Rnd() * 10 + 63 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 189 + 1950)

                    Case "3.5star"
                        .SetScoring(Int(Rnd() * 10 + 55 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1600)

                    Case "3star"
                        .SetScoring(Int(Rnd() * 10 + 50 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1250)

                    Case "2.5star"
                        .SetScoring(Int(Rnd() * 15 + 30 - iHSC2), 2)
                        lCreditsAvail = Int(Rnd() * 319 + 930)

                    Case "2star"
                        ' In the low band, 2star and 1.5star also ignore the position offset.
                        .SetScoring(Int(Rnd() * 10 + 30), 2)
                        lCreditsAvail = Int(Rnd() * 299 + 630)

                    Case "1.5star"
                        .SetScoring(Int(Rnd() * 8 + 30), 2)
                        lCreditsAvail = Int(Rnd() * 259 + 370)

                    Case "1star"
                        .SetScoring(Int(Rnd() * 5 + 30), 2)
                        lCreditsAvail = Int(Rnd() * 149 + 100)

                    Case "0star"
                        .SetScoring(Int(Rnd() * 10 + 10), 2)
                        lCreditsAvail = Int(Rnd() * 119 + 75)

                    Case "sub0star"
                        .SetScoring(Int(Rnd() * 10 + 10), 2)
                        lCreditsAvail = Int(Rnd() * 89 + 50)
                End Select
            End If

            ' Dividing by 0.8 scales the budget up by a quarter before truncation. For example,
            ' 2000 becomes 2500.
            lCreditsAvail = Int(lCreditsAvail / 0.8)

            ' Centers lose budget. Above 3000 they lose a flat 200 (3100 becomes 2900); otherwise
            ' the budget is cut to 93% and truncated (2400 becomes 2232).
            If .Position = 5 Then
                If lCreditsAvail > 3000 Then
                    lCreditsAvail = lCreditsAvail - 200
                Else
                    lCreditsAvail = Int(lCreditsAvail * 0.93)
                End If
            End If

            ' Scoring above 30 is charged linearly, at 2460 for the 70 points from 30 to 100. For
            ' example, scoring 72 costs Int(42/70*2460) = 1476. The division is floating-point, so
            ' the fraction is kept until Int.
            If .GetScoring(2) >= 30 Then
                lCreditsAvail = lCreditsAvail - Int((.GetScoring(2) - 30) / 70 * 2460)
            Else
                lCreditsAvail = lCreditsAvail - 0
            End If


            ' Defense of 85 or more costs 200 plus 15 per point above 85. For example, 90 costs
            ' 275, and the largest possible base gives 94, which costs 335.
            If .GetDefender(2) >= 85 Then
                lCreditsAvail = lCreditsAvail - (200 + (((.GetDefender(2) - 85))) * 15)
            End If

            ' Points are credits divided by 82, kept as a fraction. For example, 2460 credits
            ' gives 30 points.
            dPointsAvail = lCreditsAvail / 82

            ' Offense and defense awareness are zeroed at indices 1 through 10, so no value from
            ' earlier use of oPlayer carries over.
            For i = 1 To 10
                .SetOffenseAware(0, i)
                .SetDefenseAware(0, i)
            Next i
        End With
    End Sub

End Module
