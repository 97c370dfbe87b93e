' Generates a recruit's offensive tendencies and ratings by random draws, where each draw picks a
' band from a 1–100 (or 1–1000) roll and then a value inside that band. Raw post, jumper and
' perimeter weights are summed and rescaled to shares that total 100. The three-point rating
' depends on the rescaled perimeter share. Five raw weights are turned into shares of their sum,
' then into rebounding, blocking, stealing and passing ratings using the module-level
' dPointsAvail. sType may then replace ratings left at 30. Foul drawing reads the recruit's
' scoring rating, so that rating must be set before this runs.
Partial Module modCreateRecruits

    Private Sub MakeSF(oPlayer As clsRecruit)


        ' j(1) to j(5) hold raw weights for offensive rebounding, defensive rebounding, blocking,
        ' stealing and passing, and j(6) holds their sum. total collects the raw post, jumper and
        ' perimeter draws before they are rescaled.
        Dim j(6) As Integer
        Dim total, sComp As Integer
        Dim i, k As Integer
        With oPlayer
        total = 0


        'randomly decide player's JUMPER and POST percentages

        k = Int(Rnd() * 100) + 1
        ' Players 74 or shorter get no dunk preference, and taller players get 32 to 50.
        If .Height <= 74 Then
            .PrefDunk = 0
        Else : .PrefDunk = Int(Rnd() * 19) + 32
        End If


        ' Int(Rnd() * n) + b yields b to b + n - 1. Here the roll gives 1–10 for 14% of players,
        ' 11–20 for 34%, 21–30 for 31%, 31–40 for 16% and 41–45 for 5%. Drive stays out of total
        ' and is never rescaled.
        k = Int(Rnd() * 100) + 1
        If k <= 14 Then
            .PrefDrive = Int(Rnd() * 10) + 1
        ElseIf k <= 48 Then
            .PrefDrive = Int(Rnd() * 10) + 11
        ElseIf k <= 79 Then
            .PrefDrive = Int(Rnd() * 10) + 21
        ElseIf k <= 95 Then
            .PrefDrive = Int(Rnd() * 10) + 31
        Else
            .PrefDrive = Int(Rnd() * 5) + 41
        End If
        'set drive percentage without modifying for guards, sf and pf
        k = Int(Rnd() * 100) + 1

        ' The post bands overlap at the low end (1–3 and 1–5), which makes small values more
        ' likely.
        If k <= 5 Then
            .PrefPost = Int(Rnd() * 3) + 1
        ElseIf k <= 35 Then
            .PrefPost = Int(Rnd() * 5) + 1
        ElseIf k <= 55 Then
            .PrefPost = Int(Rnd() * 7) + 3
        ElseIf k <= 70 Then
            .PrefPost = Int(Rnd() * 4) + 8
        ElseIf k <= 80 Then
            .PrefPost = Int(Rnd() * 6) + 12
        ElseIf k <= 85 Then
            .PrefPost = Int(Rnd() * 5) + 18
        ElseIf k <= 90 Then
            .PrefPost = Int(Rnd() * 5) + 23
        ElseIf k <= 95 Then
            .PrefPost = Int(Rnd() * 10) + 28
        Else
            .PrefPost = Int(Rnd() * 10) + 38
        End If

        total += .PrefPost

        k = Int(Rnd() * 100) + 1

        If k <= 5 Then
            ' Jumper has the smallest minimum of 22 among the three weights, so total is at least
            ' 22 and the division below never divides by zero.
            .PrefJumper = Int(Rnd() * 8) + 22
        ElseIf k <= 10 Then
            .PrefJumper = Int(Rnd() * 5) + 30
        ElseIf k <= 20 Then
            .PrefJumper = Int(Rnd() * 5) + 35
        ElseIf k <= 40 Then
            .PrefJumper = Int(Rnd() * 6) + 40
        ElseIf k <= 55 Then
            .PrefJumper = Int(Rnd() * 5) + 46
        ElseIf k <= 70 Then
            .PrefJumper = Int(Rnd() * 4) + 51
        ElseIf k <= 80 Then
            .PrefJumper = Int(Rnd() * 5) + 55
        ElseIf k <= 90 Then
            .PrefJumper = Int(Rnd() * 4) + 60
        ElseIf k <= 95 Then
            .PrefJumper = Int(Rnd() * 5) + 64
        Else
            .PrefJumper = Int(Rnd() * 4) + 69
        End If
        'calculate perimeter settings
        total += .PrefJumper
        k = Int(Rnd() * 100) + 1

        If k <= 15 Then
            ' The lowest band can give 0, and a zero perimeter weight rescales to a zero share.
            .PrefPerim = Int(Rnd() * 6) + 0
        ElseIf k <= 25 Then
            .PrefPerim = Int(Rnd() * 4) + 6
        ElseIf k <= 40 Then
            .PrefPerim = Int(Rnd() * 6) + 10
        ElseIf k <= 50 Then
            .PrefPerim = Int(Rnd() * 5) + 16
        ElseIf k <= 60 Then
            .PrefPerim = Int(Rnd() * 4) + 21
        ElseIf k <= 70 Then
            .PrefPerim = Int(Rnd() * 8) + 24
        ElseIf k <= 85 Then
            .PrefPerim = Int(Rnd() * 4) + 32
        ElseIf k <= 90 Then
            .PrefPerim = Int(Rnd() * 5) + 36
        ElseIf k <= 98 Then
            .PrefPerim = Int(Rnd() * 10) + 36
        Else
            .PrefPerim = Int(Rnd() * 16) + 46
        End If

        total += .PrefPerim
        ' Post and perimeter shares are truncated. For example, post 5, jumper 45 and perimeter 20
        ' give a total of 70, post Int(7.14) = 7 and perimeter Int(28.57) = 28.
        .PrefPost = Int(.PrefPost / total * 100)
        .PrefPerim = Int(.PrefPerim / total * 100)
        ' Jumper takes the remainder, 100 - 7 - 28 = 65 in the example, so the three shares always
        ' sum to exactly 100 and jumper absorbs the truncation loss.
        .PrefJumper = 100 - .PrefPost - .PrefPerim
        k = Int(Rnd() * 100) + 1

        If k <= 17 Then
            .SetFGD(Int(Rnd() * 6) + 50, 2)
        ElseIf k <= 41 Then
            .SetFGD(Int(Rnd() * 5) + 56, 2)
        ElseIf k <= 61 Then
            .SetFGD(Int(Rnd() * 5) + 61, 2)
        ElseIf k <= 96 Then
            .SetFGD(Int(Rnd() * 10) + 66, 2)
        Else
            .SetFGD(Int(Rnd() * 10) + 76, 2)
        End If

        ' The inside and jump shot ratings use the same band method through RandomRange, with most
        ' rolls landing in the lowest band.
        k = RandomRange(1, 100)

        If k <= 68 Then
            .SetFGI(RandomRange(41, 45), 2)
        ElseIf k <= 84 Then
            .SetFGI(RandomRange(46, 55), 2)
        ElseIf k <= 92 Then
            .SetFGI(RandomRange(56, 60), 2)
        Else
            .SetFGI(RandomRange(61, 65), 2)


        End If

        k = RandomRange(1, 100)

        If k <= 46 Then
            .SetFGJ(RandomRange(31, 35), 2)
        ElseIf k <= 77 Then
            .SetFGJ(RandomRange(36, 40), 2)
        ElseIf k <= 93 Then
            .SetFGJ(RandomRange(41, 45), 2)
        ElseIf k <= 98 Then
            .SetFGJ(RandomRange(46, 50), 2)
        Else
            .SetFGJ(RandomRange(51, 55), 2)


        End If

        'distribute denominated 3 point shots based on perimeter factor
        If .PrefPerim > 0 Then
            ' Any nonzero perimeter share gives a three-point rating of 27 to 44. A zero share
            ' drops to 1–3 below, and that can happen even with a raw weight of 1 when the total
            ' is over 100.
            k = Int(Rnd() * 100) + 1

            If k <= 4 Then
                .SetFG3(Int(Rnd() * 3) + 27, 2)
            ElseIf k <= 24 Then
                .SetFG3(Int(Rnd() * 5) + 29, 2)
            ElseIf k <= 49 Then
                .SetFG3(Int(Rnd() * 3) + 34, 2)
            ElseIf k <= 70 Then
                .SetFG3(Int(Rnd() * 4) + 36, 2)
            Else
                .SetFG3(Int(Rnd() * 6) + 39, 2)
            End If
        Else
            .SetFG3(Int(Rnd() * 3) + 1, 2)
        End If

        'get FT shooting percentage
        k = Int(Rnd() * 100) + 1

        If k <= 2 Then
            .SetFT(Int(Rnd() * 5) + 55, 2)
        ElseIf k <= 7 Then
            .SetFT(Int(Rnd() * 5) + 60, 2)
        ElseIf k <= 17 Then
            .SetFT(Int(Rnd() * 5) + 65, 2)
        ElseIf k <= 36 Then
            .SetFT(Int(Rnd() * 5) + 70, 2)
        ElseIf k <= 69 Then
            .SetFT(Int(Rnd() * 5) + 75, 2)
        ElseIf k <= 94 Then
            .SetFT(Int(Rnd() * 5) + 80, 2)
        Else
            .SetFT(Int(Rnd() * 5) + 85, 2)
        End If

        'determine passing, rebounding, stealing & blocking
        For i = 1 To 6
            j(i) = 0
        Next i

        ' Each weight uses a 159/682/159 split out of 1000, so about 68% of draws fall in the
        ' middle band and about 16% in each outer band.
        k = Int(Rnd() * 1000) + 1

        If k <= 159 Then
            j(1) = Int(Rnd() * 26) + 39
        ElseIf k <= 841 Then
            j(1) = Int(Rnd() * 101) + 65
        Else
            j(1) = Int(Rnd() * 121) + 166
        End If

        k = Int(Rnd() * 1000) + 1

        If k <= 159 Then
            j(2) = Int(Rnd() * 86) + 319
        ElseIf k <= 841 Then
            j(2) = Int(Rnd() * 135) + 405
        Else
            j(2) = Int(Rnd() * 91) + 540
        End If

        k = Int(Rnd() * 1000) + 1

        If k <= 159 Then
            j(3) = Int(Rnd() * 24) + 0
        ElseIf k <= 841 Then
            j(3) = Int(Rnd() * 74) + 24
        Else
            j(3) = Int(Rnd() * 116) + 103
        End If

        k = Int(Rnd() * 1000) + 1

        If k <= 159 Then
            j(4) = Int(Rnd() * 39) + 40
        ElseIf k <= 841 Then
            j(4) = Int(Rnd() * 83) + 79
        Else
            j(4) = Int(Rnd() * 59) + 162
        End If

        k = Int(Rnd() * 1000) + 1

        If k <= 159 Then
            j(5) = Int(Rnd() * 73) + 66
        ElseIf k <= 841 Then
            j(5) = Int(Rnd() * 138) + 131
        Else
            j(5) = Int(Rnd() * 122) + 254
        End If

        For i = 1 To 5
            j(6) += j(i)
        Next i

        For i = 1 To 5
            ' Each weight becomes a truncated share of j(6). For example, weights of 100, 450, 50,
            ' 100 and 200 sum to 900 and give 11, 50, 5, 11 and 22.
            j(i) = Int(j(i) / j(6) * 100)
        Next i

        ' Each rating is the share scaled by dPointsAvail over a divisor, times 70, plus a floor
        ' of 30. With share 11 and dPointsAvail of 5, OReb is Int(38.55) = 38. The rating stays at
        ' exactly 30 whenever the scaled part is under 1, including when dPointsAvail is 0.
        .SetOReb(Int(j(1) / 100 * dPointsAvail / 4.5 * 70 + 30), 2)
        .SetDReb(Int(j(2) / 100 * dPointsAvail / 11 * 70 + 30), 2)
        .SetBlock(Int(j(3) / 100 * dPointsAvail / 3.5 * 70 + 30), 2)
        .SetSteal(Int(j(4) / 100 * dPointsAvail / 2.5 * 70 + 30), 2)
        .SetPassing(Int(j(5) / 100 * dPointsAvail / 11 * 70 + 30), 2)
        'adjust for star players
        If sType = "0star" Then
            ' For "0star", sComp is 50–149, and for "1star" it is 75–174. Any rating still at the
            ' floor of 30 is replaced by Int(share / 100 * sComp) + 1, so share 11 with sComp 100
            ' gives 12. Other sType values keep the floor.
            sComp = Int(Rnd() * 100) + 50

            If .GetOReb(2) = 30 Then .SetOReb(Int(j(1) / 100 * sComp) + 1, 2)
            If .GetDReb(2) = 30 Then .SetDReb(Int(j(2) / 100 * sComp) + 1, 2)
            If .GetBlock(2) = 30 Then .SetBlock(Int(j(3) / 100 * sComp) + 1, 2)
            If .GetSteal(2) = 30 Then .SetSteal(Int(j(4) / 100 * sComp) + 1, 2)
            If .GetPassing(2) = 30 Then .SetPassing(Int(j(5) / 100 * sComp) + 1, 2)
        ElseIf sType = "1star" Then
            sComp = Int(Rnd() * 100) + 75

            If .GetOReb(2) = 30 Then .SetOReb(Int(j(1) / 100 * sComp) + 1, 2)
            If .GetDReb(2) = 30 Then .SetDReb(Int(j(2) / 100 * sComp) + 1, 2)
            If .GetBlock(2) = 30 Then .SetBlock(Int(j(3) / 100 * sComp) + 1, 2)
            If .GetSteal(2) = 30 Then .SetSteal(Int(j(4) / 100 * sComp) + 1, 2)
            If .GetPassing(2) = 30 Then .SetPassing(Int(j(5) / 100 * sComp) + 1, 2)
        End If
        k = Int(Rnd() * 100) + 1

        If k <= 10 Then
            ' Handling ranges from 40 to 69, and 55% of rolls land at 50 or below.
            .SetHandling(Int(Rnd() * 3) + 40, 2)
        ElseIf k <= 20 Then
            .SetHandling(Int(Rnd() * 3) + 43, 2)
        ElseIf k <= 35 Then
            .SetHandling(Int(Rnd() * 3) + 46, 2)
        ElseIf k <= 55 Then
            .SetHandling(Int(Rnd() * 2) + 49, 2)
        ElseIf k <= 70 Then
            .SetHandling(Int(Rnd() * 4) + 51, 2)
        ElseIf k <= 85 Then
            .SetHandling(Int(Rnd() * 4) + 55, 2)
        ElseIf k <= 90 Then
            .SetHandling(Int(Rnd() * 4) + 59, 2)
        ElseIf k <= 95 Then
            .SetHandling(Int(Rnd() * 4) + 63, 2)
        Else
            .SetHandling(Int(Rnd() * 3) + 67, 2)
        End If
        'drawing fouls
        If .GetScoring(2) >= 80 Then
            ' A scoring rating of 80 or more gives 9–15, 65–79 gives 6–16, and anything lower
            ' gives 4–11. The middle band is wider than the top one, so its range overlaps both.
            .SetDrawFoul(Int(Rnd() * 7) + 9, 2)
        ElseIf .GetScoring(2) >= 65 Then
            .SetDrawFoul(Int(Rnd() * 11) + 6, 2)
        Else
            .SetDrawFoul(Int(Rnd() * 8) + 4, 2)
        End If

        k = Int(Rnd() * 100) + 1

        If k <= 3 Then
            ' Only 3% of players get the wide 30–99 discipline spread, and the rest fall in 60–79.
            .SetDiscipline(Int(Rnd() * 70) + 30, 2)
        Else
            .SetDiscipline(Int(Rnd() * 20) + 60, 2)
        End If

        k = Int(Rnd() * 100) + 1

        If k <= 8 Then
            ' Athletic is 90–99 for 8% of rolls, 75–90 for 62%, 65–80 for 25% and 40–65 for 5%.
            ' Neighbouring bands share their edge values.
            .SetAthletic(Int(Rnd() * 10) + 90, 2)
        ElseIf k <= 70 Then
            .SetAthletic(Int(Rnd() * 16) + 75, 2)
        ElseIf k <= 95 Then
            .SetAthletic(Int(Rnd() * 16) + 65, 2)
        Else
            .SetAthletic(Int(Rnd() * 26) + 40, 2)
        End If
    End With

End Sub
End Module
