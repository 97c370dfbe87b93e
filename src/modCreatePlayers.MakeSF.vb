Partial Module modCreatePlayers

    ''' <summary>
    ''' Builds a small forward's profile on oPlayer: shot preferences first, then slot 2 ratings
    ''' drawn from banded rolls. Most bands take RandomRange(1, 100) as a percentile and then pick
    ''' inside the band with Int(Rnd() * n) + k, where Rnd is below 1. It reads oPlayer.Height, the
    ''' slot 2 scoring rating and the non-local sType and dPointsAvail, so all of these must be set
    ''' before the call.
    ''' </summary>
    Private Sub MakeSF()

        Dim i, dTemp As Integer
        ' Slots 1 to 5 hold the offensive rebound, defensive rebound, block, steal and assist
        ' rolls, which are later replaced by percentage shares. Slot 6 holds their raw sum.
        Dim iResults(6) As Integer
        Dim dTotal As Integer
        ' Pool size for the star-type overrides near the end. It is only set on those branches.
        Dim scale As Integer

        With oPlayer
            'Calculate preferences (make sure total adds to 100)
            dTotal = 0
            dTemp = RandomRange(1, 100)

            ' Players with a height of 74 or less never get a dunk preference.
            If .Height <= 74 Then
                .PrefDunk = 0
            Else
                ' Int(Rnd() * n) + k yields k to k + n - 1, so this gives 32 to 50.
                .PrefDunk = CInt(Int(Rnd() * 19) + 32)
            End If
            ' Drive uses five percentile bands: 14% get 1 to 10, 34% get 11 to 20, 31% get 21 to
            ' 30, 16% get 31 to 40 and 5% get 41 to 45. Drive and dunk are not added to dTotal, so
            ' they stay outside the split that adds to 100.
            dTemp = RandomRange(1, 100)
            If dTemp <= 14 Then
                .PrefDrive = Int(Rnd() * 10) + 1
            ElseIf dTemp <= 48 Then
                .PrefDrive = Int(Rnd() * 10) + 11
            ElseIf dTemp <= 79 Then
                .PrefDrive = Int(Rnd() * 10) + 21
            ElseIf dTemp <= 95 Then
                .PrefDrive = Int(Rnd() * 10) + 31
            Else
                .PrefDrive = Int(Rnd() * 5) + 41
            End If

            ' Post bands overlap at their edges: 1-3, 1-5, 3-9, 8-11, 12-17, 18-22, 23-27, 28-37
            ' and 38-47. The first three bands cover 55% of rolls, so over half land at 9 or less.
            dTemp = RandomRange(1, 100)
            If dTemp <= 5 Then
                .PrefPost = CInt(Int(Rnd() * 3) + 1)
            ElseIf dTemp <= 35 Then
                .PrefPost = CInt(Int(Rnd() * 5) + 1)
            ElseIf dTemp <= 55 Then
                .PrefPost = CInt(Int(Rnd() * 7) + 3)
            ElseIf dTemp <= 70 Then
                .PrefPost = CInt(Int(Rnd() * 4) + 8)
            ElseIf dTemp <= 80 Then
                .PrefPost = CInt(Int(Rnd() * 6) + 12)
            ElseIf dTemp <= 85 Then
                .PrefPost = CInt(Int(Rnd() * 5) + 18)
            ElseIf dTemp <= 90 Then
                .PrefPost = CInt(Int(Rnd() * 5) + 23)
            ElseIf dTemp <= 95 Then
                .PrefPost = CInt(Int(Rnd() * 10) + 28)
            Else
                .PrefPost = CInt(Int(Rnd() * 10) + 38)
            End If
            ' dTotal sums only the raw post, jumper and perimeter values, which the scaling below
            ' turns into shares.
            dTotal += .PrefPost

            'Jumper
            dTemp = RandomRange(1, 100)
            ' The raw jumper value runs from 22 to 72 but only feeds dTotal, because PrefJumper is
            ' overwritten below with the remainder after scaling. Its minimum of 22 keeps dTotal
            ' above zero for the divisions.
            If dTemp <= 5 Then
                .PrefJumper = CInt(Int(Rnd() * 8) + 22)
            ElseIf dTemp <= 10 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 30)
            ElseIf dTemp <= 20 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 35)
            ElseIf dTemp <= 40 Then
                .PrefJumper = CInt(Int(Rnd() * 6) + 40)
            ElseIf dTemp <= 55 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 46)
            ElseIf dTemp <= 70 Then
                .PrefJumper = CInt(Int(Rnd() * 4) + 51)
            ElseIf dTemp <= 80 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 55)
            ElseIf dTemp <= 90 Then
                .PrefJumper = CInt(Int(Rnd() * 4) + 60)
            ElseIf dTemp <= 95 Then
                .PrefJumper = CInt(Int(Rnd() * 5) + 64)
            Else
                .PrefJumper = CInt(Int(Rnd() * 4) + 69)
            End If
            dTotal += .PrefJumper

            'Perimeter
            dTemp = RandomRange(1, 100)
            ' Perimeter bands span 0 to 61. A roll of 15 or less gives 0 to 5, which can truncate
            ' to 0 after scaling and trigger the token three-point branch further down.
            If dTemp <= 15 Then
                .PrefPerim = CInt(Int(Rnd() * 6) + 0)
            ElseIf dTemp <= 25 Then
                .PrefPerim = CInt(Int(Rnd() * 4) + 6)
            ElseIf dTemp <= 40 Then
                .PrefPerim = CInt(Int(Rnd() * 6) + 10)
            ElseIf dTemp <= 50 Then
                .PrefPerim = CInt(Int(Rnd() * 5) + 16)
            ElseIf dTemp <= 60 Then
                .PrefPerim = CInt(Int(Rnd() * 4) + 21)
            ElseIf dTemp <= 70 Then
                .PrefPerim = CInt(Int(Rnd() * 8) + 24)
            ElseIf dTemp <= 85 Then
                .PrefPerim = CInt(Int(Rnd() * 4) + 32)
            ElseIf dTemp <= 90 Then
                .PrefPerim = CInt(Int(Rnd() * 5) + 36)
            ElseIf dTemp <= 98 Then
                ' This range of 36 to 45 overlaps the band above it, so perimeter values from 36
                ' to 40 can come from either branch.
                .PrefPerim = CInt(Int(Rnd() * 10) + 36)
            Else
                .PrefPerim = CInt(Int(Rnd() * 16) + 46)
            End If
            dTotal += .PrefPerim

            'Scale down post and perimeter values
            .PrefPost = CInt(Int(CDbl(.PrefPost) / CDbl(dTotal) * 100))
            ' Both shares truncate, and PrefJumper takes whatever is left. Example: post 10,
            ' jumper 50 and perimeter 20 give dTotal 80, so post becomes Int(12.5) = 12, perimeter
            ' becomes 25 and jumper becomes 100 - 12 - 25 = 63.
            .PrefPerim = CInt(Int(CDbl(.PrefPerim) / CDbl(dTotal) * 100))

            'Make sure values add to 100
            .PrefJumper = 100 - .PrefPost - .PrefPerim

            'Percentage spots
            dTemp = RandomRange(1, 100)
            ' Inside shooting is drawn into slot 2: 17% get 50 to 55, 24% get 56 to 60, 20% get 61
            ' to 65, 35% get 66 to 75 and 4% get 76 to 85.
            If dTemp <= 17 Then
                .SetFGD(CInt(Int(Rnd() * 6) + 50), 2)
            ElseIf dTemp <= 41 Then
                .SetFGD(CInt(Int(Rnd() * 5) + 56), 2)
            ElseIf dTemp <= 61 Then
                .SetFGD(CInt(Int(Rnd() * 5) + 61), 2)
            ElseIf dTemp <= 96 Then
                .SetFGD(CInt(Int(Rnd() * 10) + 66), 2)
            Else
                .SetFGD(CInt(Int(Rnd() * 10) + 76), 2)
            End If
            dTemp = RandomRange(1, 100)
            ' These bands pick their value with RandomRange, not the Int(Rnd()) form used
            ' elsewhere, and 68% of rolls fall in the lowest band, which starts at 41.
            If dTemp <= 68 Then
                .SetFGI(RandomRange(41, 45), 2)
            ElseIf dTemp <= 84 Then
                .SetFGI(RandomRange(46, 55), 2)
            ElseIf dTemp <= 92 Then
                .SetFGI(RandomRange(56, 60), 2)
            Else
                .SetFGI(RandomRange(61, 65), 2)
            End If

            dTemp = RandomRange(1, 100)
            ' Jump shooting clusters low: 46% of rolls start at 31, 31% at 36, 16% at 41, 5% at 46
            ' and 2% at 51.
            If dTemp <= 46 Then
                .SetFGJ(RandomRange(31, 35), 2)
            ElseIf dTemp <= 77 Then
                .SetFGJ(RandomRange(36, 40), 2)
            ElseIf dTemp <= 93 Then
                .SetFGJ(RandomRange(41, 45), 2)
            ElseIf dTemp <= 98 Then
                .SetFGJ(RandomRange(46, 50), 2)
            Else
                .SetFGJ(RandomRange(51, 55), 2)
            End If

            ' After scaling, a small perimeter roll can truncate to 0. Such a player only gets a
            ' token three-point rating of 1 to 3.
            If .PrefPerim > 0 Then
                ' Three-point bands overlap at 30, 37 and 40 and together span 28 to 45.
                dTemp = RandomRange(1, 100)
                If dTemp <= 4 Then
                    .SetFG3(CInt(Int(Rnd() * 3) + 28), 2)
                ElseIf dTemp <= 24 Then
                    .SetFG3(CInt(Int(Rnd() * 5) + 30), 2)
                ElseIf dTemp <= 49 Then
                    .SetFG3(CInt(Int(Rnd() * 3) + 35), 2)
                ElseIf dTemp <= 70 Then
                    .SetFG3(CInt(Int(Rnd() * 4) + 37), 2)
                Else
                    .SetFG3(CInt(Int(Rnd() * 6) + 40), 2)
                End If
            Else
                .SetFG3(Int(Rnd() * 3) + 1, 2)
            End If

            ' Free throws step in bands of five from 55 to 89. Rolls of 37 to 69, a third of the
            ' range, land at 75 to 79.
            dTemp = RandomRange(1, 100)
            If dTemp <= 2 Then
                .SetFT(CInt(Int(Rnd() * 5) + 55), 2)
            ElseIf dTemp <= 7 Then
                .SetFT(CInt(Int(Rnd() * 5) + 60), 2)
            ElseIf dTemp <= 17 Then
                .SetFT(CInt(Int(Rnd() * 5) + 65), 2)
            ElseIf dTemp <= 36 Then
                .SetFT(CInt(Int(Rnd() * 5) + 70), 2)
            ElseIf dTemp <= 69 Then
                .SetFT(CInt(Int(Rnd() * 5) + 75), 2)
            ElseIf dTemp <= 94 Then
                .SetFT(CInt(Int(Rnd() * 5) + 80), 2)
            Else
                .SetFT(CInt(Int(Rnd() * 5) + 85), 2)
            End If

            ' iResults(6) is built up with +=, so every slot must start at zero. Slot 0 is never
            ' used.
            For i = 1 To 6
                iResults(i) = 0
            Next

            ' Each roll from 1 to 1000 splits into bands of 15.9%, 68.2% and 15.9% for low, middle
            ' and high values.
            dTemp = CInt(Int(Rnd() * 1000) + 1) 'Off Reb
            ' Offensive rebound raws use a low band of 39 to 64, a middle band of 65 to 165 and a
            ' high band of 166 to 286. The bands join, so every value from 39 to 286 can occur.
            If dTemp <= 159 Then
                iResults(1) = CInt(Int(Rnd() * 26) + 39)
            ElseIf dTemp <= 841 Then
                iResults(1) = CInt(Int(Rnd() * 101) + 65)
            Else
                iResults(1) = CInt(Int(Rnd() * 121) + 166)
            End If
            ' Defensive rebound raws run from 319 to 630, the highest of the five ranges.
            dTemp = CInt(Int(Rnd() * 1000) + 1) 'Def Reb
            If dTemp <= 159 Then
                iResults(2) = CInt(Int(Rnd() * 86) + 319)
            ElseIf dTemp <= 841 Then
                iResults(2) = CInt(Int(Rnd() * 135) + 405)
            Else
                iResults(2) = CInt(Int(Rnd() * 91) + 540)
            End If
            ' Block raws start at 0. The high band begins at 103, so raw values 98 to 102 cannot
            ' occur.
            dTemp = CInt(Int(Rnd() * 1000) + 1) 'Blk
            If dTemp <= 159 Then
                iResults(3) = CInt(Int(Rnd() * 24) + 0)
            ElseIf dTemp <= 841 Then
                iResults(3) = CInt(Int(Rnd() * 74) + 24)
            Else
                iResults(3) = CInt(Int(Rnd() * 116) + 103)
            End If
            ' Steal raws run from 40 to 220 across three contiguous bands.
            dTemp = CInt(Int(Rnd() * 1000) + 1) 'Stl
            If dTemp <= 159 Then
                iResults(4) = CInt(Int(Rnd() * 39) + 40)
            ElseIf dTemp <= 841 Then
                iResults(4) = CInt(Int(Rnd() * 83) + 79)
            Else
                iResults(4) = CInt(Int(Rnd() * 59) + 162)
            End If
            ' The assist bands overlap: the middle band (131 to 268) and the high band (254 to
            ' 375) share 254 to 268.
            dTemp = CInt(Int(Rnd() * 1000) + 1) 'Ast
            If dTemp <= 159 Then
                iResults(5) = CInt(Int(Rnd() * 73) + 66)
            ElseIf dTemp <= 841 Then
                iResults(5) = CInt(Int(Rnd() * 138) + 131)
            Else
                iResults(5) = CInt(Int(Rnd() * 122) + 254)
            End If

            ' Example: raws of 100, 450, 50, 100 and 200 sum to 900. The loop below turns them
            ' into shares of 11, 50, 5, 11 and 22, which add to 99.
            For i = 1 To 5
                iResults(6) += iResults(i)
            Next

            For i = 1 To 5
                ' Each stat becomes its whole-percent share of the combined total, truncated, so
                ' the five shares can add to slightly less than 100. The total is never zero
                ' because defensive rebounding is at least 319.
                iResults(i) = CInt(Int(CDbl(iResults(i)) / CDbl(iResults(6)) * 100))
            Next i

            ' Each rating is the stat's share times dPointsAvail divided by a per-stat weight,
            ' scaled by 70, with a floor of 30. For example, a defensive rebound share of 40 with
            ' dPointsAvail 22 gives 0.4 * 22 / 11 * 70 = 56, which becomes 86.
            .SetOReb(CInt(Int((CDbl(iResults(1)) / 100 * dPointsAvail / 4.5 * 70) + 30)), 2)
            .SetDReb(CInt(Int((CDbl(iResults(2)) / 100 * dPointsAvail / 11 * 70) + 30)), 2)
            .SetBlock(CInt(Int((CDbl(iResults(3)) / 100 * dPointsAvail / 3.5 * 70) + 30)), 2)
            .SetSteal(CInt(Int((CDbl(iResults(4)) / 100 * dPointsAvail / 2.5 * 70) + 30)), 2)
            .SetPassing(CInt(Int((CDbl(iResults(5)) / 100 * dPointsAvail / 11 * 70) + 30)), 2)

            ' For "sub0star", all five ratings from the block above are replaced by the share of a
            ' random 25 to 124 pool plus 1. A share of 20 with scale 100 gives 21.
            If sType = "sub0star" Then
                ' Unlike the 0star and 1star branches, this one replaces every rating, including
                ' those above the floor of 30. A stat with a share of 0 ends at a rating of 1.
                scale = CInt(Int(100 * Rnd()) + 25)
                .SetOReb(CInt(Int(iResults(1) / 100 * scale) + 1), 2)
                .SetDReb(CInt(Int(iResults(2) / 100 * scale) + 1), 2)
                .SetBlock(CInt(Int(iResults(3) / 100 * scale) + 1), 2)
                .SetSteal(CInt(Int(iResults(4) / 100 * scale) + 1), 2)
                .SetPassing(CInt(Int(iResults(5) / 100 * scale) + 1), 2)
            ElseIf sType = "0star" Then
                ' For 0star the pool is 50 to 149. Only ratings that read back as 30 are replaced,
                ' which is the floor the formulas above give when the scaled share is under 1.
                ' Higher ratings are kept.
                scale = CInt(Int(100 * Rnd()) + 50)
                If .GetOReb(2) = 30 Then .SetOReb(CInt(Int(iResults(1) / 100 * scale) + 1), 2)
                If .GetDReb(2) = 30 Then .SetDReb(CInt(Int(iResults(2) / 100 * scale) + 1), 2)
                If .GetBlock(2) = 30 Then .SetBlock(CInt(Int(iResults(3) / 100 * scale) + 1), 2)
                If .GetSteal(2) = 30 Then .SetSteal(CInt(Int(iResults(4) / 100 * scale) + 1), 2)
                If .GetPassing(2) = 30 Then .SetPassing(CInt(Int(iResults(5) / 100 * scale) + 1), 2)
            ElseIf sType = "1star" Then
                ' 1star follows the same rule with a pool of 75 to 174. Any other sType keeps the
                ' formula ratings unchanged.
                scale = CInt(Int(100 * Rnd()) + 75)
                If .GetOReb(2) = 30 Then .SetOReb(CInt(Int(iResults(1) / 100 * scale) + 1), 2)
                If .GetDReb(2) = 30 Then .SetDReb(CInt(Int(iResults(2) / 100 * scale) + 1), 2)
                If .GetBlock(2) = 30 Then .SetBlock(CInt(Int(iResults(3) / 100 * scale) + 1), 2)
                If .GetSteal(2) = 30 Then .SetSteal(CInt(Int(iResults(4) / 100 * scale) + 1), 2)
                If .GetPassing(2) = 30 Then .SetPassing(CInt(Int(iResults(5) / 100 * scale) + 1), 2)
            End If

            ' Handling bands are contiguous from 40 to 69, and 55% of rolls stay at 50 or below.
            dTemp = RandomRange(1, 100)
            If dTemp <= 10 Then
                .SetHandling(CInt(Int(Rnd() * 3) + 40), 2)
            ElseIf dTemp <= 20 Then
                .SetHandling(CInt(Int(Rnd() * 3) + 43), 2)
            ElseIf dTemp <= 35 Then
                .SetHandling(CInt(Int(Rnd() * 3) + 46), 2)
            ElseIf dTemp <= 55 Then
                .SetHandling(CInt(Int(Rnd() * 2) + 49), 2)
            ElseIf dTemp <= 70 Then
                .SetHandling(CInt(Int(Rnd() * 4) + 51), 2)
            ElseIf dTemp <= 85 Then
                .SetHandling(CInt(Int(Rnd() * 4) + 55), 2)
            ElseIf dTemp <= 90 Then
                .SetHandling(CInt(Int(Rnd() * 4) + 59), 2)
            ElseIf dTemp <= 95 Then
                .SetHandling(CInt(Int(Rnd() * 4) + 63), 2)
            Else
                .SetHandling(CInt(Int(Rnd() * 3) + 67), 2)
            End If

            ' This reads the scoring rating in slot 2, so that rating must already be set on the
            ' player before this runs.
            If .GetScoring(2) >= 80 Then
                ' Draw-foul bands depend on scoring and overlap: a rating of 80 and up gets 9 to
                ' 15, 65 to 79 gets 6 to 16, and anything lower gets 4 to 11.
                .SetDrawFoul(CInt(Int(Rnd() * 7) + 9), 2)
            ElseIf .GetScoring(2) >= 65 Then
                .SetDrawFoul(CInt(Int(Rnd() * 11) + 6), 2)
            Else
                .SetDrawFoul(CInt(Int(Rnd() * 8) + 4), 2)
            End If

            ' A small slice of players gets a wide discipline spread from 30 to 99. Everyone else
            ' lands between 60 and 79.
            dTemp = RandomRange(1, 100)
            If dTemp <= 3 Then
                .SetDiscipline(CInt(Int(Rnd() * 70) + 30), 2)
            Else
                .SetDiscipline(CInt(Int(Rnd() * 20) + 60), 2)
            End If
            ' Athletic ratings: 8% get 90 to 99, 62% get 75 to 90, 25% get 65 to 80 and 5% get 40
            ' to 65. Neighbouring bands share their edge values.
            dTemp = RandomRange(1, 100)
            If dTemp <= 8 Then
                .SetAthletic(CInt(Int(Rnd() * 10) + 90), 2)
            ElseIf dTemp <= 70 Then
                .SetAthletic(CInt(Int(Rnd() * 16) + 75), 2)
            ElseIf dTemp <= 95 Then
                .SetAthletic(CInt(Int(Rnd() * 16) + 65), 2)
            Else
                .SetAthletic(CInt(Int(Rnd() * 26) + 40), 2)
            End If
        End With

    End Sub

End Module
