' Sets a recruit's starting ratings at index 1 as reduced fractions of its index-2 ratings. Later
' development passes move index 1 part of the way toward index 2. SetInitialRatings must run
' first. It caps five index-2 ratings at 99, draws one random tier for the whole player, and sets
' endurance and awareness slots. DevelopPlayer reads both indexes but rewrites only index 1, and
' closes a larger share of the gap as Year grows. Both use Rnd, and SetInitialRatings also reads
' the module-level sType.
Imports System.Data.SQLite

Partial Module modCreateRecruits
    Private Sub SetInitialRatings(ByVal oPlayer As clsRecruit)

        Dim iRoll As Integer
        Dim dPerc(2) As Double
        Dim iReduce As Integer

        With oPlayer
            ' These five index-2 ratings are capped at 99 before they feed the index-1 formulas
            ' below.
            If .GetPassing(2) >= 100 Then .SetPassing(99, 2)
            If .GetOReb(2) >= 100 Then .SetOReb(99, 2)
            If .GetDReb(2) >= 100 Then .SetDReb(99, 2)
            If .GetBlock(2) >= 100 Then .SetBlock(99, 2)
            If .GetSteal(2) >= 100 Then .SetSteal(99, 2)

            ' iRoll runs from 1 to 100, and lower rolls give higher percentages. For example, a
            ' roll of 15 gives 0.97 and 0.6.
            iRoll = Int(Rnd() * 100) + 1
            Select Case iRoll
                Case Is <= 1
                    dPerc(1) = 0.99
                    dPerc(2) = 0.75
                Case 2 To 5
                    dPerc(1) = 0.99
                    dPerc(2) = 0.7
                Case 6 To 10
                    dPerc(1) = 0.98
                    dPerc(2) = 0.65
                Case 11 To 20
                    dPerc(1) = 0.97
                    dPerc(2) = 0.6
                Case 21 To 30
                    dPerc(1) = 0.96
                    dPerc(2) = 0.55
                Case 31 To 40
                    dPerc(1) = 0.95
                    dPerc(2) = 0.5
                Case 41 To 50
                    dPerc(1) = 0.94
                    dPerc(2) = 0.4
                Case 51 To 60
                    dPerc(1) = 0.93
                    dPerc(2) = 0.3
                Case 61 To 70
                    dPerc(1) = 0.92
                    dPerc(2) = 0.25
                Case 71 To 85
                    dPerc(1) = 0.91
                    dPerc(2) = 0.15
                Case Else
                    dPerc(1) = 0.9
                    dPerc(2) = 0.1
            End Select

            ' iReduce is the part of several ratings that dPerc(2) never scales: 10 for 0 or 1
            ' star, 30 for 4, 4.5 or 5 star, and 20 for any other sType.
            If sType = "0star" Or sType = "1star" Then
                iReduce = 10
            ElseIf sType = "4star" Or sType = "4.5star" Or sType = "5star" Then
                iReduce = 30
            Else
                iReduce = 20
            End If

            ' Shooting ratings are scaled by dPerc(1) and truncated. For example, FGD 80 times
            ' 0.97 gives Int(77.6) = 77.
            .SetFGD(Int(.GetFGD(2) * dPerc(1)), 1)
            .SetFGI(Int(.GetFGI(2) * dPerc(1)), 1)
            .SetFGJ(Int(.GetFGJ(2) * dPerc(1)), 1)
            .SetFT(Int(.GetFT(2) * dPerc(1)), 1)
            .SetFG3(Int(.GetFG3(2) * dPerc(1)), 1)
            ' Only the amount above iReduce is scaled. For example, Scoring 80 with iReduce 20 and
            ' dPerc(2) 0.6 gives 20 + Int(36) = 56.
            .SetScoring(iReduce + Int((.GetScoring(2) - iReduce) * dPerc(2)), 1)
            .SetPassing(iReduce + Int((.GetPassing(2) - iReduce) * dPerc(2)), 1)
            ' Handling is cut by dPerc(1) less 0.2 and then raised to at least 30. DrawFoul uses
            ' the same factor but has no floor.
            .SetHandling(Int(.GetHandling(2) * (dPerc(1) - 0.2)), 1)
            If .GetHandling(1) < 30 Then .SetHandling(30, 1)
            .SetOReb(iReduce + Int((.GetOReb(2) - iReduce) * dPerc(2)), 1)
            .SetDReb(iReduce + Int((.GetDReb(2) - iReduce) * dPerc(2)), 1)
            .SetBlock(iReduce + Int((.GetBlock(2) - iReduce) * dPerc(2)), 1)
            .SetSteal(iReduce + Int((.GetSteal(2) - iReduce) * dPerc(2)), 1)
            .SetDefender(iReduce + Int((.GetDefender(2) - iReduce) * dPerc(2)), 1)
            ' Discipline and BballIQ use a fixed floor of 30 instead of iReduce.
            .SetDiscipline(30 + Int((.GetDiscipline(2) - 30) * dPerc(2)), 1)
            .SetDrawFoul(Int(.GetDrawFoul(2) * (dPerc(1) - 0.2)), 1)
            .SetBballIQ(30 + Int((.GetBballIQ(2) - 30) * dPerc(2)), 1)
            .SetAthletic(Int(.GetAthletic(2) * dPerc(1)), 1)
            ' Endurance is drawn from a band set by the new index-1 Athletic rating, and positions
            ' 3 and below get the higher band. For example, Athletic 85 at position 2 gives 85 to
            ' 94.
            If .GetAthletic(1) >= 90 Then
                If .Position <= 3 Then
                    .Endurance = Int(Rnd() * 10) + 90
                Else
                    .Endurance = Int(Rnd() * 15) + 80
                End If
            ElseIf .GetAthletic(1) >= 80 Then
                If .Position <= 3 Then
                    .Endurance = Int(Rnd() * 10) + 85
                Else
                    .Endurance = Int(Rnd() * 10) + 80
                End If
            ElseIf .GetAthletic(1) >= 65 Then
                If .Position <= 3 Then
                    .Endurance = Int(Rnd() * 10) + 80
                Else
                    .Endurance = Int(Rnd() * 10) + 75
                End If
            ElseIf .GetAthletic(1) >= 50 Then
                If .Position <= 3 Then
                    .Endurance = Int(Rnd() * 10) + 75
                Else
                    .Endurance = Int(Rnd() * 10) + 70
                End If
            Else
                If .Position <= 3 Then
                    .Endurance = Int(Rnd() * 10) + 70
                Else
                    .Endurance = Int(Rnd() * 15) + 60
                End If
            End If

            ' Offense awareness slots 1, 8, 9 and 10 get 10, and so does one random slot from 2 to
            ' 7.
            .SetOffenseAware(10, 1)
            .SetOffenseAware(10, Int(Rnd() * 6) + 2)
            .SetOffenseAware(10, 8)
            .SetOffenseAware(10, 9)
            .SetOffenseAware(10, 10)

            .SetDefenseAware(10, 1)
            ' Defense awareness slots 1 and 6 get 10, plus one random slot from 2 to 5 and one
            ' from 7 to 10. The last line then sets a random slot from 7 to 10 to 0, which can
            ' overwrite the slot just set.
            .SetDefenseAware(10, Int(Rnd() * 4) + 2)
            .SetDefenseAware(10, 6)
            .SetDefenseAware(10, Int(Rnd() * 4) + 7)
            .SetDefenseAware(0, Int(Rnd() * 4) + 7)
        End With

    End Sub

    Private Sub DevelopPlayer(ByVal oPlayer As clsRecruit)

        ' iRand is a whole number from -10 to 9. It is shared by every rating in this call.
        Dim iRand As Integer = Int(Rnd() * 20 - 10)

        With oPlayer
            ' Each rating gains Int(gap × (0.1 + 0.05 × Year + iRand / 100)). For example, FGD 60
            ' against 80 with Year 2 and iRand 3 gives 20 × 0.23 = 4.6, so FGD becomes 64. A
            ' negative gap or factor lowers the rating.
            .SetFGD(.GetFGD(1) + Int((.GetFGD(2) - .GetFGD(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetFGI(.GetFGI(1) + Int((.GetFGI(2) - .GetFGI(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetFGJ(.GetFGJ(1) + Int((.GetFGJ(2) - .GetFGJ(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetFT(.GetFT(1) + Int((.GetFT(2) - .GetFT(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetFG3(.GetFG3(1) + Int((.GetFG3(2) - .GetFG3(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetScoring(.GetScoring(1) + Int((.GetScoring(2) - .GetScoring(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetPassing(.GetPassing(1) + Int((.GetPassing(2) - .GetPassing(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetHandling(.GetHandling(1) + Int((.GetHandling(2) - .GetHandling(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetOReb(.GetOReb(1) + Int((.GetOReb(2) - .GetOReb(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetDReb(.GetDReb(1) + Int((.GetDReb(2) - .GetDReb(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetBlock(.GetBlock(1) + Int((.GetBlock(2) - .GetBlock(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetSteal(.GetSteal(1) + Int((.GetSteal(2) - .GetSteal(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetDefender(.GetDefender(1) + Int((.GetDefender(2) - .GetDefender(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetDiscipline(.GetDiscipline(1) + Int((.GetDiscipline(2) - .GetDiscipline(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetDrawFoul(.GetDrawFoul(1) + Int((.GetDrawFoul(2) - .GetDrawFoul(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetBballIQ(.GetBballIQ(1) + Int((.GetBballIQ(2) - .GetBballIQ(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)
            .SetAthletic(.GetAthletic(1) + Int((.GetAthletic(2) - .GetAthletic(1)) * (0.1 + 0.05 * .Year + iRand / 100)), 1)

        End With

    End Sub

End Module
