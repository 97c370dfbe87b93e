''' <summary>
''' Grows the ratings of each player who has a team and is not declaring, then recomputes that
''' player's Credits from the grown ratings. A first loop caches one coaching score per team. The
''' main loop combines that score with experience, work ethic, facilities and minutes per game into
''' a random multiplier, which moves every rating in slot 1 part of the way toward slot 2. The
''' Credits weighting then reads those updated slot 1 values.
''' </summary>
Public Class CPlayerDev
    Public Sub InitializeDevelopment()
        Dim j As Integer
        Dim lRandom As Integer
        Dim lFactor As Integer
        Dim lWorkEthicFactor As Integer
        Dim lTeamFacRank As Integer
        Dim lTeam As Integer
        Dim lProb As Integer
        ' The array is filled by TeamList position j but read below by a player's TeamID, so team
        ' IDs must equal their list positions. Its bounds allow positions 0 through 363.
        Dim TeamCoachDev(363) As Integer
        Dim lPrimaryWeight As Double
        For j = 1 To ModGlobals.TeamList.Count()
            ' Takes 80% from the coach at GetCoachID(1) and 20% from the coach chosen by
            ' GetAssignedCoach(3), then floors the sum: dev values 70 and 50 give Int(56 + 10) =
            ' 66.
            TeamCoachDev(j) = Int(((ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(j).GetCoachID(1)).GetDevPlayer(1) * 0.8) + (ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(j).GetCoachID(ModGlobals.TeamList.Item(j).GetAssignedCoach(3))).GetDevPlayer(1) * 0.2)))
        Next j
        For j = 1 To ModGlobals.PlayerList.Count()
            ' Skipped players keep their ratings and Credits unchanged by this pass.
            If Not ModGlobals.PlayerList.Item(j).Declaring And ModGlobals.PlayerList.Item(j).TeamID > 0 Then
                lTeam = ModGlobals.PlayerList.Item(j).TeamID
                'Experience Factor
                lFactor = ModGlobals.PlayerList.Item(j).Experience
                'Work Ethic Factor
                If ModGlobals.PlayerList.Item(j).WorkEthic >= 80 Then
                    lWorkEthicFactor = 5
                ElseIf ModGlobals.PlayerList.Item(j).WorkEthic >= 60 Then
                    lWorkEthicFactor = 7
                ElseIf ModGlobals.PlayerList.Item(j).WorkEthic >= 40 Then
                    lWorkEthicFactor = 10
                ElseIf ModGlobals.PlayerList.Item(j).WorkEthic >= 20 Then
                    lWorkEthicFactor = 13
                Else
                    lWorkEthicFactor = 15
                End If
                'Facility Factor
                lTeamFacRank = Int((ModGlobals.TeamList.Item(lTeam).Facilities / 12) * 25) + Int(((ModGlobals.League.NumTeams + 1 - ModGlobals.TeamList.Item(lTeam).FacTrainRank) / ModGlobals.League.NumTeams) * 75)
                ' Each band sets a base, and a tenth of the cached coaching score is added to it:
                ' a rank of 100 with coaching 66 gives 29 + 6 = 35.
                If lTeamFacRank >= 90 Then
                    lProb = 29 + Int(TeamCoachDev(lTeam) / 10)
                ElseIf lTeamFacRank >= 75 Then
                    lProb = 25 + Int(TeamCoachDev(lTeam) / 10)
                ElseIf lTeamFacRank >= 50 Then
                    lProb = 22 + Int(TeamCoachDev(lTeam) / 10)
                ElseIf lTeamFacRank >= 25 Then
                    lProb = 20 + Int(TeamCoachDev(lTeam) / 10)
                Else
                    lProb = 19 + Int(TeamCoachDev(lTeam) / 10)
                End If
                ' CurrentStatsList is read at the same position j as PlayerList, so both lists
                ' must be in the same order. Over 20 minutes adds 10 and over 10 adds 5, so 35
                ' becomes 45.
                If ModGlobals.CurrentStatsList.Item(j).MPG > 20 Then
                    lProb += 10
                ElseIf ModGlobals.CurrentStatsList.Item(j).MPG > 10 Then
                    lProb += 5
                End If

                lRandom = ModGlobals.RandomRange(0, lProb) - lWorkEthicFactor
                With ModGlobals.PlayerList.Item(j)
                    ' Each rating moves from slot 1 toward slot 2 by half the gap times (0.1 +
                    ' 0.05*Experience + lRandom/100). For example, slot 1 50, slot 2 70,
                    ' Experience 2 and lRandom 15 give 50 + Int(10 * 0.35) = 53. A negative
                    ' multiplier lowers the rating, and because Int floors, -1.5 becomes -2.
                    .SetFGD(.GetFGD(1) + Int(((.GetFGD(2) - .GetFGD(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetFGI(.GetFGI(1) + Int(((.GetFGI(2) - .GetFGI(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetFGJ(.GetFGJ(1) + Int(((.GetFGJ(2) - .GetFGJ(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetFT(.GetFT(1) + Int(((.GetFT(2) - .GetFT(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetFG3(.GetFG3(1) + Int(((.GetFG3(2) - .GetFG3(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetScoring(.GetScoring(1) + Int(((.GetScoring(2) - .GetScoring(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetPassing(.GetPassing(1) + Int(((.GetPassing(2) - .GetPassing(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetHandling(.GetHandling(1) + Int(((.GetHandling(2) - .GetHandling(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetOReb(.GetOReb(1) + Int(((.GetOReb(2) - .GetOReb(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetDReb(.GetDReb(1) + Int(((.GetDReb(2) - .GetDReb(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetBlock(.GetBlock(1) + Int(((.GetBlock(2) - .GetBlock(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetSteal(.GetSteal(1) + Int(((.GetSteal(2) - .GetSteal(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetDefender(.GetDefender(1) + Int(((.GetDefender(2) - .GetDefender(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetDiscipline(.GetDiscipline(1) + Int(((.GetDiscipline(2) - .GetDiscipline(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetDrawFoul(.GetDrawFoul(1) + Int(((.GetDrawFoul(2) - .GetDrawFoul(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetBballIQ(.GetBballIQ(1) + Int(((.GetBballIQ(2) - .GetBballIQ(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    .SetAthletic(.GetAthletic(1) + Int(((.GetAthletic(2) - .GetAthletic(1)) / 2) * (0.1 + (0.05 * lFactor) + (lRandom / 100))), 1)
                    ' The weight reads the ratings just updated, so it must stay after them.
                    ' lPrimaryWeight is a Double, so each addition below keeps its fraction until
                    ' Credits is set.
                    lPrimaryWeight = 0
                    ' Each of the six ratings below adds nothing under 10, (r - 10) * 0.053 from
                    ' 10 to 29, and (r - 29) * k + (1 - k) from 30 up. Every rating therefore
                    ' contributes exactly 1.0 at 30, and only the slope k above 30 differs per
                    ' rating.
                    If .GetScoring(1) >= 30 Then
                        lPrimaryWeight = lPrimaryWeight + ((.GetScoring(1) - 29) * 0.4143) + 0.5857
                    ElseIf .GetScoring(1) >= 10 Then
                        lPrimaryWeight += (.GetScoring(1) - 10) * 0.053
                    End If
                    If .GetPassing(1) >= 30 Then
                        lPrimaryWeight = lPrimaryWeight + ((.GetPassing(1) - 29) * 0.1429) + 0.8571
                    ElseIf .GetPassing(1) >= 10 Then
                        lPrimaryWeight += (.GetPassing(1) - 10) * 0.053
                    End If
                    If .GetOReb(1) >= 30 Then
                        lPrimaryWeight = lPrimaryWeight + ((.GetOReb(1) - 29) * 0.05) + 0.95
                    ElseIf .GetOReb(1) >= 10 Then
                        lPrimaryWeight += (.GetOReb(1) - 10) * 0.053
                    End If
                    If .GetDReb(1) >= 30 Then
                        lPrimaryWeight = lPrimaryWeight + ((.GetDReb(1) - 29) * 0.1429) + 0.8571
                    ElseIf .GetDReb(1) >= 10 Then
                        lPrimaryWeight += (.GetDReb(1) - 10) * 0.053
                    End If
                    If .GetBlock(1) >= 30 Then
                        lPrimaryWeight = lPrimaryWeight + ((.GetBlock(1) - 29) * 0.0357) + 0.9643
                    ElseIf .GetBlock(1) >= 10 Then
                        lPrimaryWeight += (.GetBlock(1) - 10) * 0.053
                    End If
                    If .GetSteal(1) >= 30 Then
                        lPrimaryWeight = lPrimaryWeight + ((.GetSteal(1) - 29) * 0.0214) + 0.9786
                    ElseIf .GetSteal(1) >= 10 Then
                        lPrimaryWeight += (.GetSteal(1) - 10) * 0.053
                    End If
                    ' Example: Scoring 40 and Passing 20, with the other four ratings under 10,
                    ' give (5.143 + 0.53) * 82 ≈ 465.2 before the Defender bonus.
                    lPrimaryWeight *= 82
                    If .GetDefender(1) >= 85 Then
                        lPrimaryWeight += 200
                    End If
                    .Credits = Int(lPrimaryWeight - 0)
                    ' Continuing the example, Int gives 465, which is at least 400, so Credits
                    ' becomes 275. A weight of 300 would instead be halved to 150.
                    If .Credits >= 400 Then
                        .Credits -= 190
                    Else
                        .Credits = Int(.Credits * 0.5)
                    End If
                End With
            End If
        Next j
    End Sub
End Class
