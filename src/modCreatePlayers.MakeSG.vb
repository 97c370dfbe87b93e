' Fills the module-level oPlayer with random shot-selection preferences and skill ratings. Each
' value comes from rolling a percentile and picking a band, and each band has its own value range.
' Control runs straight through in this order: preferences, with post, jumper and perimeter turned
' into shares of 100; then the shooting setters; then rebound, block, steal and passing ratings
' sized from dPointsAvail and adjusted by the module-level sType; then handling, draw foul,
' discipline and athleticism. The draw-foul step reads the player's scoring rating, which this
' method never sets, so that rating must be in place before MakeSG runs. Every setter is passed 2
' as its second argument.
Partial Module modCreatePlayers
    Private Sub MakeSG()
        Dim iPickType As Integer
        Dim iTotal As Integer
        Dim iTarget(6) As Integer
        Dim index As Integer
        Dim scale As Integer
        With oPlayer
            iTotal = 0
            iPickType = RandomRange(1, 100)
            ' Players 74 or shorter get no dunk preference. Taller ones get 31 to 42, since
            ' Int(Rnd() * 12) spans 0 to 11.
            If .Height <= 74 Then
                .PrefDunk = 0
            Else
                .PrefDunk = CInt(Int(Rnd() * 12) + 31)
            End If
            ' Rolls of 1-15 give 1-10, rolls up to 53 give 11-20, up to 83 give 21-30, up to 97
            ' give 31-40, and the rest give 41-45. PrefDrive is never added to iTotal, so it stays
            ' a raw value rather than a share.
            iPickType = RandomRange(1, 100)
            If iPickType <= 15 Then
                .PrefDrive = CInt(Int(Rnd() * 10) + 1)
            ElseIf iPickType <= 53 Then
                .PrefDrive = CInt(Int(Rnd() * 10) + 11)
            ElseIf iPickType <= 83 Then
                .PrefDrive = CInt(Int(Rnd() * 10) + 21)
            ElseIf iPickType <= 97 Then
                .PrefDrive = CInt(Int(Rnd() * 10) + 31)
            Else
                .PrefDrive = CInt(Int(Rnd() * 5) + 41)
            End If
            ' A quarter of rolls leave PrefPost at zero. The higher bands get rarer and wider,
            ' topping out at 16-35 for rolls of 99 or 100.
            iPickType = RandomRange(1, 100)
            If iPickType <= 25 Then
                .PrefPost = 0
            ElseIf iPickType <= 60 Then
                .PrefPost = CInt(Int(Rnd() * 2) + 1)
            ElseIf iPickType <= 80 Then
                .PrefPost = CInt(Int(Rnd() * 2) + 3)
            ElseIf iPickType <= 90 Then
                .PrefPost = CInt(Int(Rnd() * 2) + 5)
            ElseIf iPickType <= 95 Then
                .PrefPost = CInt(Int(Rnd() * 4) + 7)
            ElseIf iPickType <= 98 Then
                .PrefPost = CInt(Int(Rnd() * 4) + 11)
            Else
                .PrefPost = CInt(Int(Rnd() * 20) + 16)
            End If
            iTotal = iTotal + .PrefPost
            ' Jumper preference is always 20 to 75, so iTotal is at least 20 by the time it is
            ' used as a divisor below.
            iPickType = RandomRange(1, 100)
            If iPickType <= 5 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 20)
            ElseIf iPickType <= 10 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 25)
            ElseIf iPickType <= 15 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 30)
            ElseIf iPickType <= 25 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 35)
            ElseIf iPickType <= 40 Then
                .PrefJumper = CInt(Int(Rnd() * 6) + 40)
            ElseIf iPickType <= 55 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 46)
            ElseIf iPickType <= 65 Then
                .PrefJumper = CInt(Int(Rnd() * 4) + 51)
            ElseIf iPickType <= 75 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 55)
            ElseIf iPickType <= 85 Then
                .PrefJumper = CInt(Int(Rnd() * 4) + 60)
            ElseIf iPickType <= 90 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 64)
            ElseIf iPickType <= 95 Then
                .PrefJumper = CInt(Int(Rnd() * 3) + 69)
            Else
                .PrefJumper = CInt(Int(Rnd() * 4) + 72)
            End If
            iTotal = iTotal + .PrefJumper
            ' Raw perimeter values run from 1 to 50.
            iPickType = RandomRange(1, 100)
            If iPickType <= 5 Then
                .PrefPerim = CInt(Int(Rnd() * 5) + 1)
            ElseIf iPickType <= 15 Then
                .PrefPerim = CInt(Int(Rnd() * 4) + 6)
            ElseIf iPickType <= 25 Then
                .PrefPerim = CInt(Int(Rnd() * 6) + 10)
            ElseIf iPickType <= 35 Then
                .PrefPerim = CInt(Int(Rnd() * 5) + 16)
            ElseIf iPickType <= 45 Then
                .PrefPerim = CInt(Int(Rnd() * 4) + 21)
            ElseIf iPickType <= 55 Then
                .PrefPerim = CInt(Int(Rnd() * 4) + 24)
            ElseIf iPickType <= 65 Then
                .PrefPerim = CInt(Int(Rnd() * 3) + 28)
            ElseIf iPickType <= 80 Then
                .PrefPerim = CInt(Int(Rnd() * 5) + 31)
            ElseIf iPickType <= 90 Then
                .PrefPerim = CInt(Int(Rnd() * 5) + 36)
            Else
                .PrefPerim = CInt(Int(Rnd() * 10) + 41)
            End If
            iTotal = iTotal + .PrefPerim
            ' Post and perimeter become truncated percentages of the three raw values, and jumper
            ' takes whatever is left, so the three always sum to 100. Example: post 3, jumper 50
            ' and perimeter 30 give a total of 83. Post becomes Int(3.61) = 3, perimeter becomes
            ' Int(36.14) = 36, and jumper becomes 100 - 3 - 36 = 61.
            .PrefPost = CInt(Int((.PrefPost / iTotal) * 100))
            .PrefPerim = CInt(Int((.PrefPerim / iTotal) * 100))
            .PrefJumper = 100 - .PrefPost - .PrefPerim
            'Set FG Range
            iPickType = RandomRange(1, 100)
            ' Percentile bands for SetFGD: 10% land on 40-50, 32% on 51-60, 24% on 61-65, 25% on
            ' 66-75 and 9% on 76-85.
            If iPickType <= 10 Then
                .SetFGD(CInt(Int(Rnd() * 11) + 40), 2)
            ElseIf iPickType <= 42 Then
                .SetFGD(CInt(Int(Rnd() * 10) + 51), 2)
            ElseIf iPickType <= 66 Then
                .SetFGD(CInt(Int(Rnd() * 5) + 61), 2)
            ElseIf iPickType <= 91 Then
                .SetFGD(CInt(Int(Rnd() * 10) + 66), 2)
            Else
                .SetFGD(CInt(Int(Rnd() * 10) + 76), 2)
            End If
            iPickType = RandomRange(1, 100)
            ' Most rolls (73%) take RandomRange(41, 45). The rarer bands climb to RandomRange(61,
            ' 65) for the top 4%.
            If iPickType <= 73 Then
                .SetFGI(RandomRange(41, 45), 2)
            ElseIf iPickType <= 89 Then
                .SetFGI(RandomRange(46, 55), 2)
            ElseIf iPickType <= 96 Then
                .SetFGI(RandomRange(56, 60), 2)
            Else
                .SetFGI(RandomRange(61, 65), 2)
            End If
            iPickType = RandomRange(1, 100)
            If iPickType <= 20 Then
                .SetFGJ(RandomRange(31, 35), 2)
            ElseIf iPickType <= 65 Then
                .SetFGJ(RandomRange(36, 40), 2)
            ElseIf iPickType <= 90 Then
                .SetFGJ(RandomRange(41, 45), 2)
            ElseIf iPickType <= 97 Then
                .SetFGJ(RandomRange(46, 50), 2)
            Else
                .SetFGJ(RandomRange(51, 55), 2)
            End If
            ' This tests the normalised share, not the raw draw, so it can fail even though the
            ' raw perimeter value was at least 1. For example, a raw 1 against a total of 160
            ' gives Int(0.625) = 0. Such a player gets a SetFG3 value of only 1-3 instead of
            ' 28-45.
            If .PrefPerim > 0 Then
                iPickType = RandomRange(1, 100)
                If iPickType <= 4 Then
                    .SetFG3(CInt(Int(Rnd() * 3) + 28), 2)
                ElseIf iPickType <= 24 Then
                    .SetFG3(CInt(Int(Rnd() * 5) + 30), 2)
                ElseIf iPickType <= 49 Then
                    .SetFG3(CInt(Int(Rnd() * 3) + 35), 2)
                ElseIf iPickType <= 70 Then
                    .SetFG3(CInt(Int(Rnd() * 4) + 37), 2)
                Else
                    .SetFG3(CInt(Int(Rnd() * 6) + 40), 2)
                End If
            Else
                .SetFG3(CInt(Int(Rnd() * 3) + 1), 2)
            End If
            ' Free-throw values span 60-94, and 57% of rolls land in 75-84.
            iPickType = RandomRange(1, 100)
            If iPickType <= 3 Then
                .SetFT(CInt(Int(Rnd() * 5) + 60), 2)
            ElseIf iPickType <= 6 Then
                .SetFT(CInt(Int(Rnd() * 5) + 65), 2)
            ElseIf iPickType <= 26 Then
                .SetFT(CInt(Int(Rnd() * 5) + 70), 2)
            ElseIf iPickType <= 50 Then
                .SetFT(CInt(Int(Rnd() * 5) + 75), 2)
            ElseIf iPickType <= 83 Then
                .SetFT(CInt(Int(Rnd() * 5) + 80), 2)
            ElseIf iPickType <= 98 Then
                .SetFT(CInt(Int(Rnd() * 5) + 85), 2)
            Else
                .SetFT(CInt(Int(Rnd() * 5) + 90), 2)
            End If
            'Set values for reb, blocks, passing, and steals
            For index = 1 To 6
                iTarget(index) = 0
            Next index
            ' Rolls from 1 to 1000 split about 16/68/16 into a low, middle and high band for each
            ' of the five raw targets. The ranges differ per stat; for example, offensive rebounds
            ' use 24-47, 48-114 or 115-208.
            iPickType = CInt(Int(Rnd() * 1000) + 1)
            If iPickType <= 159 Then
                iTarget(1) = CInt(Int(Rnd() * 24) + 24)
            ElseIf iPickType <= 841 Then
                iTarget(1) = CInt(Int(Rnd() * 67) + 48)
            Else
                iTarget(1) = CInt(Int(Rnd() * 94) + 115)
            End If
            iPickType = CInt(Int(Rnd() * 1000) + 1)
            If iPickType <= 159 Then
                iTarget(2) = CInt(Int(Rnd() * 61) + 269)
            ElseIf iPickType <= 841 Then
                iTarget(2) = CInt(Int(Rnd() * 143) + 330)
            Else
                iTarget(2) = CInt(Int(Rnd() * 92) + 473)
            End If
            iPickType = CInt(Int(Rnd() * 1000) + 1)
            If iPickType <= 159 Then
                iTarget(3) = CInt(Int(Rnd() * 24) + 0)
            ElseIf iPickType <= 841 Then
                iTarget(3) = CInt(Int(Rnd() * 56) + 24)
            Else
                iTarget(3) = CInt(Int(Rnd() * 40) + 80)
            End If
            iPickType = CInt(Int(Rnd() * 1000) + 1)
            If iPickType <= 159 Then
                iTarget(4) = CInt(Int(Rnd() * 39) + 60)
            ElseIf iPickType <= 841 Then
                iTarget(4) = CInt(Int(Rnd() * 69) + 99)
            Else
                iTarget(4) = CInt(Int(Rnd() * 49) + 168)
            End If
            iPickType = CInt(Int(Rnd() * 1000) + 1)
            If iPickType <= 159 Then
                iTarget(5) = CInt(Int(Rnd() * 109) + 110)
            ElseIf iPickType <= 841 Then
                iTarget(5) = CInt(Int(Rnd() * 159) + 220)
            Else
                iTarget(5) = CInt(Int(Rnd() * 65) + 379)
            End If
            ' iTarget(6) collects the sum of the five raw targets, and slot 0 is never used. The
            ' sum is always at least 269 because the second target never falls below that.
            For index = 1 To 5
                iTarget(6) = iTarget(6) + iTarget(index)
            Next index
            ' Each target becomes a truncated whole-number percent of that sum, so together they
            ' can fall a few points short of 100. Example: raw values 80, 400, 50, 130 and 300 sum
            ' to 960 and become 8, 41, 5, 13 and 31, which total 98.
            For index = 1 To 5
                iTarget(index) = CInt(Int(iTarget(index) / iTarget(6) * 100))
            Next index
            ' Each rating is 30 plus 70 times the stat's share of dPointsAvail divided by a
            ' per-stat divisor, then truncated. With dPointsAvail at 20 and an offensive-rebound
            ' share of 8, 0.08 * 20 / 4.5 = 0.356, times 70 is 24.9, giving 54. A zero share
            ' leaves exactly 30.
            .SetOReb(CInt(Int(((iTarget(1) / 100) * dPointsAvail / 4.5) * 70 + 30)), 2)
            .SetDReb(CInt(Int(((iTarget(2) / 100) * dPointsAvail / 11) * 70 + 30)), 2)
            .SetBlock(CInt(Int(((iTarget(3) / 100) * dPointsAvail / 3.5) * 70 + 30)), 2)
            .SetSteal(CInt(Int(((iTarget(4) / 100) * dPointsAvail / 2.5) * 70 + 30)), 2)
            .SetPassing(CInt(Int(((iTarget(5) / 100) * dPointsAvail / 11) * 70 + 30)), 2)
            'Add points to get basic players to the right level
            If sType = "sub0star" Then
                scale = CInt(Int(100 * Rnd()) + 25)
                .SetOReb(CInt(Int((iTarget(1) / 100) * scale) + 1), 2)
                .SetDReb(CInt(Int((iTarget(2) / 100) * scale) + 1), 2)
                .SetBlock(CInt(Int((iTarget(3) / 100) * scale) + 1), 2)
                .SetSteal(CInt(Int((iTarget(4) / 100) * scale) + 1), 2)
                .SetPassing(CInt(Int((iTarget(5) / 100) * scale) + 1), 2)
            ElseIf sType = "0star" Then
                scale = CInt(Int(100 * Rnd()) + 50)
                If .GetOReb(2) = 30 Then .SetOReb(CInt(Int((iTarget(1) / 100) * scale) + 1), 2)
                If .GetDReb(2) = 30 Then .SetDReb(CInt(Int((iTarget(2) / 100) * scale) + 1), 2)
                If .GetBlock(2) = 30 Then .SetBlock(CInt(Int((iTarget(3) / 100) * scale) + 1), 2)
                If .GetSteal(2) = 30 Then .SetSteal(CInt(Int((iTarget(4) / 100) * scale) + 1), 2)
                If .GetPassing(2) = 30 Then .SetPassing(CInt(Int((iTarget(5) / 100) * scale) + 1), 2)
            ElseIf sType = "1star" Then
                scale = CInt(Int(100 * Rnd()) + 75)
                If .GetOReb(2) = 30 Then .SetOReb(CInt(Int((iTarget(1) / 100) * scale) + 1), 2)
                If .GetDReb(2) = 30 Then .SetDReb(CInt(Int((iTarget(2) / 100) * scale) + 1), 2)
                If .GetBlock(2) = 30 Then .SetBlock(CInt(Int((iTarget(3) / 100) * scale) + 1), 2)
                If .GetSteal(2) = 30 Then .SetSteal(CInt(Int((iTarget(4) / 100) * scale) + 1), 2)
                If .GetPassing(2) = 30 Then .SetPassing(CInt(Int((iTarget(5) / 100) * scale) + 1), 2)
            End If
            'Set values for handling, draw foul, and defense
            iPickType = RandomRange(1, 100)
            ' Handling runs from 44 to 76 across ten bands, each two to four values wide.
            If iPickType <= 5 Then
                .SetHandling(CInt(Int(Rnd() * 3) + 44), 2)
            ElseIf iPickType <= 15 Then
                .SetHandling(CInt(Int(Rnd() * 3) + 47), 2)
            ElseIf iPickType <= 30 Then
                .SetHandling(CInt(Int(Rnd() * 3) + 50), 2)
            ElseIf iPickType <= 40 Then
                .SetHandling(CInt(Int(Rnd() * 4) + 53), 2)
            ElseIf iPickType <= 50 Then
                .SetHandling(CInt(Int(Rnd() * 2) + 57), 2)
            ElseIf iPickType <= 65 Then
                .SetHandling(CInt(Int(Rnd() * 3) + 59), 2)
            ElseIf iPickType <= 75 Then
                .SetHandling(CInt(Int(Rnd() * 4) + 62), 2)
            ElseIf iPickType <= 85 Then
                .SetHandling(CInt(Int(Rnd() * 3) + 66), 2)
            ElseIf iPickType <= 95 Then
                .SetHandling(CInt(Int(Rnd() * 4) + 69), 2)
            Else
                .SetHandling(CInt(Int(Rnd() * 4) + 73), 2)
            End If
            ' Uses the scoring rating already stored on the player. A rating of 80 or more gives
            ' draw foul 9-15, 65-79 gives 7-15, and anything lower gives 3-11.
            If .GetScoring(2) >= 80 Then
                .SetDrawFoul(CInt(Int(Rnd() * 7) + 9), 2)
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(CInt(Int(Rnd() * 9) + 7), 2)
            Else
                .SetDrawFoul(CInt(Int(Rnd() * 9) + 3), 2)
            End If
            iPickType = RandomRange(1, 100)
            ' 3% of players get discipline anywhere from 30 to 99, and the rest fall in 70-84.
            If iPickType <= 3 Then
                .SetDiscipline(CInt(Int(Rnd() * 70) + 30), 2)
            Else
                .SetDiscipline(CInt(Int(Rnd() * 15) + 70), 2)
            End If
            iPickType = RandomRange(1, 100)
            ' The athletic bands overlap: 75-90 for 62% of rolls, 65-80 for 25%, 90-99 for the top
            ' 8% and 40-65 for the last 5%.
            If iPickType <= 8 Then
                .SetAthletic(CInt(Int(Rnd() * 10) + 90), 2)
            ElseIf iPickType <= 70 Then
                .SetAthletic(CInt(Int(Rnd() * 16) + 75), 2)
            ElseIf iPickType <= 95 Then
                .SetAthletic(CInt(Int(Rnd() * 16) + 65), 2)
            Else
                .SetAthletic(CInt(Int(Rnd() * 26) + 40), 2)
            End If
        End With
    End Sub
End Module
