''' <summary>
''' Builds a randomly generated player by rolling against banded probability tables and writing the
''' results into the clsRecruit passed in. MakeC first draws shot preferences and rescales post,
''' jumper and perimeter so they add up to 100. It then draws the shooting ratings. Next it draws
''' five rebounding, blocking, stealing and passing shares, turns them into percentages and scales
''' them by the module field dPointsAvail. It ends with handling, foul drawing, discipline and
''' athletic ratings. Neither sType nor dPointsAvail is assigned here, so both must hold their
''' values before MakeC runs.
''' </summary>
Module modCreateRecruits
    Private sType As String
    Private dPointsAvail As Double

    ''' <summary>
    ''' Each Int(Rnd() * n) + k draw yields a whole number from k to k + n - 1, because Rnd returns
    ''' a value in [0, 1); for example, Int(Rnd() * 11) + 30 gives 30 to 40.
    ''' </summary>
    Private Sub MakeC(ByVal oPlayer As clsRecruit)
        Dim sum, rTemp, temp As Integer
        Dim rShares() As Integer = New Integer(6) {}
        Dim j As Integer

        With oPlayer
            temp = 0

            'First, establish distribution of shots
            rTemp = Int(Rnd() * 100) + 1    'Distance - Dunk
            ' This roll picks the dunk band: 1-15 gives 30-40, 16-65 gives 41-60, and 66-100 gives
            ' 60-85. Players at height 74 or below skip the roll's result and get 0.
            rTemp = Int(Rnd() * 100) + 1    'Distance - FT
            If .Height <= 74 Then 'Cannot dunk
                .PrefDunk = 0
            Else 'Can dunk
                If rTemp <= 15 Then
                    .PrefDunk = Int(Rnd() * 11) + 30
                ElseIf rTemp <= 65 Then
                    .PrefDunk = Int(Rnd() * 20) + 41
                Else
                    .PrefDunk = Int(Rnd() * 26) + 60
                End If
            End If

            ' PrefDrive is drawn from its own table but is not added to temp, so the rescaling to
            ' 100 further down leaves it on this raw scale.
            rTemp = Int(Rnd() * 100) + 1    'Distance - Drive
            If rTemp <= 3 Then
                .PrefDrive = Int(Rnd() * 10) + 0
            ElseIf rTemp <= 6 Then
                .PrefDrive = Int(Rnd() * 10) + 11
            ElseIf rTemp <= 16 Then
                .PrefDrive = Int(Rnd() * 10) + 21
            ElseIf rTemp <= 30 Then
                .PrefDrive = Int(Rnd() * 10) + 31
            ElseIf rTemp <= 52 Then
                .PrefDrive = Int(Rnd() * 10) + 41
            ElseIf rTemp <= 80 Then
                .PrefDrive = Int(Rnd() * 10) + 51
            Else
                .PrefDrive = Int(Rnd() * 20) + 61
            End If

            rTemp = Int(Rnd() * 100) + 1    'Distance - Post
            If rTemp <= 5 Then
                .PrefPost = Int(Rnd() * 6) + 14
            ElseIf rTemp <= 20 Then
                .PrefPost = Int(Rnd() * 10) + 20
            ElseIf rTemp <= 30 Then
                .PrefPost = Int(Rnd() * 3) + 30
            ElseIf rTemp <= 40 Then
                .PrefPost = Int(Rnd() * 4) + 33
            ElseIf rTemp <= 50 Then
                .PrefPost = Int(Rnd() * 4) + 37
            ElseIf rTemp <= 60 Then
                .PrefPost = Int(Rnd() * 4) + 41
            ElseIf rTemp <= 70 Then
                .PrefPost = Int(Rnd() * 5) + 45
            ElseIf rTemp <= 80 Then
                .PrefPost = Int(Rnd() * 6) + 50
            ElseIf rTemp <= 85 Then
                .PrefPost = Int(Rnd() * 4) + 56
            ElseIf rTemp <= 90 Then
                .PrefPost = Int(Rnd() * 11) + 60
            Else
                .PrefPost = Int(Rnd() * 16) + 71
            End If
            ' temp collects the raw post, jumper and perimeter weights for the rescaling below.
            ' Its smallest possible value is 14 + 5 + 0 = 19, so the divisions never divide by
            ' zero.
            temp = temp + .PrefPost

            rTemp = Int(Rnd() * 100) + 1    'Distance - Jumper
            If rTemp <= 5 Then
                .PrefJumper = Int(Rnd() * 5) + 5
            ElseIf rTemp <= 15 Then
                .PrefJumper = Int(Rnd() * 10) + 10
            ElseIf rTemp <= 25 Then
                .PrefJumper = Int(Rnd() * 6) + 20
            ElseIf rTemp <= 40 Then
                .PrefJumper = Int(Rnd() * 10) + 26
            ElseIf rTemp <= 50 Then
                .PrefJumper = Int(Rnd() * 5) + 36
            ElseIf rTemp <= 60 Then
                .PrefJumper = Int(Rnd() * 4) + 41
            ElseIf rTemp <= 75 Then
                .PrefJumper = Int(Rnd() * 5) + 45
            ElseIf rTemp <= 85 Then
                .PrefJumper = Int(Rnd() * 6) + 50
            ElseIf rTemp <= 95 Then
                .PrefJumper = Int(Rnd() * 10) + 56
            Else
                .PrefJumper = Int(Rnd() * 5) + 66
            End If
            temp = temp + .PrefJumper

            rTemp = Int(Rnd() * 100) + 1    'Distance - Perimeter
            If rTemp <= 50 Then
                .PrefPerim = 0
            ElseIf rTemp <= 65 Then
                .PrefPerim = Int(Rnd() * 5) + 1
            ElseIf rTemp <= 75 Then
                .PrefPerim = Int(Rnd() * 10) + 6
            ElseIf rTemp <= 85 Then
                .PrefPerim = Int(Rnd() * 10) + 16
            ElseIf rTemp <= 95 Then
                .PrefPerim = Int(Rnd() * 15) + 26
            Else
                .PrefPerim = Int(Rnd() * 10) + 40
            End If
            temp = temp + .PrefPerim

            ' This rescales the weights to whole percentages. For example, post 40, jumper 30 and
            ' perimeter 10 give temp 80, so post becomes Int(50) = 50 and perimeter becomes
            ' Int(12.5) = 12. Jumper takes the remainder, 38, which keeps the three summing to
            ' exactly 100 despite truncation.
            .PrefPost = Int(.PrefPost / temp * 100)
            .PrefPerim = Int(.PrefPerim / temp * 100)
            .PrefJumper = 100 - .PrefPost - .PrefPerim

            ''Get Jumper Rtng
            rTemp = Int(Rnd() * 100) + 1
            ' The jumper rating bands run 50-55, 56-60, 61-67, 68-75 and 76-85.
            If rTemp <= 10 Then
                .SetFGD(Int(Rnd() * 6) + 50, 2)
            ElseIf rTemp <= 30 Then
                .SetFGD(Int(Rnd() * 5) + 56, 2)
            ElseIf rTemp <= 58 Then
                .SetFGD(Int(Rnd() * 7) + 61, 2)
            ElseIf rTemp <= 85 Then
                .SetFGD(Int(Rnd() * 8) + 68, 2)
            Else
                .SetFGD(Int(Rnd() * 10) + 76, 2)
            End If

            ''Get Post Rtng
            rTemp = RandomRange(1, 100)
            If rTemp <= 70 Then
                .SetFGI(RandomRange(46, 55), 2)
            ElseIf rTemp <= 85 Then
                .SetFGI(RandomRange(49, 55), 2)
            ElseIf rTemp <= 95 Then
                .SetFGI(RandomRange(56, 60), 2)
            Else
                .SetFGI(RandomRange(61, 65), 2)
            End If

            ''Get Drive Rtng
            rTemp = RandomRange(1, 100)
            ' Drive ratings stay in the 31-55 range. Half of the rolls land in the lowest band,
            ' 31-35.
            If rTemp <= 50 Then
                .SetFGJ(RandomRange(31, 35), 2)
            ElseIf rTemp <= 70 Then
                .SetFGJ(RandomRange(36, 40), 2)
            ElseIf rTemp <= 89 Then
                .SetFGJ(RandomRange(41, 45), 2)
            ElseIf rTemp <= 97 Then
                .SetFGJ(RandomRange(46, 50), 2)
            Else
                .SetFGJ(RandomRange(51, 55), 2)
            End If

            '' 3fg Rtng ''
            If .PrefPerim > 0 Then
                ' This test reads the rescaled PrefPerim, so a small raw perimeter weight can
                ' truncate to 0 and send the player to the 1-3 branch. For example, a raw weight
                ' of 1 with temp 120 gives Int(0.83) = 0.
                rTemp = Int(Rnd() * 100) + 1
                If rTemp <= 0 Then
                    .SetFG3(Int(Rnd() * 5) + 1, 2)
                ElseIf rTemp <= 4 Then
                    .SetFG3(Int(Rnd() * 5) + 19, 2)
                ElseIf rTemp <= 12 Then
                    .SetFG3(Int(Rnd() * 5) + 24, 2)
                ElseIf rTemp <= 24 Then
                    .SetFG3(Int(Rnd() * 5) + 26, 2)
                ElseIf rTemp <= 32 Then
                    .SetFG3(Int(Rnd() * 5) + 29, 2)
                ElseIf rTemp <= 50 Then
                    .SetFG3(Int(Rnd() * 5) + 31, 2)
                ElseIf rTemp <= 82 Then
                    .SetFG3(Int(Rnd() * 5) + 33, 2)
                ElseIf rTemp <= 96 Then
                    .SetFG3(Int(Rnd() * 5) + 35, 2)
                Else
                    .SetFG3(Int(Rnd() * 3) + 39, 2)
                End If
            Else
                ' Players with no perimeter share get a three-point rating of only 1-3.
                .SetFG3(Int(Rnd() * 3) + 1, 2)
            End If

            '' FT Rtng
            rTemp = Int(Rnd() * 100) + 1
            ' Free-throw ratings fall in five-point-wide bands from 40 to 89. A roll of exactly
            ' 100 reaches the top band of 85-89.
            If rTemp <= 2 Then
                .SetFT(Int(Rnd() * 5) + 40, 2)
            ElseIf rTemp <= 6 Then
                .SetFT(Int(Rnd() * 5) + 45, 2)
            ElseIf rTemp <= 21 Then
                .SetFT(Int(Rnd() * 5) + 50, 2)
            ElseIf rTemp <= 30 Then
                .SetFT(Int(Rnd() * 5) + 55, 2)
            ElseIf rTemp <= 47 Then
                .SetFT(Int(Rnd() * 5) + 60, 2)
            ElseIf rTemp <= 67 Then
                .SetFT(Int(Rnd() * 5) + 65, 2)
            ElseIf rTemp <= 83 Then
                .SetFT(Int(Rnd() * 5) + 70, 2)
            ElseIf rTemp <= 94 Then
                .SetFT(Int(Rnd() * 5) + 75, 2)
            ElseIf rTemp <= 99 Then
                .SetFT(Int(Rnd() * 5) + 80, 2)
            Else
                .SetFT(Int(Rnd() * 5) + 85, 2)
            End If

            'Shares would get chosen here - select a share amount
            For j = 1 To 6
                ' rShares is indexed 1 to 6, and index 0 is never used. Index 6 is the running
                ' total for the summing loop below, so it must start at zero.
                rShares(j) = 0
            Next

            '1. Offensive Rebounding
            rTemp = Int(Rnd() * 1000) + 1
            ' On a 1-1000 roll, 159 and 841 split each share three ways: 15.9% low, 68.2% middle
            ' and 15.9% high. The same split is reused for all five shares.
            If rTemp <= 159 Then
                rShares(1) = Int(Rnd() * 76) + 85
            ElseIf rTemp <= 841 Then
                rShares(1) = Int(Rnd() * 107) + 161
            Else
                rShares(1) = Int(Rnd() * 59) + 268
            End If

            '2. Defensive Rebounding
            rTemp = Int(Rnd() * 1000) + 1
            If rTemp <= 159 Then
                rShares(2) = Int(Rnd() * 81) + 343
            ElseIf rTemp <= 841 Then
                rShares(2) = Int(Rnd() * 113) + 424
            Else
                rShares(2) = Int(Rnd() * 70) + 537
            End If

            '3. Blocking
            rTemp = Int(Rnd() * 1000) + 1
            If rTemp <= 159 Then
                rShares(3) = Int(Rnd() * 47) + 26
            ElseIf rTemp <= 841 Then
                rShares(3) = Int(Rnd() * 107) + 77
            Else
                rShares(3) = Int(Rnd() * 134) + 192
            End If

            '4. Stealing
            rTemp = Int(Rnd() * 1000) + 1
            If rTemp <= 159 Then
                rShares(4) = Int(Rnd() * 19) + 19
            ElseIf rTemp <= 841 Then
                rShares(4) = Int(Rnd() * 49) + 38
            Else
                rShares(4) = Int(Rnd() * 50) + 87
            End If

            '5. Passing
            rTemp = Int(Rnd() * 1000) + 1
            If rTemp <= 159 Then
                rShares(5) = Int(Rnd() * 40) + 21
            ElseIf rTemp <= 841 Then
                rShares(5) = Int(Rnd() * 106) + 58
            Else
                rShares(5) = Int(Rnd() * 79) + 155
            End If

            ' This sums shares 1 to 5 into rShares(6). The smallest possible total is 85 + 343 +
            ' 26 + 19 + 21 = 494, so the division that follows is never by zero.
            For j = 1 To 5
                rShares(6) = rShares(6) + rShares(j)
            Next

            'make the proportional
            For j = 1 To 5
                ' Each share becomes a truncated whole percentage of the total, so the five add up
                ' to at most 100. rShares(6) itself stays unchanged because the loop stops at 5.
                rShares(j) = Int(rShares(j) / rShares(6) * 100)
            Next

            ' Each rating is computed as percent / 100 × dPointsAvail ÷ divisor × 70 + 30, with a
            ' different divisor per skill. For example, an offensive rebounding share of 20 with
            ' dPointsAvail 10 gives 0.2 × 10 / 4.5 × 70 + 30 ≈ 61.1, which becomes 61. When
            ' dPointsAvail is 0, or the product is under 1, the result is exactly 30.
            .SetOReb(Int((rShares(1) / 100) * dPointsAvail / 4.5 * 70 + 30), 2)
            .SetDReb(Int((rShares(2) / 100) * dPointsAvail / 11 * 70 + 30), 2)
            .SetBlock(Int((rShares(3) / 100) * dPointsAvail / 3.5 * 70 + 30), 2)
            .SetSteal(Int((rShares(4) / 100) * dPointsAvail / 2.5 * 70 + 30), 2)
            .SetPassing(Int((rShares(5) / 100) * dPointsAvail / 11 * 70 + 30), 2)

            ' For "0star" and "1star" recruits, any of these five ratings left at exactly 30 is
            ' replaced by share% of a random total plus 1. The total is 50-149 for "0star" and
            ' 75-174 for "1star". For example, a share of 20 with a total of 100 gives 21. Any
            ' other sType keeps the 30s.
            If sType = "0star" Then
                sum = Int(100 * Rnd()) + 50
                If .GetOReb(2) = 30 Then .SetOReb(Int((rShares(1) / 100) * sum) + 1, 2)
                If .GetDReb(2) = 30 Then .SetDReb(Int((rShares(2) / 100) * sum) + 1, 2)
                If .GetBlock(2) = 30 Then .SetBlock(Int((rShares(3) / 100) * sum) + 1, 2)
                If .GetSteal(2) = 30 Then .SetSteal(Int((rShares(4) / 100) * sum) + 1, 2)
                If .GetPassing(2) = 30 Then .SetPassing(Int((rShares(5) / 100) * sum) + 1, 2)
            ElseIf sType = "1star" Then
                sum = Int(100 * Rnd()) + 75
                If .GetOReb(2) = 30 Then .SetOReb(Int((rShares(1) / 100) * sum) + 1, 2)
                If .GetDReb(2) = 30 Then .SetDReb(Int((rShares(2) / 100) * sum) + 1, 2)
                If .GetBlock(2) = 30 Then .SetBlock(Int((rShares(3) / 100) * sum) + 1, 2)
                If .GetSteal(2) = 30 Then .SetSteal(Int((rShares(4) / 100) * sum) + 1, 2)
                If .GetPassing(2) = 30 Then .SetPassing(Int((rShares(5) / 100) * sum) + 1, 2)
            End If

            '' Handling Rtng
            rTemp = Int(Rnd() * 100) + 1
            ' Handling ratings run from 30 to 64. The most likely band is 53-56, taken on rolls
            ' 76-90.
            If rTemp <= 5 Then
                .SetHandling(Int(Rnd() * 6) + 30, 2)
            ElseIf rTemp <= 10 Then
                .SetHandling(Int(Rnd() * 2) + 36, 2)
            ElseIf rTemp <= 25 Then
                .SetHandling(Int(Rnd() * 2) + 38, 2)
            ElseIf rTemp <= 40 Then
                .SetHandling(Int(Rnd() * 3) + 40, 2)
            ElseIf rTemp <= 55 Then
                .SetHandling(Int(Rnd() * 3) + 43, 2)
            ElseIf rTemp <= 65 Then
                .SetHandling(Int(Rnd() * 3) + 46, 2)
            ElseIf rTemp <= 75 Then
                .SetHandling(Int(Rnd() * 4) + 49, 2)
            ElseIf rTemp <= 90 Then
                .SetHandling(Int(Rnd() * 4) + 53, 2)
            ElseIf rTemp <= 95 Then
                .SetHandling(Int(Rnd() * 3) + 57, 2)
            Else
                .SetHandling(Int(Rnd() * 5) + 60, 2)
            End If

            '' Drawing Fouls Rtng
            rTemp = Int(Rnd() * 100) + 1
            ' Foul-drawing ratings stay low, between 5 and 26.
            If rTemp <= 15 Then
                .SetDrawFoul(Int(Rnd() * 5) + 5, 2)
            ElseIf rTemp <= 45 Then
                .SetDrawFoul(Int(Rnd() * 5) + 10, 2)
            ElseIf rTemp <= 85 Then
                .SetDrawFoul(Int(Rnd() * 5) + 15, 2)
            Else
                .SetDrawFoul(Int(Rnd() * 7) + 20, 2)
            End If

            '' Discipline Rtng
            rTemp = Int(Rnd() * 100) + 1
            ' Only 3% of players get the wide discipline range of 30-99. Everyone else falls in
            ' 45-64.
            If rTemp <= 3 Then
                .SetDiscipline(Int(Rnd() * 70) + 30, 2)
            Else
                .SetDiscipline(Int(Rnd() * 20) + 45, 2)
            End If

            '' Athletic Rtng
            rTemp = Int(Rnd() * 100) + 1
            ' Athletic ratings come from four bands: 1% get 85-94, 14% get 75-89, 45% get 60-75
            ' and 40% get 40-60.
            If rTemp <= 1 Then
                .SetAthletic(Int(Rnd() * 10) + 85, 2)
            ElseIf rTemp <= 15 Then
                .SetAthletic(Int(Rnd() * 15) + 75, 2)
            ElseIf rTemp <= 60 Then
                .SetAthletic(Int(Rnd() * 16) + 60, 2)
            Else
                .SetAthletic(Int(Rnd() * 21) + 40, 2)
            End If
        End With
    End Sub
End Module
