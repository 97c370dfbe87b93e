' Generates a random set of ratings for one player and writes them straight into the shared
' oPlayer object, using its Height and the module-level dPointsAvail and sType as inputs. Most
' ratings follow one pattern: roll with RandomRange(1, 100) or Rnd, find the band the roll falls
' in, then draw a uniform value inside that band. The three shot-location preferences are drawn as
' raw weights and then rescaled to percentages. The three-point rating depends on that rescaled
' perimeter share, so that order must hold. Rebounding, block, steal and passing are drawn as
' relative weights, turned into percentage shares, scaled by dPointsAvail, and may then be redrawn
' according to star level.
Partial Module modCreatePlayers

#Region "Subs"
    '**********************************************************************************************************************

    Private Sub MakeC()
        Dim TempInt As Integer
        Dim BaseAssignedPts As Integer
        Dim scale As Integer
        ' Indexes 1 to 5 hold the offensive rebound, defensive rebound, block, steal and passing
        ' weights, in the order the setters below use them, and later their percentage shares;
        ' index 6 holds their raw total and index 0 is unused.
        Dim iAlloc(6) As Integer
        Dim i As Integer

        ' Every rating is stored on oPlayer through its setters, each called with 2 as the second
        ' argument; nothing is returned, so callers read the player object after this sub runs.
        With oPlayer

            'Gets base assigned ratings points from attributes
            BaseAssignedPts = 0

            TempInt = RandomRange(1, 100)
            TempInt = RandomRange(1, 100)

            'Dunk
            If .Height <= 74 Then
                ' Players 74 or under always get a dunk preference of 0; the roll above is only
                ' used for taller players.
                .PrefDunk = 0
            ElseIf TempInt <= 15 Then
                ' Int(Rnd() * n) + k gives a whole number from k to k + n - 1, because Rnd returns
                ' at least 0 and less than 1; here that is 30 to 40, so the three bands for taller
                ' players cover 30 to 85 on a 15/50/35 split.
                .PrefDunk = Int(Rnd() * 11) + 30
            ElseIf TempInt <= 65 Then
                .PrefDunk = Int(Rnd() * 20) + 41
            Else
                .PrefDunk = Int(Rnd() * 26) + 60
            End If

            'Drive
            TempInt = RandomRange(1, 100)
            If TempInt <= 3 Then
                ' Drive, like dunk, is not added to BaseAssignedPts, so it stays a raw value
                ' rather than becoming a share; rolls up to 3 give 0 to 9 and rolls above 80 give
                ' 61 to 80.
                .PrefDrive = Int(Rnd() * 10) + 0
            ElseIf TempInt <= 6 Then
                .PrefDrive = Int(Rnd() * 10) + 11
            ElseIf TempInt <= 16 Then
                .PrefDrive = Int(Rnd() * 10) + 21
            ElseIf TempInt <= 30 Then
                .PrefDrive = Int(Rnd() * 10) + 31
            ElseIf TempInt <= 52 Then
                .PrefDrive = Int(Rnd() * 10) + 41
            ElseIf TempInt <= 80 Then
                .PrefDrive = Int(Rnd() * 10) + 51
            Else
                .PrefDrive = Int(Rnd() * 20) + 61
            End If

            'Post
            TempInt = RandomRange(1, 100)
            If TempInt <= 5 Then
                ' The raw post weight runs from 14 to 86; together with the jumper and perimeter
                ' weights it makes up the total used to turn the three into shares.
                .PrefPost = Int(Rnd() * 6) + 14
            ElseIf TempInt <= 20 Then
                .PrefPost = Int(Rnd() * 10) + 20
            ElseIf TempInt <= 30 Then
                .PrefPost = Int(Rnd() * 3) + 30
            ElseIf TempInt <= 40 Then
                .PrefPost = Int(Rnd() * 4) + 33
            ElseIf TempInt <= 50 Then
                .PrefPost = Int(Rnd() * 4) + 37
            ElseIf TempInt <= 60 Then
                .PrefPost = Int(Rnd() * 4) + 41
            ElseIf TempInt <= 70 Then
                .PrefPost = Int(Rnd() * 5) + 45
            ElseIf TempInt <= 80 Then
                .PrefPost = Int(Rnd() * 6) + 50
            ElseIf TempInt <= 85 Then
                .PrefPost = Int(Rnd() * 4) + 56
            ElseIf TempInt <= 90 Then
                .PrefPost = Int(Rnd() * 11) + 60
            Else
                .PrefPost = Int(Rnd() * 16) + 71
            End If
            BaseAssignedPts = BaseAssignedPts + .PrefPost

            TempInt = RandomRange(1, 100)
            'Jumper
            If TempInt <= 5 Then
                .PrefJumper = Int(Rnd() * 5) + 5
            ElseIf TempInt <= 15 Then
                .PrefJumper = Int(Rnd() * 10) + 10
            ElseIf TempInt <= 25 Then
                .PrefJumper = Int(Rnd() * 6) + 20
            ElseIf TempInt <= 40 Then
                .PrefJumper = Int(Rnd() * 10) + 26
            ElseIf TempInt <= 50 Then
                .PrefJumper = Int(Rnd() * 5) + 36
            ElseIf TempInt <= 60 Then
                .PrefJumper = Int(Rnd() * 4) + 41
            ElseIf TempInt <= 75 Then
                .PrefJumper = Int(Rnd() * 5) + 45
            ElseIf TempInt <= 85 Then
                .PrefJumper = Int(Rnd() * 6) + 50
            ElseIf TempInt <= 95 Then
                .PrefJumper = Int(Rnd() * 10) + 56
            Else
                .PrefJumper = Int(Rnd() * 5) + 66
            End If
            BaseAssignedPts = BaseAssignedPts + .PrefJumper

            'Perimeter
            TempInt = RandomRange(1, 100)
            If TempInt <= 50 Then
                ' Half of the roll range gives a raw perimeter weight of 0, which makes the
                ' perimeter share 0 and sends the player to the low three-point branch further
                ' down.
                .PrefPerim = 0
            ElseIf TempInt <= 65 Then
                .PrefPerim = Int(Rnd() * 5) + 1
            ElseIf TempInt <= 75 Then
                .PrefPerim = Int(Rnd() * 10) + 6
            ElseIf TempInt <= 85 Then
                .PrefPerim = Int(Rnd() * 10) + 16
            ElseIf TempInt <= 95 Then
                .PrefPerim = Int(Rnd() * 15) + 26
            Else
                .PrefPerim = Int(Rnd() * 10) + 40
            End If
            BaseAssignedPts = BaseAssignedPts + .PrefPerim

            'Transform to %
            .PrefPost = Int(.PrefPost / BaseAssignedPts * 100)
            ' BaseAssignedPts is at least 14 + 5 + 0 = 19, so neither division divides by zero; it
            ' still holds the raw total here even though PrefPost has just been replaced.
            .PrefPerim = Int(.PrefPerim / BaseAssignedPts * 100)
            ' Jumper takes the remainder, so the three shares always sum to exactly 100 and it
            ' absorbs the truncation. Example: post 40, jumper 30, perimeter 10 give a total of
            ' 80, post Int(50) = 50, perimeter Int(12.5) = 12, jumper 100 - 50 - 12 = 38.
            .PrefJumper = 100 - .PrefPost - .PrefPerim

            'Inside FG & 3P
            TempInt = RandomRange(1, 100)
            If TempInt <= 10 Then
                .SetFGD(Int(Rnd() * 6) + 50, 2) 'lowered min from 60 to 50 2/29/2000
            ElseIf TempInt <= 30 Then
                .SetFGD(Int(Rnd() * 5) + 56, 2) 'lowered min from 65 to 56 2/29/2000
            ElseIf TempInt <= 58 Then
                .SetFGD(Int(Rnd() * 7) + 61, 2) 'lowered min from 70 to 61 2/29/2000
            ElseIf TempInt <= 85 Then
                .SetFGD(Int(Rnd() * 8) + 68, 2) 'lowered min from 75 to 68 2/29/2000
            Else
                .SetFGD(Int(Rnd() * 10) + 76, 2) 'lowered min from 80 to 76 2/29/2000
            End If

            TempInt = RandomRange(1, 100)
            If TempInt <= 70 Then
                ' The first two bands overlap on 49 to 55, so those values come up more often than
                ' 46 to 48.
                .SetFGI(RandomRange(46, 55), 2)
            ElseIf TempInt <= 85 Then
                .SetFGI(RandomRange(49, 55), 2)
            ElseIf TempInt <= 95 Then
                .SetFGI(RandomRange(56, 60), 2)
            Else
                .SetFGI(RandomRange(61, 65), 2)
            End If

            'Mid range J
            '12/11/99: revised algorithm and mins upwards
            TempInt = RandomRange(1, 100)
            If TempInt <= 50 Then
                ' Half of the roll range lands in the lowest band, 31 to 35; only rolls above 97
                ' reach 51 to 55.
                .SetFGJ(RandomRange(31, 35), 2)
            ElseIf TempInt <= 70 Then
                .SetFGJ(RandomRange(36, 40), 2)
            ElseIf TempInt <= 89 Then
                .SetFGJ(RandomRange(41, 45), 2)
            ElseIf TempInt <= 97 Then
                .SetFGJ(RandomRange(46, 50), 2)
            Else
                .SetFGJ(RandomRange(51, 55), 2)
            End If

            'FG3
            If .PrefPerim > 0 Then
                ' The test uses the percentage share, not the raw weight, so a small raw weight
                ' can still truncate to 0. Raw 1 against a total of 150 gives Int(0.67) = 0, and
                ' the player takes the 1-to-3 branch below.
                TempInt = RandomRange(1, 100)
                If TempInt <= 0 Then
                    .SetFG3(Int(Rnd() * 5) + 1, 2)
                ElseIf TempInt <= 4 Then
                    .SetFG3(Int(Rnd() * 5) + 20, 2)
                ElseIf TempInt <= 12 Then
                    .SetFG3(Int(Rnd() * 5) + 25, 2)
                ElseIf TempInt <= 24 Then
                    .SetFG3(Int(Rnd() * 5) + 27, 2)
                ElseIf TempInt <= 32 Then
                    .SetFG3(Int(Rnd() * 5) + 30, 2)
                ElseIf TempInt <= 50 Then
                    .SetFG3(Int(Rnd() * 5) + 32, 2)
                ElseIf TempInt <= 82 Then
                    .SetFG3(Int(Rnd() * 5) + 34, 2)
                ElseIf TempInt <= 96 Then
                    .SetFG3(Int(Rnd() * 5) + 36, 2)
                Else
                    .SetFG3(Int(Rnd() * 3) + 40, 2)
                End If
            Else
                .SetFG3(Int(Rnd() * 3) + 1, 2)
            End If

            'FT
            TempInt = RandomRange(1, 100)
            ' Free throw bands step by 5 from 40 to 89; rolls 31 through 83 give the middle values
            ' 60 to 74.
            If TempInt <= 2 Then
                .SetFT(Int(Rnd() * 5) + 40, 2)
            ElseIf TempInt <= 6 Then
                .SetFT(Int(Rnd() * 5) + 45, 2)
            ElseIf TempInt <= 21 Then
                .SetFT(Int(Rnd() * 5) + 50, 2)
            ElseIf TempInt <= 30 Then
                .SetFT(Int(Rnd() * 5) + 55, 2)
            ElseIf TempInt <= 47 Then
                .SetFT(Int(Rnd() * 5) + 60, 2)
            ElseIf TempInt <= 67 Then
                .SetFT(Int(Rnd() * 5) + 65, 2)
            ElseIf TempInt <= 83 Then
                .SetFT(Int(Rnd() * 5) + 70, 2)
            ElseIf TempInt <= 94 Then
                .SetFT(Int(Rnd() * 5) + 75, 2)
            ElseIf TempInt <= 99 Then
                .SetFT(Int(Rnd() * 5) + 80, 2)
            Else
                .SetFT(Int(Rnd() * 5) + 85, 2)
            End If

            'ORb, DRb, Pas Blk Stl
            For i = 1 To 6
                ' This loop also clears iAlloc(6), which the totalling loop adds onto. Without
                ' the reset, the total would not start at zero.
                iAlloc(i) = 0
            Next i

            ' This draw and the next four use 1 to 1000 with cut points 159 and 841. That gives a
            ' low tier for 159 rolls, a middle tier for 682 rolls and a high tier for 159 rolls.
            TempInt = Int(Rnd() * 1000) + 1 'Set sysStatic for allocation algorithm
            If TempInt <= 159 Then
                iAlloc(1) = Int(Rnd() * 76) + 85 'Set allocation 

            ElseIf TempInt <= 841 Then
                iAlloc(1) = Int(Rnd() * 107) + 161 'Set allocation 

            Else
                iAlloc(1) = Int(Rnd() * 59) + 268 'Set allocation 

            End If

            TempInt = Int(Rnd() * 1000) + 1 'Set sysStatic for allocation algorithm

            If TempInt <= 159 Then
                ' Defensive rebound weights run from 343 to 606, well above the others. A typical
                ' mid-tier draw such as 200, 480, 130, 60 and 110 gives this stat 480 of 980, a
                ' share of 48.
                iAlloc(2) = Int(Rnd() * 81) + 343 'Set allocation

            ElseIf TempInt <= 841 Then
                iAlloc(2) = Int(Rnd() * 113) + 424 'Set allocation

            Else
                iAlloc(2) = Int(Rnd() * 70) + 537 'Set allocation

            End If

            TempInt = Int(Rnd() * 1000) + 1 'Set sysStatic for allocation algorithm
            If TempInt <= 159 Then
                iAlloc(3) = Int(Rnd() * 47) + 26 'Set allocation
            ElseIf TempInt <= 841 Then
                iAlloc(3) = Int(Rnd() * 107) + 77 'Set allocation
            Else
                iAlloc(3) = Int(Rnd() * 134) + 192 'Set allocation
            End If

            TempInt = Int(Rnd() * 1000) + 1 'Set sysStatic for allocation algorithm
            If TempInt <= 159 Then
                iAlloc(4) = Int(Rnd() * 19) + 19 'Set allocation

            ElseIf TempInt <= 841 Then
                iAlloc(4) = Int(Rnd() * 49) + 38
            Else
                iAlloc(4) = Int(Rnd() * 50) + 87

            End If

            TempInt = Int(Rnd() * 1000) + 1 'Set sysStatic for allocation algorithm
            If TempInt <= 159 Then
                ' The passing tiers overlap, the low and middle on 58 to 60 and the middle and
                ' high on 155 to 163.
                iAlloc(5) = Int(Rnd() * 40) + 21

            ElseIf TempInt <= 841 Then
                iAlloc(5) = Int(Rnd() * 106) + 58 'Set allocation

            Else
                iAlloc(5) = Int(Rnd() * 79) + 155 'Set allocation

            End If

            'Allocate total
            For i = 1 To 5
                iAlloc(6) = iAlloc(6) + iAlloc(i)
            Next i

            'Convert to percentage
            For i = 1 To 5
                ' The shares are truncated, so they can sum to slightly less than 100. iAlloc(6)
                ' keeps the raw total, which is at least 85 + 343 + 26 + 19 + 21, so it is never
                ' zero.
                iAlloc(i) = Int(iAlloc(i) / iAlloc(6) * 100)
            Next i

            'Adjust up allocation for modified point total
            .SetOReb(Int(iAlloc(1) / 100 * dPointsAvail / 4.5 * 70 + 30), 2)
            ' Each stat is 30 plus 70 times its share of dPointsAvail divided by a fixed per-stat
            ' divisor, truncated. Example with a 48% defensive share and dPointsAvail of 10: 0.48
            ' * 10 / 11 * 70 + 30 = 60.5, stored as 60. A stat stays at exactly 30 only when the
            ' share term is below 1/70, for example when dPointsAvail is 0.
            .SetDReb(Int(iAlloc(2) / 100 * dPointsAvail / 11 * 70 + 30), 2)
            .SetBlock(Int(iAlloc(3) / 100 * dPointsAvail / 3.5 * 70 + 30), 2)
            .SetSteal(Int(iAlloc(4) / 100 * dPointsAvail / 2.5 * 70 + 30), 2)
            .SetPassing(Int(iAlloc(5) / 100 * dPointsAvail / 11 * 70 + 30), 2)

            'Adjust for star level
            If sType = "sub0star" Then
                ' For sub0star, all five stats are overwritten, so dPointsAvail has no effect on
                ' them. With scale from 25 to 124, a 30% share and scale 60 give Int(18) + 1 =
                ' 19.
                scale = Int(100 * Rnd()) + 25
                .SetOReb(Int(iAlloc(1) / 100 * scale) + 1, 2)
                .SetDReb(Int(iAlloc(2) / 100 * scale) + 1, 2)
                .SetBlock(Int(iAlloc(3) / 100 * scale) + 1, 2)
                .SetSteal(Int(iAlloc(4) / 100 * scale) + 1, 2)
                .SetPassing(Int(iAlloc(5) / 100 * scale) + 1, 2)
            ElseIf sType = "0star" Then
                ' 0star and 1star redraw only the stats that read back as exactly 30 from the
                ' formula above, and they keep any stat that dPointsAvail raised; here scale runs
                ' from 50 to 149. Any other sType keeps the formula results unchanged.
                scale = Int(100 * Rnd()) + 50
                If .GetOReb(2) = 30 Then .SetOReb(Int(iAlloc(1) / 100 * scale) + 1, 2)
                If .GetDReb(2) = 30 Then .SetDReb(Int(iAlloc(2) / 100 * scale) + 1, 2)
                If .GetBlock(2) = 30 Then .SetBlock(Int(iAlloc(3) / 100 * scale) + 1, 2)
                If .GetSteal(2) = 30 Then .SetSteal(Int(iAlloc(4) / 100 * scale) + 1, 2)
                If .GetPassing(2) = 30 Then .SetPassing(Int(iAlloc(5) / 100 * scale) + 1, 2)
            ElseIf sType = "1star" Then
                ' This works like 0star but with scale from 75 to 174; a 48% share with scale 100
                ' gives Int(48) + 1 = 49.
                scale = Int(100 * Rnd()) + 75
                If .GetOReb(2) = 30 Then .SetOReb(Int(iAlloc(1) / 100 * scale) + 1, 2)
                If .GetDReb(2) = 30 Then .SetDReb(Int(iAlloc(2) / 100 * scale) + 1, 2)
                If .GetBlock(2) = 30 Then .SetBlock(Int(iAlloc(3) / 100 * scale) + 1, 2)
                If .GetSteal(2) = 30 Then .SetSteal(Int(iAlloc(4) / 100 * scale) + 1, 2)
                If .GetPassing(2) = 30 Then .SetPassing(Int(iAlloc(5) / 100 * scale) + 1, 2)
            End If

            'Handling
            TempInt = RandomRange(1, 100)
            If TempInt <= 5 Then
                ' Handling runs from 30 to 64, with narrow two- to four-point bands in the middle
                ' and wider bands at both ends.
                .SetHandling(Int(Rnd() * 6) + 30, 2)
            ElseIf TempInt <= 10 Then
                .SetHandling(Int(Rnd() * 2) + 36, 2)
            ElseIf TempInt <= 25 Then
                .SetHandling(Int(Rnd() * 2) + 38, 2)
            ElseIf TempInt <= 40 Then
                .SetHandling(Int(Rnd() * 3) + 40, 2)
            ElseIf TempInt <= 55 Then
                .SetHandling(Int(Rnd() * 3) + 43, 2)
            ElseIf TempInt <= 65 Then
                .SetHandling(Int(Rnd() * 3) + 46, 2)
            ElseIf TempInt <= 75 Then
                .SetHandling(Int(Rnd() * 4) + 49, 2)
            ElseIf TempInt <= 90 Then
                .SetHandling(Int(Rnd() * 4) + 53, 2)
            ElseIf TempInt <= 95 Then
                .SetHandling(Int(Rnd() * 3) + 57, 2)
            Else
                .SetHandling(Int(Rnd() * 5) + 60, 2)
            End If

            'Draw Foul
            TempInt = RandomRange(1, 100)
            If TempInt <= 15 Then
                ' Draw foul runs from 5 to 26, and most rolls, 16 through 85, fall between 10 and
                ' 19.
                .SetDrawFoul(Int(Rnd() * 5) + 5, 2)
            ElseIf TempInt <= 45 Then
                .SetDrawFoul(Int(Rnd() * 5) + 10, 2)
            ElseIf TempInt <= 85 Then
                .SetDrawFoul(Int(Rnd() * 5) + 15, 2)
            Else
                .SetDrawFoul(Int(Rnd() * 7) + 20, 2)
            End If

            'Discipline
            TempInt = RandomRange(1, 100)
            If TempInt <= 3 Then
                ' Rolls up to 3 get a wide discipline range of 30 to 99; all other rolls fall in
                ' 45 to 64.
                .SetDiscipline(Int(Rnd() * 70) + 30, 2)
            Else
                .SetDiscipline(Int(Rnd() * 20) + 45, 2)
            End If

            'Athletic
            TempInt = RandomRange(1, 100)
            If TempInt <= 1 Then
                ' The athletic bands overlap at their ends (85 to 89, 75, 60), so those values can
                ' come from two bands: a roll of 1 gives 85 to 94, rolls up to 15 give 75 to 89,
                ' rolls up to 60 give 60 to 75, and the rest give 40 to 60.
                .SetAthletic(Int(Rnd() * 10) + 85, 2)
            ElseIf TempInt <= 15 Then
                .SetAthletic(Int(Rnd() * 15) + 75, 2)
            ElseIf TempInt <= 60 Then
                .SetAthletic(Int(Rnd() * 16) + 60, 2)
            Else
                .SetAthletic(Int(Rnd() * 21) + 40, 2)
            End If

        End With

    End Sub

    '**********************************************************************************************************************
#End Region

End Module
