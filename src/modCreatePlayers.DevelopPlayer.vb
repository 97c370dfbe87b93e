' Generates a player's slot-1 ratings from the slot-2 ratings on the module-level oPlayer, then
' moves the slot-1 values part of the way toward slot 2. SetInitialRatings draws a random tier
' that fixes two scale factors, and takes a rating floor from the module-level sType. It also sets
' Endurance from the resulting slot-1 athletic value and Position. DevelopPlayer reads the slot-1
' values, so it needs SetInitialRatings or other code to have filled them first.
Partial Module modCreatePlayers

    Private Sub SetInitialRatings()
        Dim dVals(2) As Double
        Dim k As Integer
        Dim iScoreMod As Integer
        With oPlayer
            ' Caps these five slot-2 ratings at 99 before any scaling, so the slot-1 values
            ' derived from them also start from 99 at most; scoring, shooting and the other
            ' ratings are not capped here.
            If .GetPassing(2) >= 100 Then .SetPassing(99, 2)
            If .GetOReb(2) >= 100 Then .SetOReb(99, 2)
            If .GetDReb(2) >= 100 Then .SetDReb(99, 2)
            If .GetBlock(2) >= 100 Then .SetBlock(99, 2)
            If .GetSteal(2) >= 100 Then .SetSteal(99, 2)

            ' k picks a tier in bands of width 1, 4, 5, 10, 10, 10, 10, 10, 10, 15 and 15.
            ' dVals(1) scales shooting and athletic ratings directly, and dVals(2) scales only the
            ' part of a rating above a floor; dVals(0) is never used.
            k = RandomRange(1, 100)
            If k <= 1 Then 'Ultra development type
                dVals(1) = 0.99
                dVals(2) = 0.75
            ElseIf k <= 5 Then 'Very high development type
                dVals(1) = 0.99
                dVals(2) = 0.7
            ElseIf k <= 10 Then 'High development type
                dVals(1) = 0.98
                dVals(2) = 0.65
            ElseIf k <= 20 Then 'High/Ave development type
                dVals(1) = 0.97
                dVals(2) = 0.6
            ElseIf k <= 30 Then 'Ave development type
                dVals(1) = 0.96
                dVals(2) = 0.55
            ElseIf k <= 40 Then 'Ave/Low development type
                dVals(1) = 0.95
                dVals(2) = 0.5
            ElseIf k <= 50 Then 'Low development type
                dVals(1) = 0.94
                dVals(2) = 0.4
            ElseIf k <= 60 Then 'Low/Ultra development type
                dVals(1) = 0.93
                dVals(2) = 0.3
            ElseIf k <= 70 Then 'Ultra development type
                dVals(1) = 0.92
                dVals(2) = 0.25
            ElseIf k <= 85 Then 'Mega development type
                dVals(1) = 0.91
                dVals(2) = 0.15
            Else 'Sucks development type
                dVals(1) = 0.9
                dVals(2) = 0.1
            End If


            ' iScoreMod is the floor for the dVals(2) formula, floor + Int((slot2 - floor) *
            ' dVals(2)); e.g. slot 2 = 80, "4star" floor 30, dVals(2) = 0.5 gives 30 + Int(25) =
            ' 55. An sType that matches no listed string gets 20.
            If sType = "0star" Or sType = "1star" Then
                iScoreMod = 10
            ElseIf sType = "4star" Or sType = "4.5star" Or sType = "5star" Then
                iScoreMod = 30
            ElseIf sType = "sub0star" Then
                iScoreMod = 0
            Else
                iScoreMod = 20
            End If
            ' Shooting uses a plain percentage of slot 2: 80 * 0.94 = 75.2, stored as 75.
            .SetFGD(Int(.GetFGD(2) * dVals(1)), 1)
            .SetFGI(Int(.GetFGI(2) * dVals(1)), 1)
            .SetFGJ(Int(.GetFGJ(2) * dVals(1)), 1)
            .SetFT(Int(.GetFT(2) * dVals(1)), 1)
            .SetFG3(Int(.GetFG3(2) * dVals(1)), 1)
            .SetScoring(iScoreMod + Int((.GetScoring(2) - iScoreMod) * dVals(2)), 1)
            .SetPassing(iScoreMod + Int((.GetPassing(2) - iScoreMod) * dVals(2)), 1)
            ' Handling uses dVals(1) - 0.2, a factor from 0.70 to 0.79, then is raised to at least
            ' 30; e.g. 60 * 0.74 = 44.4 gives 44.
            .SetHandling(Int(.GetHandling(2) * (dVals(1) - 0.2)), 1)
            If .GetHandling(1) < 30 Then .SetHandling(30, 1)
            .SetOReb(iScoreMod + Int((.GetOReb(2) - iScoreMod) * dVals(2)), 1)
            .SetDReb(iScoreMod + Int((.GetDReb(2) - iScoreMod) * dVals(2)), 1)
            .SetBlock(iScoreMod + Int((.GetBlock(2) - iScoreMod) * dVals(2)), 1)
            .SetSteal(iScoreMod + Int((.GetSteal(2) - iScoreMod) * dVals(2)), 1)
            .SetDefender(iScoreMod + Int((.GetDefender(2) - iScoreMod) * dVals(2)), 1)
            ' Discipline and BballIQ use a fixed floor of 30 rather than the star-based one.
            .SetDiscipline(30 + Int((.GetDiscipline(2) - 30) * dVals(2)), 1)
            ' DrawFoul shares handling's reduced factor but gets no minimum.
            .SetDrawFoul(Int(.GetDrawFoul(2) * (dVals(1) - 0.2)), 1)
            .SetBballIQ(30 + Int((.GetBballIQ(2) - 30) * dVals(2)), 1)
            .SetAthletic(Int(.GetAthletic(2) * dVals(1)), 1)

            'endurance
            If .GetAthletic(1) >= 90 Then
                ' Endurance comes from the slot-1 athletic band, and Position 3 or lower gets the
                ' higher range. Int(Rnd() * 10) is 0 to 9, so athletic 92 at position 2 gives 90
                ' to 99, and position 4 or above gives 80 to 94.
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
                    ' The lowest band for Position above 3 uses a 15-wide spread, giving 60 to 74.
                    .Endurance = Int(Rnd() * 15) + 60
                End If
            End If

        End With
    End Sub

    Private Sub DevelopPlayer()
        Dim iHold As Integer
        ' One draw in -10 to 9 is shared by every rating in this call, so the whole player
        ' develops faster or slower together.
        iHold = Int(Rnd() * 20 - 10)
        With oPlayer

            ' Each rating gains Int(gap * fraction), with gap = slot2 - slot1 and fraction = 0.1 +
            ' 0.05 * Experience + iHold / 100. For example, Experience 2, iHold -3 and gap 30 give
            ' fraction 0.17 and a gain of Int(5.1) = 5. A slot 1 above slot 2 gives a negative gap
            ' and moves the rating down.
            .SetFGD(.GetFGD(1) + Int((.GetFGD(2) - .GetFGD(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetFGI(.GetFGI(1) + Int((.GetFGI(2) - .GetFGI(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetFGJ(.GetFGJ(1) + Int((.GetFGJ(2) - .GetFGJ(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetFT(.GetFT(1) + Int((.GetFT(2) - .GetFT(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetFG3(.GetFG3(1) + Int((.GetFG3(2) - .GetFG3(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)

            .SetScoring(.GetScoring(1) + Int((.GetScoring(2) - .GetScoring(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetPassing(.GetPassing(1) + Int((.GetPassing(2) - .GetPassing(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetHandling(.GetHandling(1) + Int((.GetHandling(2) - .GetHandling(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetOReb(.GetOReb(1) + Int((.GetOReb(2) - .GetOReb(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetDReb(.GetDReb(1) + Int((.GetDReb(2) - .GetDReb(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetBlock(.GetBlock(1) + Int((.GetBlock(2) - .GetBlock(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetSteal(.GetSteal(1) + Int((.GetSteal(2) - .GetSteal(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetDefender(.GetDefender(1) + Int((.GetDefender(2) - .GetDefender(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            ' Repeated calls each close only a fraction of the remaining gap, so the rating nears
            ' slot 2 without passing it, provided the fraction stays between 0 and 1.
            .SetDiscipline(.GetDiscipline(1) + Int((.GetDiscipline(2) - .GetDiscipline(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetDrawFoul(.GetDrawFoul(1) + Int((.GetDrawFoul(2) - .GetDrawFoul(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetBballIQ(.GetBballIQ(1) + Int((.GetBballIQ(2) - .GetBballIQ(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
            .SetAthletic(.GetAthletic(1) + Int((.GetAthletic(2) - .GetAthletic(1)) * (0.1 + 0.05 * .Experience + (iHold / 100))), 1)
        End With
    End Sub


End Module
