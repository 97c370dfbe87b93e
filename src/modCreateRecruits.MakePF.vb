' Fills a clsRecruit with random ratings: shot-type preferences, shooting values, rebounding,
' block, steal and passing, ball handling, foul drawing, discipline and athleticism. Most values
' come from a tiered roll: a 1-to-100 (or 1-to-1000) number picks a band, then a second roll picks
' a value inside it, so the band widths set the odds. The post, jumper and perimeter preferences
' are scaled to sum to 100 before the three-point value is chosen, because that choice reads the
' scaled perimeter value. Rebounding, block, steal and passing depend on the module-level
' dPointsAvail and sType, which must be set before the call.
Partial Module modCreateRecruits

    Private Sub MakePF(ByVal oPlayer As clsRecruit)
        Dim lTemp As Integer
        ' Running sum of the raw post, jumper and perimeter preferences, used as the divisor when
        ' they become percentages; the smallest raw post and jumper values (1 and 10) keep it
        ' above zero.
        Dim lTotRating As Integer
        ' Slots 1 to 5 hold raw weights, then percentage shares, for offensive rebound, defensive
        ' rebound, block, steal and passing; slot 6 holds their sum and slot 0 is unused.
        Dim dAtt(6) As Integer
        Dim o As Integer
        Dim lPtsAloc As Integer

        With oPlayer
            lTotRating = 0
            lTemp = CInt(Int(Rnd() * 100) + 1)
            ' Every draw of the form Int(Rnd()*n)+k gives a whole number from k to k+n-1, so a
            ' player 74 or shorter gets a dunk preference of 0 and a taller one gets 32 to 61.
            If .Height <= 74 Then
                .PrefDunk = 0
            Else
                .PrefDunk = CInt(Int(Rnd() * 30) + 32)
            End If

            'Preferences for shot distribution
            lTemp = CInt(Int(Rnd() * 100) + 1)
            ' PrefDrive is rolled on its own and is not part of the scaling below; for example, a
            ' roll of 40 lands in the 31-to-59 band and gives 31 to 40.
            If lTemp <= 2 Then
                .PrefDrive = CInt(Int(Rnd() * 10) + 0)
            ElseIf lTemp <= 7 Then
                .PrefDrive = CInt(Int(Rnd() * 10) + 11)
            ElseIf lTemp <= 31 Then
                .PrefDrive = CInt(Int(Rnd() * 10) + 21)
            ElseIf lTemp <= 59 Then
                .PrefDrive = CInt(Int(Rnd() * 10) + 31)
            ElseIf lTemp <= 75 Then
                .PrefDrive = CInt(Int(Rnd() * 10) + 41)
            Else
                .PrefDrive = CInt(Int(Rnd() * 10) + 51)
            End If

            lTemp = CInt(Int(Rnd() * 100) + 1)
            ' Each band's chance is the gap between thresholds: 5% for 1 to 9, 5% for 10 to 14,
            ' 15% for 15 to 20, and so on up to 5% for 71 to 80.
            If lTemp <= 5 Then
                .PrefPost = CInt(Int(Rnd() * 9) + 1)
            ElseIf lTemp <= 10 Then
                .PrefPost = CInt(Int(Rnd() * 5) + 10)
            ElseIf lTemp <= 25 Then
                .PrefPost = CInt(Int(Rnd() * 6) + 15)
            ElseIf lTemp <= 35 Then
                .PrefPost = CInt(Int(Rnd() * 5) + 21)
            ElseIf lTemp <= 50 Then
                .PrefPost = CInt(Int(Rnd() * 4) + 26)
            ElseIf lTemp <= 65 Then
                .PrefPost = CInt(Int(Rnd() * 6) + 30)
            ElseIf lTemp <= 75 Then
                .PrefPost = CInt(Int(Rnd() * 5) + 36)
            ElseIf lTemp <= 85 Then
                .PrefPost = CInt(Int(Rnd() * 10) + 41)
            ElseIf lTemp <= 90 Then
                .PrefPost = CInt(Int(Rnd() * 10) + 51)
            ElseIf lTemp <= 95 Then
                .PrefPost = CInt(Int(Rnd() * 10) + 61)
            Else
                .PrefPost = CInt(Int(Rnd() * 10) + 71)
            End If
            lTotRating = lTotRating + .PrefPost

            lTemp = CInt(Int(Rnd() * 100) + 1)
            If lTemp <= 10 Then
                .PrefJumper = CInt(Int(Rnd() * 11) + 10)
            ElseIf lTemp <= 20 Then
                .PrefJumper = CInt(Int(Rnd() * 10) + 21)
            ElseIf lTemp <= 30 Then
                .PrefJumper = CInt(Int(Rnd() * 10) + 31)
            ElseIf lTemp <= 50 Then
                .PrefJumper = CInt(Int(Rnd() * 10) + 41)
            ElseIf lTemp <= 62 Then
                .PrefJumper = CInt(Int(Rnd() * 3) + 51)
            ElseIf lTemp <= 73 Then
                .PrefJumper = CInt(Int(Rnd() * 3) + 54)
            ElseIf lTemp <= 84 Then
                .PrefJumper = CInt(Int(Rnd() * 6) + 57)
            ElseIf lTemp <= 95 Then
                .PrefJumper = CInt(Int(Rnd() * 8) + 63)
            Else
                .PrefJumper = CInt(Int(Rnd() * 11) + 70)
            End If
            lTotRating = lTotRating + .PrefJumper

            lTemp = CInt(Int(Rnd() * 100) + 1)
            ' A raw 0 here (10% of rolls) always leaves the scaled perimeter at 0 and sends the
            ' three-point roll to its lowest branch.
            If lTemp <= 10 Then
                .PrefPerim = 0
            ElseIf lTemp <= 25 Then
                .PrefPerim = CInt(Int(Rnd() * 9) + 1)
            ElseIf lTemp <= 40 Then
                .PrefPerim = CInt(Int(Rnd() * 10) + 10)
            ElseIf lTemp <= 70 Then
                .PrefPerim = CInt(Int(Rnd() * 10) + 20)
            ElseIf lTemp <= 85 Then
                .PrefPerim = CInt(Int(Rnd() * 10) + 30)
            ElseIf lTemp <= 99 Then
                .PrefPerim = CInt(Int(Rnd() * 10) + 40)
            Else
                .PrefPerim = CInt(Int(Rnd() * 21) + 50)
            End If
            lTotRating = lTotRating + .PrefPerim

            ' Each share is truncated and the jumper takes the remainder, so the three always
            ' total exactly 100. Example: raw post 20, jumper 40 and perimeter 0 give a total of
            ' 60, post Int(33.3) = 33, perimeter 0 and jumper 67.
            .PrefPost = CInt(Int(CDbl(.PrefPost) / lTotRating * 100))
            .PrefPerim = CInt(Int(CDbl(.PrefPerim) / lTotRating * 100))
            .PrefJumper = 100 - .PrefPost - .PrefPerim

            lTemp = CInt(Int(Rnd() * 100) + 1)
            ' Values run from 50 to 85; the 64-to-94 band, 31% of rolls, gives 66 to 75.
            If lTemp <= 18 Then
                .SetFGD(CInt(Int(Rnd() * 6) + 50), 2)
            ElseIf lTemp <= 38 Then
                .SetFGD(CInt(Int(Rnd() * 5) + 56), 2)
            ElseIf lTemp <= 63 Then
                .SetFGD(CInt(Int(Rnd() * 5) + 61), 2)
            ElseIf lTemp <= 94 Then
                .SetFGD(CInt(Int(Rnd() * 10) + 66), 2)
            Else
                .SetFGD(CInt(Int(Rnd() * 10) + 76), 2)
            End If

            ' Here the rolls and values come from RandomRange instead of the Rnd expression used
            ' elsewhere.
            lTemp = RandomRange(1, 100)
            If lTemp <= 83 Then
                .SetFGI(RandomRange(46, 55), 2)
            ElseIf lTemp <= 93 Then
                .SetFGI(RandomRange(56, 60), 2)
            Else
                .SetFGI(RandomRange(61, 65), 2)
            End If

            lTemp = RandomRange(1, 100)
            If lTemp <= 46 Then
                .SetFGJ(RandomRange(31, 35), 2)
            ElseIf lTemp <= 63 Then
                .SetFGJ(RandomRange(36, 40), 2)
            ElseIf lTemp <= 91 Then
                .SetFGJ(RandomRange(41, 45), 2)
            ElseIf lTemp <= 98 Then
                .SetFGJ(RandomRange(46, 50), 2)
            Else
                .SetFGJ(RandomRange(51, 55), 2)
            End If

            ' This tests the scaled value, so a small raw perimeter preference can still reach the
            ' 1-to-3 branch: a raw perimeter of 1 against a total of 150 scales to Int(0.67) = 0.
            If .PrefPerim > 0 Then
                lTemp = CInt(Int(Rnd() * 100) + 1)
                If lTemp <= 0 Then
                    .SetFG3(CInt(Int(Rnd() * 5) + 1), 2)
                ElseIf lTemp <= 4 Then
                    .SetFG3(CInt(Int(Rnd() * 5) + 19), 2)
                ElseIf lTemp <= 12 Then
                    .SetFG3(CInt(Int(Rnd() * 5) + 24), 2)
                ElseIf lTemp <= 24 Then
                    .SetFG3(CInt(Int(Rnd() * 5) + 26), 2)
                ElseIf lTemp <= 32 Then
                    .SetFG3(CInt(Int(Rnd() * 5) + 29), 2)
                ElseIf lTemp <= 50 Then
                    .SetFG3(CInt(Int(Rnd() * 5) + 31), 2)
                ElseIf lTemp <= 82 Then
                    .SetFG3(CInt(Int(Rnd() * 5) + 33), 2)
                ElseIf lTemp <= 96 Then
                    .SetFG3(CInt(Int(Rnd() * 5) + 35), 2)
                Else
                    .SetFG3(CInt(Int(Rnd() * 3) + 39), 2)
                End If
            Else
                .SetFG3(CInt(Int(Rnd() * 3) + 1), 2)
            End If

            lTemp = CInt(Int(Rnd() * 100) + 1)
            ' Values run from 40 to 89; rolls 41 to 71, 31% of them, give 70 to 74.
            If lTemp <= 1 Then
                .SetFT(CInt(Int(Rnd() * 5) + 40), 2)
            ElseIf lTemp <= 3 Then
                .SetFT(CInt(Int(Rnd() * 5) + 45), 2)
            ElseIf lTemp <= 6 Then
                .SetFT(CInt(Int(Rnd() * 5) + 50), 2)
            ElseIf lTemp <= 11 Then
                .SetFT(CInt(Int(Rnd() * 5) + 55), 2)
            ElseIf lTemp <= 21 Then
                .SetFT(CInt(Int(Rnd() * 5) + 60), 2)
            ElseIf lTemp <= 40 Then
                .SetFT(CInt(Int(Rnd() * 5) + 65), 2)
            ElseIf lTemp <= 71 Then
                .SetFT(CInt(Int(Rnd() * 5) + 70), 2)
            ElseIf lTemp <= 91 Then
                .SetFT(CInt(Int(Rnd() * 5) + 75), 2)
            ElseIf lTemp <= 96 Then
                .SetFT(CInt(Int(Rnd() * 5) + 80), 2)
            Else
                .SetFT(CInt(Int(Rnd() * 5) + 85), 2)
            End If

            ' Slot 6 must start at zero because it collects the sum below.
            For o = 1 To 6 : dAtt(o) = 0 : Next o
            ' Each of the five weights uses a 1-to-1000 roll split 15.9% low, 68.2% middle and
            ' 15.9% high, with each band starting where the one before ends; for example, the
            ' offensive rebound weight is 61-117, 118-248 or 249-310.
            lTemp = CInt(Int(Rnd() * 1000) + 1)
            If lTemp <= 159 Then
                dAtt(1) = CInt(Int(Rnd() * 57) + 61)
            ElseIf lTemp <= 841 Then
                dAtt(1) = CInt(Int(Rnd() * 131) + 118)
            Else
                dAtt(1) = CInt(Int(Rnd() * 62) + 249)
            End If
            lTemp = CInt(Int(Rnd() * 1000) + 1)
            If lTemp <= 159 Then
                dAtt(2) = CInt(Int(Rnd() * 101) + 318)
            ElseIf lTemp <= 841 Then
                dAtt(2) = CInt(Int(Rnd() * 137) + 419)
            Else
                dAtt(2) = CInt(Int(Rnd() * 97) + 556)
            End If
            lTemp = CInt(Int(Rnd() * 1000) + 1)
            If lTemp <= 159 Then
                dAtt(3) = CInt(Int(Rnd() * 20) + 21)
            ElseIf lTemp <= 841 Then
                dAtt(3) = CInt(Int(Rnd() * 84) + 42)
            Else
                dAtt(3) = CInt(Int(Rnd() * 97) + 132)
            End If
            lTemp = CInt(Int(Rnd() * 1000) + 1)
            If lTemp <= 159 Then
                dAtt(4) = CInt(Int(Rnd() * 40) + 14)
            ElseIf lTemp <= 841 Then
                dAtt(4) = CInt(Int(Rnd() * 53) + 54)
            Else
                dAtt(4) = CInt(Int(Rnd() * 61) + 107)
            End If
            lTemp = CInt(Int(Rnd() * 1000) + 1)
            If lTemp <= 159 Then
                dAtt(5) = CInt(Int(Rnd() * 32) + 65)
            ElseIf lTemp <= 841 Then
                dAtt(5) = CInt(Int(Rnd() * 118) + 92)
            Else
                dAtt(5) = CInt(Int(Rnd() * 109) + 198)
            End If
            ' The sum is finished before any slot is overwritten, so every share divides by the
            ' same total; truncated shares may add up to slightly less than 100.
            For o = 1 To 5 : dAtt(6) = dAtt(6) + dAtt(o) : Next o
            For o = 1 To 5 : dAtt(o) = CInt(Int(CDbl(dAtt(o)) / dAtt(6) * 100)) : Next o
            ' Each rating is the share times dPointsAvail, divided by a per-skill constant, scaled
            ' by 70 and raised by 30. Example: a share of 20 with dPointsAvail 4.5 gives
            ' 20/100*4.5/4.5*70+30 = 44, and with dPointsAvail 0 every rating is exactly 30. Every
            ' setter and getter here takes 2 as its second argument.
            .SetOReb(CInt(Int(dAtt(1) / 100 * dPointsAvail / 4.5 * 70 + 30)), 2)
            .SetDReb(CInt(Int(dAtt(2) / 100 * dPointsAvail / 11 * 70 + 30)), 2)
            .SetBlock(CInt(Int(dAtt(3) / 100 * dPointsAvail / 3.5 * 70 + 30)), 2)
            .SetSteal(CInt(Int(dAtt(4) / 100 * dPointsAvail / 2.5 * 70 + 30)), 2)
            .SetPassing(CInt(Int(dAtt(5) / 100 * dPointsAvail / 11 * 70 + 30)), 2)
            ' For 0star and 1star, any rating still exactly 30 is replaced by its share of a new
            ' point pool plus one, which can fall below 30; a pool of 100 and a share of 20 give
            ' 21.
            If sType = "0star" Then
                ' The pool here runs from 50 to 149.
                lPtsAloc = CInt(Int(100 * Rnd()) + 50)
                If .GetOReb(2) = 30 Then
                    .SetOReb(CInt(Int(dAtt(1) / 100 * lPtsAloc) + 1), 2)
                End If
                If .GetDReb(2) = 30 Then
                    .SetDReb(CInt(Int(dAtt(2) / 100 * lPtsAloc) + 1), 2)
                End If
                If .GetBlock(2) = 30 Then
                    .SetBlock(CInt(Int(dAtt(3) / 100 * lPtsAloc) + 1), 2)
                End If
                If .GetSteal(2) = 30 Then
                    .SetSteal(CInt(Int(dAtt(4) / 100 * lPtsAloc) + 1), 2)
                End If
                If .GetPassing(2) = 30 Then
                    .SetPassing(CInt(Int(dAtt(5) / 100 * lPtsAloc) + 1), 2)
                End If
            ElseIf sType = "1star" Then
                ' The pool here runs from 75 to 174, so 1star replacement values average higher
                ' than 0star ones.
                lPtsAloc = CInt(Int(100 * Rnd()) + 75)
                If .GetOReb(2) = 30 Then
                    .SetOReb(CInt(Int(dAtt(1) / 100 * lPtsAloc) + 1), 2)
                End If
                If .GetDReb(2) = 30 Then
                    .SetDReb(CInt(Int(dAtt(2) / 100 * lPtsAloc) + 1), 2)
                End If
                If .GetBlock(2) = 30 Then
                    .SetBlock(CInt(Int(dAtt(3) / 100 * lPtsAloc) + 1), 2)
                End If
                If .GetSteal(2) = 30 Then
                    .SetSteal(CInt(Int(dAtt(4) / 100 * lPtsAloc) + 1), 2)
                End If
                If .GetPassing(2) = 30 Then
                    .SetPassing(CInt(Int(dAtt(5) / 100 * lPtsAloc) + 1), 2)
                End If
            End If

            lTemp = CInt(Int(Rnd() * 100) + 1)
            ' Handling runs from 36 to 62; the widest band, rolls 31 to 50, gives 45 or 46.
            If lTemp <= 5 Then
                .SetHandling(CInt(Int(Rnd() * 3) + 36), 2)
            ElseIf lTemp <= 15 Then
                .SetHandling(CInt(Int(Rnd() * 2) + 39), 2)
            ElseIf lTemp <= 20 Then
                .SetHandling(CInt(Int(Rnd() * 2) + 41), 2)
            ElseIf lTemp <= 30 Then
                .SetHandling(CInt(Int(Rnd() * 2) + 43), 2)
            ElseIf lTemp <= 50 Then
                .SetHandling(CInt(Int(Rnd() * 2) + 45), 2)
            ElseIf lTemp <= 65 Then
                .SetHandling(CInt(Int(Rnd() * 2) + 47), 2)
            ElseIf lTemp <= 80 Then
                .SetHandling(CInt(Int(Rnd() * 2) + 49), 2)
            ElseIf lTemp <= 85 Then
                .SetHandling(CInt(Int(Rnd() * 3) + 51), 2)
            ElseIf lTemp <= 90 Then
                .SetHandling(CInt(Int(Rnd() * 4) + 54), 2)
            Else
                .SetHandling(CInt(Int(Rnd() * 5) + 58), 2)
            End If

            lTemp = CInt(Int(Rnd() * 100) + 1)
            ' Foul drawing runs from 5 to 25, with 35% of rolls giving 10 to 14.
            If lTemp <= 25 Then
                .SetDrawFoul(CInt(Int(Rnd() * 5) + 5), 2)
            ElseIf lTemp <= 60 Then
                .SetDrawFoul(CInt(Int(Rnd() * 5) + 10), 2)
            ElseIf lTemp <= 91 Then
                .SetDrawFoul(CInt(Int(Rnd() * 5) + 15), 2)
            Else
                .SetDrawFoul(CInt(Int(Rnd() * 6) + 20), 2)
            End If

            lTemp = CInt(Int(Rnd() * 100) + 1)
            ' 3% of recruits get a wide discipline spread of 30 to 99, and the rest fall between
            ' 50 and 74.
            If lTemp <= 3 Then
                .SetDiscipline(CInt(Int(Rnd() * 70) + 30), 2)
            Else
                .SetDiscipline(CInt(Int(Rnd() * 25) + 50), 2)
            End If

            lTemp = CInt(Int(Rnd() * 100) + 1)
            ' Athleticism runs from 40 to 99; rolls 36 to 80, 45% of them, give 65 to 80.
            If lTemp <= 2 Then
                .SetAthletic(CInt(Int(Rnd() * 10) + 90), 2)
            ElseIf lTemp <= 35 Then
                .SetAthletic(CInt(Int(Rnd() * 16) + 75), 2)
            ElseIf lTemp <= 80 Then
                .SetAthletic(CInt(Int(Rnd() * 16) + 65), 2)
            Else
                .SetAthletic(CInt(Int(Rnd() * 26) + 40), 2)
            End If
        End With
    End Sub

End Module
