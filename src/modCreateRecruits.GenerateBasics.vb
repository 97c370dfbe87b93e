' Fills in a new recruit with random traits, a defender and basketball IQ rating, a star-tier
' scoring rating and the recruiting budget that goes with them. It then clears all per-team
' recruiting state and rolls the family background and the parent and player priority scores.
' Nearly every draw is banded: a percentile roll picks a band and Rnd picks a value inside it,
' with many bands keyed to the module-level star string sType. The scoring and defender results
' set the module-level lCreditsAvail and dPointsAvail, so those two values belong to whichever
' recruit this routine ran for last. Position, Country, GPA and home state must already be set on
' the recruit, and League.NumTeams and TeamList must be filled before the parent school lookups
' run.
Option Strict Off
Option Explicit On

Imports ElectricUI
Partial Module modCreateRecruits
    ''' <summary>
    ''' Works on the passed recruit in place. Besides the recruit, it writes the module-level
    ''' lCreditsAvail and dPointsAvail and reads sType, so callers must set sType to the recruit's
    ''' star string first. An sType matching no listed string falls into the last branch of every If
    ''' chain, while the scoring Select Case sets nothing for it.
    ''' </summary>
    Private Sub GenerateBasics(ByVal oPlayer As clsRecruit)

        ' q holds the position penalty for basketball IQ, then the one for scoring, then serves as
        ' the index of every reset loop below. A position outside 1 to 5 leaves it at whatever it
        ' held, which is 0 on first use.
        Dim q As Integer

        ' Base of the defender rating; the stored value is this base plus a random 0 to 9.
        Dim nextteam As Integer

        Dim rOverall As Integer
        Dim rTwo As Integer
        Dim rPick As Integer

        ' Found and LoopCount limit each search for a parent school in the recruit's home state to
        ' 1000 draws.
        Dim Found As Boolean
        Dim LoopCount As Integer

        With oPlayer
            ' Each trait below uses the same pattern: a draw treated as a 1 to 100 percentile
            ' picks a band, and Int(Rnd() * width + low) picks an integer from low to low + width
            ' - 1 inside it. Here 2% get 1 to 20, 3% get 21 to 40, 13% get 41 to 60, 67% get 61 to
            ' 80 and the last 15% get 80 to 99.
            rPick = RandomClass.Next(1, 101)
            If rPick <= 2 Then
                .Consistency = Int(Rnd() * 20 + 1)
            ElseIf rPick <= 5 Then
                .Consistency = Int(Rnd() * 20 + 21)
            ElseIf rPick <= 18 Then
                .Consistency = Int(Rnd() * 20 + 41)
            ElseIf rPick <= 85 Then
                .Consistency = Int(Rnd() * 20 + 61)
            Else
                .Consistency = Int(Rnd() * 20 + 80)
            End If

            ' Personality bands: 1% get 1 to 10, 4% get 11 to 20, 15% get 21 to 40, 50% get 41 to
            ' 60, 20% get 61 to 80 and 10% get 80 to 99.
            rPick = RandomClass.Next(1, 101)
            If rPick = 1 Then
                .Personality = Int(Rnd() * 10 + 1)
            ElseIf rPick <= 5 Then
                .Personality = Int(Rnd() * 10 + 11)
            ElseIf rPick <= 20 Then
                .Personality = Int(Rnd() * 20 + 21)
            ElseIf rPick <= 70 Then
                .Personality = Int(Rnd() * 20 + 41)
            ElseIf rPick <= 90 Then
                .Personality = Int(Rnd() * 20 + 61)
            Else
                .Personality = Int(Rnd() * 20 + 80)
            End If

            ' Durability bands: 1% get 1 to 20, 4% get 21 to 40, 15% get 41 to 60, 50% get 61 to
            ' 80 and 30% get 80 to 99.
            rPick = RandomClass.Next(1, 101)
            If rPick <= 1 Then
                .Durability = Int(Rnd() * 20 + 1)
            ElseIf rPick <= 5 Then
                .Durability = Int(Rnd() * 20 + 21)
            ElseIf rPick <= 20 Then
                .Durability = Int(Rnd() * 20 + 41)
            ElseIf rPick <= 70 Then
                .Durability = Int(Rnd() * 20 + 61)
            Else
                .Durability = Int(Rnd() * 20 + 80)
            End If

            ' WorkEthic bands are 5, 15, 40, 35 and 5 percent. It must be set here because the
            ' defender base below is read from it.
            rPick = RandomClass.Next(1, 101)
            If rPick <= 5 Then
                .WorkEthic = Int(Rnd() * 20 + 1)
            ElseIf rPick <= 20 Then
                .WorkEthic = Int(Rnd() * 20 + 21)
            ElseIf rPick <= 60 Then
                .WorkEthic = Int(Rnd() * 20 + 41)
            ElseIf rPick <= 95 Then
                .WorkEthic = Int(Rnd() * 20 + 61)
            Else
                .WorkEthic = Int(Rnd() * 20 + 80)
            End If

            ' The lowest draws ignore the star rating: a draw of 1 calls RandomRange(0, 30), and 2
            ' to 10 call RandomRange(20, 40). Only the remaining draws use the tier, and ratings
            ' not listed, such as 1.5star and 0star, share the 40 to 60 call.
            rPick = RandomRange(1, 100)
            If rPick = 1 Then
                .Popularity = RandomRange(0, 30)
            ElseIf rPick <= 10 Then
                .Popularity = RandomRange(20, 40)
            ElseIf sType = "4star" Or sType = "4.5star" Or sType = "5star" Then
                .Popularity = RandomRange(70, 95)
            ElseIf sType = "3star" Or sType = "3.5star" Then
                .Popularity = RandomRange(60, 80)
            ElseIf sType = "2star" Or sType = "2.5star" Then
                .Popularity = RandomRange(50, 70)
            Else
                .Popularity = RandomRange(40, 60)
            End If

            ' This draw runs 1 to 10, so "rPick <= 4" is a 40% chance of the higher base and
            ' "rPick <= 2" is a 20% chance. The base rises with both the star tier and WorkEthic.
            ' For example, a 4star recruit with WorkEthic 70 and a draw of 3 gets nextteam 75,
            ' which gives a defender rating of 75 to 84.
            rPick = RandomClass.Next(1, 11)
            If sType = "5star" Or sType = "4.5star" Or sType = "4star" Or sType = "3.5star" Or sType = "3star" Then
                If .WorkEthic >= 80 Then
                    If rPick <= 4 Then
                        nextteam = 85
                    Else
                        nextteam = 75
                    End If
                ElseIf .WorkEthic >= 65 Then
                    If rPick <= 4 Then
                        nextteam = 75
                    Else
                        nextteam = 70
                    End If
                ElseIf .WorkEthic >= 50 Then
                    If rPick <= 2 Then
                        nextteam = 70
                    Else
                        nextteam = 65
                    End If
                ElseIf .WorkEthic >= 40 Then
                    nextteam = 60
                ElseIf .WorkEthic >= 20 Then
                    nextteam = 55
                Else
                    nextteam = 45
                End If
            ElseIf sType = "2.5star" Or sType = "2star" Then
                If .WorkEthic >= 80 Then
                    If rPick <= 4 Then
                        nextteam = 75
                    Else
                        nextteam = 70
                    End If
                ElseIf .WorkEthic >= 65 Then
                    If rPick <= 4 Then
                        nextteam = 70
                    Else
                        nextteam = 65
                    End If
                ElseIf .WorkEthic >= 50 Then
                    If rPick <= 2 Then
                        nextteam = 65
                    Else
                        nextteam = 60
                    End If
                ElseIf .WorkEthic >= 40 Then
                    nextteam = 55
                ElseIf .WorkEthic >= 20 Then
                    nextteam = 50
                Else
                    nextteam = 40
                End If
            ElseIf sType = "1.5star" Or sType = "1star" Then
                If .WorkEthic >= 80 Then
                    If rPick <= 4 Then
                        nextteam = 65
                    Else
                        nextteam = 60
                    End If
                ElseIf .WorkEthic >= 65 Then
                    If rPick <= 4 Then
                        nextteam = 60
                    Else
                        nextteam = 55
                    End If
                ElseIf .WorkEthic >= 50 Then
                    If rPick <= 2 Then
                        nextteam = 55
                    Else
                        nextteam = 50
                    End If
                ElseIf .WorkEthic >= 40 Then
                    nextteam = 45
                ElseIf .WorkEthic >= 20 Then
                    nextteam = 40
                Else
                    nextteam = 30
                End If
            Else
                ' This tier gets no separate bands below WorkEthic 50, so every such recruit gets
                ' a base of 20.
                If .WorkEthic >= 80 Then
                    If rPick <= 2 Then
                        nextteam = 40
                    Else
                        nextteam = 35
                    End If
                ElseIf .WorkEthic >= 65 Then
                    If rPick <= 4 Then
                        nextteam = 35
                    Else
                        nextteam = 30
                    End If
                ElseIf .WorkEthic >= 50 Then
                    If rPick <= 2 Then
                        nextteam = 30
                    Else
                        nextteam = 25
                    End If
                Else
                    nextteam = 20
                End If
            End If
            ' Slot 2 of the defender rating is the value read back through GetDefender(2) further
            ' down to charge credits for high defense.
            .SetDefender(Int(Rnd() * 10 + nextteam), 2)

            ' Position penalty for basketball IQ: 0 for position 1, 4 for positions 2 and 3, 6 for
            ' 4 and 10 for 5.
            If .Position = 1 Then
                q = 0
            ElseIf .Position = 2 Then
                q = 4
            ElseIf .Position = 3 Then
                q = 4
            ElseIf .Position = 4 Then
                q = 6
            ElseIf .Position = 5 Then
                q = 10
            End If
            ' 5% of recruits get the wide 40 to 99 range and the rest get 55 to 79, both less q. A
            ' position 5 recruit in the narrow band therefore lands between 45 and 69.
            rPick = RandomClass.Next(1, 101)
            If rPick <= 5 Then
                .SetBballIQ(Int(Rnd() * 60) + 40 - q, 2)
            Else
                .SetBballIQ(Int(Rnd() * 25) + 55 - q, 2)
            End If


            ' Reset before the scoring Select Case, so an sType that matches no case starts the
            ' budget from zero rather than from the previous recruit's value.
            lCreditsAvail = 0
            dPointsAvail = 0

            ' Scoring penalty by position: position 1 loses 4, position 2 gains 3 through the
            ' negative value, position 5 loses 8 and the rest are unchanged. The 1star and 0star
            ' cases leave q out in every table, and the low table also leaves it out for 2star and
            ' 1.5star.
            If .Position = 1 Then
                q = 4
            ElseIf .Position = 2 Then
                q = -3
            ElseIf .Position = 5 Then
                q = 8
            Else
                q = 0
            End If
            ' Draws of 90 to 100 (11%) use the high scoring table, 6 to 89 the middle one and 1 to
            ' 5 the low one. The credit range depends only on sType, so each tier's range is
            ' repeated unchanged in all three tables.
            rPick = RandomClass.Next(1, 101)

            If rPick >= 90 Then
                Select Case sType
                    Case "5star"
                        .SetScoring(Int(Rnd() * 20 + 80 - q), 2)
                        ' A 5star recruit has a 16% chance of the wide budget of 2340 to 3599
                        ' credits; otherwise the budget is 2340 to 2999.
                        If CInt(Int(Rnd() * 100) + 1) <= 16 Then
                            lCreditsAvail = Int(Rnd() * 1260 + 2340)
                        Else
                            lCreditsAvail = Int(Rnd() * 660 + 2340)
                        End If
                    Case "4.5star"
                        .SetScoring(Int(Rnd() * 13 + 75 - q), 2)
                        lCreditsAvail = Int(Rnd() * 199 + 2140)
                    Case "4star"
                        .SetScoring(Int(Rnd() * 10 + 70 - q), 2)
                        lCreditsAvail = Int(Rnd() * 189 + 1950)
                    Case "3.5star"
                        .SetScoring(Int(Rnd() * 10 + 65 - q), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1600)
                    Case "3star"
                        .SetScoring(Int(Rnd() * 10 + 60 - q), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1250)
                    Case "2.5star"
                        .SetScoring(Int(Rnd() * 10 + 50 - q), 2)
                        lCreditsAvail = Int(Rnd() * 319 + 930)
                    Case "2star"
                        .SetScoring(Int(Rnd() * 5 + 45 - q), 2)
                        lCreditsAvail = Int(Rnd() * 299 + 630)
                    Case "1.5star"
                        .SetScoring(Int(Rnd() * 7 + 40 - q), 2)
                        lCreditsAvail = Int(Rnd() * 259 + 370)
                    Case "1star"
                        .SetScoring(Int(Rnd() * 12 + 30), 2)
                        lCreditsAvail = Int(Rnd() * 169 + 200)
                    Case "0star"
                        .SetScoring(Int(Rnd() * 20 + 10), 2)
                        lCreditsAvail = Int(Rnd() * 129 + 200)
                End Select
            ElseIf rPick > 5 Then
                Select Case sType
                    Case "5star"
                        .SetScoring(Int(Rnd() * 20 + 75 - q), 2)
                        If CInt(Int(Rnd() * 100) + 1) <= 16 Then
                            lCreditsAvail = Int(Rnd() * 1260 + 2340)
                        Else
                            lCreditsAvail = Int(Rnd() * 660 + 2340)
                        End If
                    Case "4.5star"
                        .SetScoring(Int(Rnd() * 8 + 77 - q), 2)
                        lCreditsAvail = Int(Rnd() * 199 + 2140)
                    Case "4star"
                        .SetScoring(Int(Rnd() * 5 + 68 - q), 2)
                        lCreditsAvail = Int(Rnd() * 189 + 1950)
                    Case "3.5star"
                        .SetScoring(Int(Rnd() * 10 + 60 - q), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1600)
                    Case "3star"
                        .SetScoring(Int(Rnd() * 8 + 55 - q), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1250)
                    Case "2.5star"
                        .SetScoring(Int(Rnd() * 10 + 48 - q), 2)
                        lCreditsAvail = Int(Rnd() * 319 + 930)
                    Case "2star"
                        .SetScoring(Int(Rnd() * 5 + 42 - q), 2)
                        lCreditsAvail = Int(Rnd() * 299 + 630)
                    Case "1.5star"
                        .SetScoring(Int(Rnd() * 5 + 40 - q), 2)
                        lCreditsAvail = Int(Rnd() * 259 + 370)
                    Case "1star"
                        .SetScoring(Int(Rnd() * 10 + 30), 2)
                        lCreditsAvail = Int(Rnd() * 169 + 200)
                    Case "0star"
                        .SetScoring(Int(Rnd() * 15 + 15), 2)
                        lCreditsAvail = Int(Rnd() * 129 + 200)
                End Select
            Else
                Select Case sType
                    Case "5star"
                        .SetScoring(Int(Rnd() * 20 + 65 - q), 2)
                        If CInt(Int(Rnd() * 100) + 1) <= 16 Then
                            lCreditsAvail = Int(Rnd() * 1260 + 2340)
                        Else
                            lCreditsAvail = Int(Rnd() * 660 + 2340)
                        End If
                    Case "4.5star"
                        .SetScoring(Int(Rnd() * 15 + 65 - q), 2)
                        lCreditsAvail = Int(Rnd() * 199 + 2140)
                    Case "4star"
                        .SetScoring(Int(Rnd() * 10 + 63 - q), 2)
                        lCreditsAvail = Int(Rnd() * 189 + 1950)
                    Case "3.5star"
                        .SetScoring(Int(Rnd() * 10 + 55 - q), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1600)
                    Case "3star"
                        .SetScoring(Int(Rnd() * 10 + 50 - q), 2)
                        lCreditsAvail = Int(Rnd() * 349 + 1250)
                    Case "2.5star"
                        .SetScoring(Int(Rnd() * 15 + 30 - q), 2)
                        lCreditsAvail = Int(Rnd() * 319 + 930)
                    Case "2star"
                        .SetScoring(Int(Rnd() * 10 + 30), 2)
                        lCreditsAvail = Int(Rnd() * 299 + 630)
                    Case "1.5star"
                        .SetScoring(Int(Rnd() * 8 + 30), 2)
                        lCreditsAvail = Int(Rnd() * 259 + 370)
                    Case "1star"
                        .SetScoring(Int(Rnd() * 5 + 30), 2)
                        lCreditsAvail = Int(Rnd() * 169 + 200)
                    Case "0star"
                        .SetScoring(Int(Rnd() * 15 + 10), 2)
                        lCreditsAvail = Int(Rnd() * 129 + 200)
                End Select
            End If
            ' Dividing by 0.8 raises the budget by a quarter, so 2000 credits become 2500; Int
            ' drops any fraction.
            lCreditsAvail = Int(lCreditsAvail / 0.8)

            'Pos discount
