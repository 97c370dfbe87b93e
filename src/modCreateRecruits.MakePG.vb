' Generates a point guard's ratings by repeatedly rolling a percentile (1 to 100, or 1 to 1000 for
' the five shared ratings), choosing a band from it and drawing a uniform value inside that band.
' The post, jumper and perimeter preferences are rolled first, summed in g, then rescaled into
' shares that add to exactly 100. Five raw shares in aTemp are turned into percentages of their
' total and scaled by dPointsAvail into ratings that start at 30; for "0star" and "1star" recruits
' any rating left at exactly 30 is re-rolled from its share. Draw-foul reads the scoring value
' oPlayer already holds, since nothing here sets it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module modCreateRecruits
    '26APR2024
    ''' <summary>
    ''' Rolls every point-guard attribute onto oPlayer. It reads the module fields sType and
    ''' dPointsAvail, which must be set before the call. Each Int(Rnd() * n) + k gives a value from
    ''' k to k + n - 1.
    ''' </summary>
    Private Sub MakePG(ByVal oPlayer As clsRecruit)

        ' ePick serves both as the percentile roll and as the loop counter for aTemp, so each roll
        ' is taken fresh right before the band test that uses it.
        Dim ePick As Integer
        ' Indexes 1 to 5 hold the raw shares for offensive rebound, defensive rebound, block,
        ' steal and passing; index 6 holds their running total; index 0 is unused.
        Dim aTemp(6) As Integer
        Dim g As Integer
        Dim s As Integer

        With oPlayer
            ' g accumulates the three preference rolls and becomes the denominator for their
            ' rescaling.
            g = 0
            If .Height > 74 Then
                'height 75 & up
                ePick = Int(Rnd() * 100) + 1
                If ePick <= 50 Then
                    .PrefDunk = 0
                Else
                    .PrefDunk = Int(Rnd() * 14) + 25
                End If
            Else
                .PrefDunk = 0
            End If
            ' PrefDrive bands: 15% give 1-10, 38% give 11-20, 30% give 21-30, 14% give 31-40 and
            ' 3% give 41-45; drive and dunk are not part of the rescaling below.
            ePick = Int(Rnd() * 100) + 1
            If ePick <= 15 Then
                .PrefDrive = Int(Rnd() * 10) + 1
            ElseIf ePick <= 53 Then
                .PrefDrive = Int(Rnd() * 10) + 11
            ElseIf ePick <= 83 Then
                .PrefDrive = Int(Rnd() * 10) + 21
            ElseIf ePick <= 97 Then
                .PrefDrive = Int(Rnd() * 10) + 31
            Else
                .PrefDrive = Int(Rnd() * 5) + 41
            End If
            ' 60% of guards get no post preference at all, so a zero PrefPost is the common case.
            ePick = Int(Rnd() * 100) + 1
            If ePick <= 60 Then
                .PrefPost = 0
            ElseIf ePick <= 85 Then
                .PrefPost = Int(Rnd() * 5) + 1
            ElseIf ePick <= 90 Then
                .PrefPost = Int(Rnd() * 5) + 6
            ElseIf ePick <= 95 Then
                .PrefPost = Int(Rnd() * 10) + 11
            ElseIf ePick <= 98 Then
                .PrefPost = Int(Rnd() * 10) + 21
            Else
                .PrefPost = Int(Rnd() * 5) + 31
            End If
            g = g + .PrefPost
            ' The lowest jumper band starts at 15 and PrefPerim is at least 1, so g is at least 16
            ' and the rescaling never divides by zero.
            ePick = Int(Rnd() * 100) + 1
            If ePick <= 2 Then
                .PrefJumper = Int(Rnd() * 16) + 15
            ElseIf ePick <= 15 Then
                .PrefJumper = Int(Rnd() * 4) + 30
            ElseIf ePick <= 25 Then
                .PrefJumper = Int(Rnd() * 6) + 34
            ElseIf ePick <= 35 Then
                .PrefJumper = Int(Rnd() * 3) + 40
            ElseIf ePick <= 50 Then
                .PrefJumper = Int(Rnd() * 3) + 43
            ElseIf ePick <= 55 Then
                .PrefJumper = Int(Rnd() * 5) + 46
            ElseIf ePick <= 60 Then
                .PrefJumper = Int(Rnd() * 4) + 51
            ElseIf ePick <= 65 Then
                .PrefJumper = Int(Rnd() * 2) + 55
            ElseIf ePick <= 70 Then
                .PrefJumper = Int(Rnd() * 3) + 57
            ElseIf ePick <= 80 Then
                .PrefJumper = Int(Rnd() * 3) + 60
            ElseIf ePick <= 90 Then
                .PrefJumper = Int(Rnd() * 6) + 63
            ElseIf ePick <= 95 Then
                .PrefJumper = Int(Rnd() * 4) + 69
            Else
                .PrefJumper = Int(Rnd() * 9) + 72
            End If
            g = g + .PrefJumper
            ePick = Int(Rnd() * 100) + 1
            If ePick <= 10 Then
                .PrefPerim = Int(Rnd() * 5) + 1
            ElseIf ePick <= 20 Then
                .PrefPerim = Int(Rnd() * 5) + 6
            ElseIf ePick <= 30 Then
                .PrefPerim = Int(Rnd() * 5) + 11
            ElseIf ePick <= 40 Then
                .PrefPerim = Int(Rnd() * 5) + 16
            ElseIf ePick <= 50 Then
                .PrefPerim = Int(Rnd() * 3) + 21
            ElseIf ePick <= 60 Then
                .PrefPerim = Int(Rnd() * 6) + 24
            ElseIf ePick <= 70 Then
                .PrefPerim = Int(Rnd() * 2) + 30
            ElseIf ePick <= 85 Then
                .PrefPerim = Int(Rnd() * 4) + 32
            ElseIf ePick <= 90 Then
                .PrefPerim = Int(Rnd() * 6) + 36
            ElseIf ePick <= 95 Then
                .PrefPerim = Int(Rnd() * 9) + 42
            Else
                .PrefPerim = Int(Rnd() * 10) + 51
            End If
            g = g + .PrefPerim

            ' Int truncates each share and jumper takes the remainder, so the three always total
            ' 100. Example: post 5, jumper 45, perim 30 gives g = 80, post Int(6.25) = 6, perim
            ' Int(37.5) = 37, jumper 100 - 6 - 37 = 57.
            .PrefPost = Int(.PrefPost / g * 100)
            .PrefPerim = Int(.PrefPerim / g * 100)
            .PrefJumper = 100 - .PrefPost - .PrefPerim

            ' FGD bands: 11% give 35-45, 31% give 46-55, 35% give 56-60, 21% give 61-70 and 2%
            ' give 71-80.
            ePick = Int(Rnd() * 100) + 1
            If ePick <= 11 Then
                .SetFGD(Int(Rnd() * 11) + 35, 2)
            ElseIf ePick <= 42 Then
                .SetFGD(Int(Rnd() * 10) + 46, 2)
            ElseIf ePick <= 77 Then
                .SetFGD(Int(Rnd() * 5) + 56, 2)
            ElseIf ePick <= 98 Then
                .SetFGD(Int(Rnd() * 10) + 61, 2)
            Else
                .SetFGD(Int(Rnd() * 10) + 71, 2)
            End If
            ePick = Int(Rnd() * 100) + 1
            If ePick <= 75 Then
                .SetFGI(RandomRange(41, 45), 2)
            ElseIf ePick <= 85 Then
                .SetFGI(RandomRange(46, 50), 2)
            ElseIf ePick <= 95 Then
                .SetFGI(RandomRange(51, 55), 2)
            Else
                .SetFGI(RandomRange(51, 60), 2)
            End If
            ePick = Int(Rnd() * 100) + 1
            If ePick <= 20 Then
                .SetFGJ(RandomRange(31, 35), 2)
            ElseIf ePick <= 65 Then
                .SetFGJ(RandomRange(36, 40), 2)
            ElseIf ePick <= 90 Then
                .SetFGJ(RandomRange(41, 45), 2)
            ElseIf ePick <= 97 Then
                .SetFGJ(RandomRange(46, 50), 2)
            Else
                .SetFGJ(RandomRange(51, 55), 2)
            End If
            ' Tests the rescaled PrefPerim, which can truncate to 0: perim 1 with post 35 and
            ' jumper 80 gives g = 116 and Int(0.86) = 0, and such a guard gets only a 1-3
            ' three-point value.
            If .PrefPerim > 0 Then
                ePick = Int(Rnd() * 100) + 1
                If ePick <= 4 Then
                    .SetFG3(Int(Rnd() * 3) + 27, 2)
                ElseIf ePick <= 24 Then
                    .SetFG3(Int(Rnd() * 5) + 29, 2)
                ElseIf ePick <= 49 Then
                    .SetFG3(Int(Rnd() * 3) + 34, 2)
                ElseIf ePick <= 70 Then
                    .SetFG3(Int(Rnd() * 4) + 36, 2)
                Else
                    .SetFG3(Int(Rnd() * 6) + 39, 2)
                End If
            Else
                .SetFG3(Int(Rnd() * 3) + 1, 2)
            End If

            ' FT lands between 60 and 94; more than half of guards fall in 75-89.
            ePick = Int(Rnd() * 100) + 1
            If ePick <= 4 Then
                .SetFT(Int(Rnd() * 5) + 60, 2)
            ElseIf ePick <= 8 Then
                .SetFT(Int(Rnd() * 5) + 65, 2)
            ElseIf ePick <= 25 Then
                .SetFT(Int(Rnd() * 5) + 70, 2)
            ElseIf ePick <= 51 Then
                .SetFT(Int(Rnd() * 5) + 75, 2)
            ElseIf ePick <= 82 Then
                .SetFT(Int(Rnd() * 5) + 80, 2)
            ElseIf ePick <= 98 Then
                .SetFT(Int(Rnd() * 5) + 85, 2)
            Else
                .SetFT(Int(Rnd() * 5) + 90, 2)
            End If
            ' aTemp(6) is summed into below, so every slot is zeroed first.
            For ePick = 1 To 6
                aTemp(ePick) = 0
            Next ePick
            ' The 1000-point roll splits at 159 and 841, giving 15.9% low, 68.2% middle and 15.9%
            ' high bands for each of the five shares.
            ePick = Int(Rnd() * 1000) + 1
            If ePick <= 159 Then
                aTemp(1) = Int(Rnd() * 16) + 19
            ElseIf ePick <= 841 Then
                aTemp(1) = Int(Rnd() * 47) + 35
            Else
                aTemp(1) = Int(Rnd() * 54) + 82
            End If
            ePick = Int(Rnd() * 1000) + 1
            If ePick <= 159 Then
                aTemp(2) = Int(Rnd() * 25) + 216
            ElseIf ePick <= 841 Then
                aTemp(2) = Int(Rnd() * 105) + 241
            Else
                aTemp(2) = Int(Rnd() * 83) + 346
            End If
            ePick = Int(Rnd() * 1000) + 1
            If ePick <= 159 Then
                aTemp(3) = Int(Rnd() * 7) + 0
            ElseIf ePick <= 841 Then
                aTemp(3) = Int(Rnd() * 35) + 7
            Else
                aTemp(3) = Int(Rnd() * 62) + 39
            End If
            ePick = Int(Rnd() * 1000) + 1
            If ePick <= 159 Then
                aTemp(4) = Int(Rnd() * 23) + 61
            ElseIf ePick <= 841 Then
                aTemp(4) = Int(Rnd() * 67) + 84
            Else
                aTemp(4) = Int(Rnd() * 72) + 151
            End If
            ePick = Int(Rnd() * 1000) + 1
            If ePick <= 159 Then
                aTemp(5) = Int(Rnd() * 137) + 297
            ElseIf ePick <= 841 Then
                aTemp(5) = Int(Rnd() * 153) + 434
            Else
                aTemp(5) = Int(Rnd() * 75) + 587
            End If
            ' Every middle and high band starts above zero, so aTemp(6) is positive whatever the
            ' rolls.
            For ePick = 1 To 5
                aTemp(6) = aTemp(6) + aTemp(ePick)
            Next ePick
            ' Each share becomes its truncated percentage of the total, so the five may add to a
            ' little under 100.
            For ePick = 1 To 5
                aTemp(ePick) = Int(aTemp(ePick) / aTemp(6) * 100)
            Next ePick

            ' Each rating is Int(share/100 * dPointsAvail / divisor * 70 + 30). Example: aTemp(1)
            ' = 5 and dPointsAvail = 9 give 0.05 * 9 / 4.5 = 0.1, then 7 + 30 = 37. A zero share
            ' or zero dPointsAvail leaves the rating at exactly 30.
            .SetOReb(Int((aTemp(1) / 100 * dPointsAvail / 4.5) * 70 + 30), 2)
            .SetDReb(Int((aTemp(2) / 100 * dPointsAvail / 11) * 70 + 30), 2)
            .SetBlock(Int((aTemp(3) / 100 * dPointsAvail / 3.5) * 70 + 30), 2)
            .SetSteal(Int((aTemp(4) / 100 * dPointsAvail / 2.5) * 70 + 30), 2)
            .SetPassing(Int((aTemp(5) / 100 * dPointsAvail / 11) * 70 + 30), 2)
            ' A rating of exactly 30 means the scaled term came out below 1/70. For "0star" it is
            ' replaced by Int(share/100 * s) + 1 with one s from 50 to 149 for all five; for
            ' example share 20 and s 100 give 21. Other sType values keep the 30.
            If sType = "0star" Then
                s = Int(100 * Rnd()) + 50
                If .GetOReb(2) = 30 Then
                    .SetOReb(Int(aTemp(1) / 100 * s) + 1, 2)
                End If
                If .GetDReb(2) = 30 Then
                    .SetDReb(Int(aTemp(2) / 100 * s) + 1, 2)
                End If
                If .GetBlock(2) = 30 Then
                    .SetBlock(Int(aTemp(3) / 100 * s) + 1, 2)
                End If
                If .GetSteal(2) = 30 Then
                    .SetSteal(Int(aTemp(4) / 100 * s) + 1, 2)
                End If
                If .GetPassing(2) = 30 Then
                    .SetPassing(Int(aTemp(5) / 100 * s) + 1, 2)
                End If
            ElseIf sType = "1star" Then
                ' Same replacement as the "0star" case, but s runs from 75 to 174, so the replaced
                ' ratings come out higher for the same share.
                s = Int(100 * Rnd()) + 75
                If .GetOReb(2) = 30 Then
                    .SetOReb(Int(aTemp(1) / 100 * s) + 1, 2)
                End If
                If .GetDReb(2) = 30 Then
                    .SetDReb(Int(aTemp(2) / 100 * s) + 1, 2)
                End If
                If .GetBlock(2) = 30 Then
                    .SetBlock(Int(aTemp(3) / 100 * s) + 1, 2)
                End If
                If .GetSteal(2) = 30 Then
                    .SetSteal(Int(aTemp(4) / 100 * s) + 1, 2)
                End If
                If .GetPassing(2) = 30 Then
                    .SetPassing(Int(aTemp(5) / 100 * s) + 1, 2)
                End If
            End If


            ' Handling is always between 50 and 77; 30% of guards land on 68 or 69.
            ePick = Int(Rnd() * 100) + 1
            If ePick <= 10 Then
                .SetHandling(Int(Rnd() * 6) + 50, 2)
            ElseIf ePick <= 15 Then
                .SetHandling(Int(Rnd() * 10) + 56, 2)
            ElseIf ePick <= 25 Then
                .SetHandling(Int(Rnd() * 2) + 66, 2)
            ElseIf ePick <= 55 Then
                .SetHandling(Int(Rnd() * 2) + 68, 2)
            ElseIf ePick <= 70 Then
                .SetHandling(Int(Rnd() * 2) + 70, 2)
            ElseIf ePick <= 85 Then
                .SetHandling(Int(Rnd() * 3) + 72, 2)
            Else
                .SetHandling(Int(Rnd() * 3) + 75, 2)
            End If
            ' The scoring value must be on oPlayer before the call: 80 and up gives 9-15, 65 to 79
            ' gives 7-15, anything lower gives 2-10.
            If .GetScoring(2) >= 80 Then
                .SetDrawFoul(Int(Rnd() * 7) + 9, 2)
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(Int(Rnd() * 9) + 7, 2)
            Else
                .SetDrawFoul(Int(Rnd() * 9) + 2, 2)
            End If
            ePick = Int(Rnd() * 100) + 1
            ' 3% of guards get a wide 30-99 discipline; the rest get 70-84.
            If ePick <= 3 Then 'bad
                .SetDiscipline(Int(Rnd() * 70) + 30, 2)
            Else
                .SetDiscipline(Int(Rnd() * 15) + 70, 2)
            End If
            ePick = Int(Rnd() * 100) + 1
            ' Athletic bands: 5% give 90-99, 60% give 75-90, 30% give 65-80 and 5% give 40-65;
            ' neighbouring bands share their edge values.
            If ePick <= 5 Then 'top
                .SetAthletic(Int(Rnd() * 10) + 90, 2)
            ElseIf ePick <= 65 Then
                .SetAthletic(Int(Rnd() * 16) + 75, 2)
            ElseIf ePick <= 95 Then
                .SetAthletic(Int(Rnd() * 16) + 65, 2)
            Else
                .SetAthletic(Int(Rnd() * 26) + 40, 2)
            End If

        End With

    End Sub

End Module