prcd2:      If .Position = 5 Then
                If lCreditsAvail > 3000 Then
                    lCreditsAvail = lCreditsAvail - 200
                Else
                    lCreditsAvail = Int(lCreditsAvail * 0.93)
                End If
            End If

            ' The scoring rating is charged against the budget linearly, at 2460 credits per 70
            ' points above 30. A rating of 65 costs Int(35 / 70 * 2460) = 1230, so 2325 drops to
            ' 1095. Ratings under 30 cost nothing.
            If Not .GetScoring(2) < 30 Then
                lCreditsAvail = lCreditsAvail - Int((.GetScoring(2) - 30) / 70 * 2460)
            Else
                lCreditsAvail = lCreditsAvail - 0
            End If

            ' Defender ratings of 85 or more cost 200 plus 15 per point above 85. A rating of 90
            ' costs 275, taking 1095 down to 820.
            If Not .GetDefender(2) < 85 Then lCreditsAvail = lCreditsAvail - (200 + (.GetDefender(2) - 85) * 15)

            ' Converts credits to points at 82 credits per point, so 820 credits give 10 points.
            dPointsAvail = lCreditsAvail / 82

            ' Clears the ten offense and ten defense awareness slots.
            For q = 1 To 10
                .SetOffenseAware(0, q)
                .SetDefenseAware(0, q)
            Next

            ' Clears every per-team recruiting record at indexes 1 to 363, so the recruit starts
            ' with no points spent, interest, scouted credits, bribes, offers or visits.
            For q = 1 To 363
                .SetPointsSpent(0, q)
                .SetInterest(0, q)
                .SetScoutedCredits(0, q)
                .SetBribes(0, q)
                .SetScholarshipOffer(False, q)
                .SetVisited(False, q)
            Next

            ' Starts the recruit unsigned, without a verbal commitment, qualified and with
            ' CommittedTeam at 0.
            .Verbal = False
            .Qualified = True
            .Signed = False
            .CommittedTeam = 0

            ' Zeroes both the current and the previous rank slots, so the first ranking pass has
            ' no earlier rank to compare against.
            For q = 1 To 4
                .SetWSSNRank(0, q)
                .SetWSSNRankLast(0, q)
            Next q

            For q = 1 To 2
                .SetRegionRank(0, q)
                .SetRegionRankLast(0, q)
                .SetNationalRank(0, q)
                .SetNationalRankLast(0, q)
            Next q

            For q = 1 To 5
                .SetParentsTop(0, q)
            Next q

            For q = 1 To 10
                .SetPlayerTop(0, q)
            Next q

            ' 87% of recruits get two parents. Their wealth runs 1 to 10, with bands of 12, 15,
            ' 14, 12, 11, 8, 6, 5, 14 and 3 percent.
            rPick = RandomClass.Next(1, 101)
            If rPick <= 87 Then
                .NumParents = 2

                rOverall = Int(100 * Rnd()) + 1
                If rOverall <= 12 Then
                    .ParentsWealth = 1
                ElseIf rOverall <= 27 Then
                    .ParentsWealth = 2
                ElseIf rOverall <= 41 Then
                    .ParentsWealth = 3
                ElseIf rOverall <= 53 Then
                    .ParentsWealth = 4
                ElseIf rOverall <= 64 Then
                    .ParentsWealth = 5
                ElseIf rOverall <= 72 Then
                    .ParentsWealth = 6
                ElseIf rOverall <= 78 Then
                    .ParentsWealth = 7
                ElseIf rOverall <= 83 Then
                    .ParentsWealth = 8
                ElseIf rOverall <= 97 Then
                    .ParentsWealth = 9
                ElseIf rOverall <= 100 Then
                    .ParentsWealth = 10
                End If

                ' A parent school score of 1 to 70 plus six per wealth level: wealth 1 gives 7 to
                ' 76 and wealth 10 gives 61 to 130. Only a score of 60 or more with Country 1
                ' earns a school, so a wealth 10 family in Country 1 always qualifies.
                rOverall = Int(Rnd() * 70) + 1 + .ParentsWealth * 6

                If rOverall >= 60 And .Country = 1 Then
                    ' 30% of qualifying parents get any league team at random; the rest get a team
                    ' in the recruit's home state.
                    rTwo = Int(Rnd() * 100) + 1
                    If rTwo <= 30 Then
                        .SetParentsSchools(Int(Rnd() * League.NumTeams) + 1, 1)
                    Else
                        Found = False
                        LoopCount = 0
                        ' Draws teams until one's state matches the home state. After 1000 draws
                        ' the last team drawn is stored even if its state differs, so a home state
                        ' with no league team still ends the loop.
                        While Found = False
                            LoopCount = LoopCount + 1
                            ' rOverall is reused here as the team index, which is why the second
                            ' parent's score is drawn fresh below instead of being read back.
                            rOverall = Int(Rnd() * League.NumTeams) + 1
                            ' Found is set and the school is stored in the same statement, so the
                            ' index saved is the one that ended the search.
                            If TeamList(rOverall).GetState = .GetHomeState Or LoopCount >= 1000 Then Found = True : .SetParentsSchools(rOverall, 1)
                        End While
                    End If
                Else
                    .SetParentsSchools(0, 1)
                End If


                ' The second parent rolls independently but with the same family wealth.
                rOverall = Int(Rnd() * 70) + 1 + .ParentsWealth * 6

                If rOverall >= 60 And .Country = 1 Then
                    rTwo = Int(Rnd() * 100) + 1
                    If rTwo <= 30 Then
                        .SetParentsSchools(Int(Rnd() * League.NumTeams) + 1, 2)
                    ElseIf rTwo <= 50 And .GetParentsSchools(1) > 0 Then
                        .SetParentsSchools(.GetParentsSchools(1), 2)
                    Else
                        Found = False
                        LoopCount = 0
                        While Found = False
                            LoopCount = LoopCount + 1
                            rOverall = Int(Rnd() * League.NumTeams) + 1
                            If TeamList(rOverall).GetState = .GetHomeState Or LoopCount >= 1000 Then Found = True : .SetParentsSchools(rOverall, 2)
                        End While
                    End If
                Else
                    .SetParentsSchools(0, 2)
                End If

            Else
                ' Single-parent households draw wealth only from 1 to 8, with bands of 15, 18, 17,
                ' 11, 11, 11, 11 and 6 percent.
                .NumParents = 1

                rOverall = Int(100 * Rnd()) + 1
                If rOverall <= 15 Then
                    .ParentsWealth = 1
                ElseIf rOverall <= 33 Then
                    .ParentsWealth = 2
                ElseIf rOverall <= 50 Then
                    .ParentsWealth = 3
                ElseIf rOverall <= 61 Then
                    .ParentsWealth = 4
                ElseIf rOverall <= 72 Then
                    .ParentsWealth = 5
                ElseIf rOverall <= 83 Then
                    .ParentsWealth = 6
                ElseIf rOverall <= 94 Then
                    .ParentsWealth = 7
                ElseIf rOverall <= 100 Then
                    .ParentsWealth = 8
                End If

                rOverall = Int(Rnd() * 70) + 1 + .ParentsWealth * 6

                If rOverall >= 60 And .Country = 1 Then
                    rTwo = Int(Rnd() * 100) + 1
                    If rTwo <= 30 Then
                        .SetParentsSchools(Int(Rnd() * League.NumTeams) + 1, 1)
                    Else
                        Found = False
                        LoopCount = 0
                        While Found = False
                            LoopCount = LoopCount + 1
                            rOverall = Int(Rnd() * League.NumTeams) + 1
                            If TeamList(rOverall).GetState = .GetHomeState Or LoopCount >= 1000 Then Found = True : .SetParentsSchools(rOverall, 1)
                        End While
                    End If
                Else
                    .SetParentsSchools(0, 1)
                End If

                ' The second school slot is cleared because there is only one parent.
                .SetParentsSchools(0, 2)

            End If

            ' ParentInfluence runs 1 to 5: 3% get 5, 7% get 4, 20% get 3, 55% get 2 and 15% get 1.
            rPick = RandomClass.Next(1, 101)
            If rPick <= 3 Then
                .ParentInfluence = 5
            ElseIf rPick <= 10 Then
                .ParentInfluence = 4
            ElseIf rPick <= 30 Then
                .ParentInfluence = 3
            ElseIf rPick <= 85 Then
                .ParentInfluence = 2
            Else
                .ParentInfluence = 1
            End If

            ' Parent want slot 1 follows GPA. A GPA of 3.5 or above gives 6 to 10, each half-point
            ' lower drops the range by one, and below 2.0 gives 1 to 6.
            If .GPA >= 3.5 Then
                .SetParentWants(Int(Rnd() * 5) + 6, 1)
            ElseIf .GPA >= 3 Then
                .SetParentWants(Int(Rnd() * 5) + 5, 1)
            ElseIf .GPA >= 2.5 Then
                .SetParentWants(Int(Rnd() * 5) + 4, 1)
            ElseIf .GPA >= 2 Then
                .SetParentWants(Int(Rnd() * 5) + 3, 1)
            Else
                .SetParentWants(Int(Rnd() * 6) + 1, 1)
            End If

            ' Slots 2, 4 and 6 rise with the star tier. Parents of 4star to 5star recruits get 6
            ' to 10 in slot 2 and 7 to 10 in slots 4 and 6.
            If sType = "5star" Or sType = "4.5star" Or sType = "4star" Then
                .SetParentWants(Int(Rnd() * 5) + 6, 2)
                .SetParentWants(Int(Rnd() * 4) + 7, 4)
                .SetParentWants(Int(Rnd() * 4) + 7, 6)
            ElseIf sType = "3.5star" Or sType = "3star" Then
                .SetParentWants(Int(Rnd() * 5) + 3, 2)
                .SetParentWants(Int(Rnd() * 5) + 4, 4)
                .SetParentWants(Int(Rnd() * 5) + 4, 6)
            ElseIf sType = "2.5star" Or sType = "2star" Then
                .SetParentWants(Int(Rnd() * 5) + 1, 2)
                .SetParentWants(Int(Rnd() * 8) + 1, 4)
                .SetParentWants(Int(Rnd() * 8) + 1, 6)
            Else
                .SetParentWants(Int(Rnd() * 2) + 1, 2)
                .SetParentWants(Int(Rnd() * 8) + 1, 4)
                .SetParentWants(Int(Rnd() * 8) + 1, 6)
            End If


            ' Slot 3 ignores the tier: 5% get 7 to 9, 20% get 6 to 10, 35% get 4 to 7, 35% get 3
            ' to 6 and 5% get 1 to 5.
            rPick = RandomClass.Next(1, 101)
            If rPick <= 5 Then
                .SetParentWants(Int(Rnd() * 3) + 7, 3)
            ElseIf rPick <= 25 Then
                .SetParentWants(Int(Rnd() * 5) + 6, 3)
            ElseIf rPick <= 60 Then
                .SetParentWants(Int(Rnd() * 4) + 4, 3)
            ElseIf rPick <= 95 Then
                .SetParentWants(Int(Rnd() * 4) + 3, 3)
            Else
                .SetParentWants(Int(Rnd() * 5) + 1, 3)
            End If

            ' One draw feeds both slot 5 and slot 7, so the two land in matching bands. Draws of 1
            ' to 10 give the full 1 to 10 range, 90 and above give 8 to 10, and the middle gives 4
            ' to 8.
            rPick = RandomClass.Next(1, 101)
            If sType = "5star" Or sType = "4.5star" Or sType = "4star" Or sType = "3.5star" Or sType = "3star" Then
                If .Country = 1 Then
                    If rPick <= 10 Then
                        .SetParentWants(Int(Rnd() * 10) + 1, 5)
                    ElseIf rPick >= 90 Then
                        .SetParentWants(Int(Rnd() * 3) + 8, 5)
                    Else
                        .SetParentWants(Int(Rnd() * 5) + 4, 5)
                    End If
                Else
                    ' Recruits outside Country 1 always get 1 in slot 5, while slot 7 is rolled
                    ' the same way for every country.
                    .SetParentWants(1, 5)
                End If

                If rPick <= 10 Then
                    .SetParentWants(Int(Rnd() * 10) + 1, 7)
                ElseIf rPick >= 90 Then
                    .SetParentWants(Int(Rnd() * 3) + 8, 7)
                Else
                    .SetParentWants(Int(Rnd() * 5) + 4, 7)
                End If
            Else
                ' For the lower tiers the cut-offs are 5 and 10. Draws of 1 to 5 give 1 to 10, 6
                ' to 9 give 4 to 8, and 10 or above, which covers most draws, give 8 to 10.
                If .Country = 1 Then
                    If rPick <= 5 Then
                        .SetParentWants(Int(Rnd() * 10) + 1, 5)
                    ElseIf rPick >= 10 Then
                        .SetParentWants(Int(Rnd() * 3) + 8, 5)
                    Else
                        .SetParentWants(Int(Rnd() * 5) + 4, 5)
                    End If
                Else
                    .SetParentWants(1, 5)
                End If

                If rPick <= 5 Then
                    .SetParentWants(Int(Rnd() * 10) + 1, 7)
                ElseIf rPick >= 10 Then
                    .SetParentWants(Int(Rnd() * 3) + 8, 7)
                Else
                    .SetParentWants(Int(Rnd() * 5) + 4, 7)
                End If
            End If

            ' Player want slot 1 also follows GPA, but recruits rated 2star or better get a lower
            ' range than the rest at the same GPA. At a GPA of 3.6, a 3star recruit gets 1 to 6
            ' while a 1star gets 6 to 10.
            If .GPA >= 3.5 Then
                If sType = "5star" Or sType = "4.5star" Or sType = "4star" Or sType = "3.5star" Or sType = "3star" Or sType = "2.5star" Or sType = "2star" Then
                    .SetPlayerWants(Int(Rnd() * 6) + 1, 1)
                Else
                    .SetPlayerWants(Int(Rnd() * 5) + 6, 1)
                End If
            ElseIf .GPA >= 3 Then
                If sType = "5star" Or sType = "4.5star" Or sType = "4star" Or sType = "3.5star" Or sType = "3star" Or sType = "2.5star" Or sType = "2star" Then
                    .SetPlayerWants(Int(Rnd() * 5) + 1, 1)
                Else
                    .SetPlayerWants(Int(Rnd() * 5) + 5, 1)
                End If
            ElseIf .GPA >= 2.5 Then
                If sType = "5star" Or sType = "4.5star" Or sType = "4star" Or sType = "3.5star" Or sType = "3star" Or sType = "2.5star" Or sType = "2star" Then
                    .SetPlayerWants(Int(Rnd() * 4) + 1, 1)
                Else
                    .SetPlayerWants(Int(Rnd() * 4) + 3, 1)
                End If
            ElseIf .GPA >= 2 Then
                If sType = "5star" Or sType = "4.5star" Or sType = "4star" Or sType = "3.5star" Or sType = "3star" Or sType = "2.5star" Or sType = "2star" Then
                    .SetPlayerWants(Int(Rnd() * 3) + 1, 1)
                Else
                    .SetPlayerWants(Int(Rnd() * 4) + 2, 1)
                End If
            Else
                If sType = "5star" Or sType = "4.5star" Or sType = "4star" Or sType = "3.5star" Or sType = "3star" Or sType = "2.5star" Or sType = "2star" Then
                    .SetPlayerWants(Int(Rnd() * 2) + 1, 1)
                Else
                    .SetPlayerWants(Int(Rnd() * 3) + 1, 1)
                End If
            End If


            ' Player slots 2, 4 and 6 rise with the tier; recruits rated 4star to 5star get 9 or
            ' 10 in slot 2.
            If sType = "5star" Or sType = "4.5star" Or sType = "4star" Then
                .SetPlayerWants(Int(Rnd() * 2) + 9, 2)
                .SetPlayerWants(Int(Rnd() * 6) + 5, 4)
                .SetPlayerWants(Int(Rnd() * 5) + 6, 6)
            ElseIf sType = "3.5star" Or sType = "3star" Then
                .SetPlayerWants(Int(Rnd() * 4) + 7, 2)
                .SetPlayerWants(Int(Rnd() * 6) + 4, 4)
                .SetPlayerWants(Int(Rnd() * 6) + 5, 6)
            ElseIf sType = "2.5star" Or sType = "2star" Then
                .SetPlayerWants(Int(Rnd() * 4) + 4, 2)
                .SetPlayerWants(Int(Rnd() * 7) + 3, 4)
                .SetPlayerWants(Int(Rnd() * 6) + 3, 6)
            Else
                .SetPlayerWants(Int(Rnd() * 3) + 1, 2)
                .SetPlayerWants(Int(Rnd() * 8) + 2, 4)
                .SetPlayerWants(Int(Rnd() * 7) + 2, 6)
            End If

            ' For players, slot 3 leans low: draws above 40, which are 60% of them, give 1 to 5.
            rPick = RandomClass.Next(1, 101)
            If rPick <= 2 Then
                .SetPlayerWants(Int(Rnd() * 3) + 7, 3)
            ElseIf rPick <= 10 Then
                .SetPlayerWants(Int(Rnd() * 5) + 6, 3)
            ElseIf rPick <= 25 Then
                .SetPlayerWants(Int(Rnd() * 4) + 4, 3)
            ElseIf rPick <= 40 Then
                .SetPlayerWants(Int(Rnd() * 4) + 3, 3)
            Else
                .SetPlayerWants(Int(Rnd() * 5) + 1, 3)
            End If

            ' As for the parents, one draw sets both slot 5 and slot 7, and recruits outside
            ' Country 1 get 1 in slot 5. For 3star and up, 25% get 1 to 10 in slot 5 and the top
            ' 16% get 8 to 10; slot 7 uses cut-offs of 15 and 90 instead.
            rPick = RandomClass.Next(1, 101)
            If sType = "5star" Or sType = "4.5star" Or sType = "4star" Or sType = "3.5star" Or sType = "3star" Then
                If .Country = 1 Then
                    If rPick <= 25 Then
                        .SetPlayerWants(Int(Rnd() * 10) + 1, 5)
                    ElseIf rPick >= 85 Then
                        .SetPlayerWants(Int(Rnd() * 3) + 8, 5)
                    Else
                        .SetPlayerWants(Int(Rnd() * 4) + 5, 5)
                    End If
                Else
                    .SetPlayerWants(1, 5)
                End If

                If rPick <= 15 Then
                    .SetPlayerWants(Int(Rnd() * 10) + 1, 7)
                ElseIf rPick >= 90 Then
                    .SetPlayerWants(Int(Rnd() * 3) + 8, 7)
                Else
                    .SetPlayerWants(Int(Rnd() * 5) + 4, 7)
                End If
            Else
                ' For the lower tiers, slot 5 gives 1 to 10 for draws up to 5, 5 to 8 for 6 to 14,
                ' and 8 to 10 from 15 up. Slot 7 puts only draws of 95 or more in 8 to 10.
                If .Country = 1 Then
                    If rPick <= 5 Then
                        .SetPlayerWants(Int(Rnd() * 10) + 1, 5)
                    ElseIf rPick >= 15 Then
                        .SetPlayerWants(Int(Rnd() * 3) + 8, 5)
                    Else
                        .SetPlayerWants(Int(Rnd() * 4) + 5, 5)
                    End If
                Else
                    .SetPlayerWants(1, 5)
                End If

                If rPick <= 5 Then
                    .SetPlayerWants(Int(Rnd() * 10) + 1, 7)
                ElseIf rPick >= 95 Then
                    .SetPlayerWants(Int(Rnd() * 3) + 8, 7)
                Else
                    .SetPlayerWants(Int(Rnd() * 4) + 5, 7)
                End If
            End If

            ' Camp attendance starts at 0 for every recruit.
            .CampAttend = 0
        End With

        ' Season averages and shooting percentages start at zero. These lines sit outside the With
        ' block but act on the same recruit.
        oPlayer.PPG = 0
        oPlayer.APG = 0
        oPlayer.RPG = 0
        oPlayer.BPG = 0
        oPlayer.SPG = 0
        oPlayer.TOPG = 0
        oPlayer.FPG = 0
        oPlayer.MPG = 0
        oPlayer.FGAPG = 0
        oPlayer.FGPercent = 0
        oPlayer.FTPercent = 0
        oPlayer.FG3Percent = 0
        oPlayer.FG3APG = 0
    End Sub

End Module
