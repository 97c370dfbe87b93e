Partial Module modCreateRecruits
    ''' <summary>
    ''' Builds one recruit for list position iSpot and position iPos, in this order: star tier,
    ''' recruit kind and age, then a name and home unique among recent entries, then height and
    ''' weight. After that come the position builder, SetInitialRatings and yearly development,
    ''' credit scores from the slot 1 and slot 2 ratings, and projected per-game stats. The
    ''' non-local sType and sPlayer are set here before the helpers that follow run. The result is
    ''' added to RecruitList and copied field by field onto the entry at iSpot.
    ''' </summary>
    Public Sub CreateRecruit(ByVal iPos As Integer, ByVal iSpot As Integer)
        Dim tempplayer As clsRecruit
        ' Slots 1 to 7 hold cumulative tier thresholds, and slot 7 equals the top of the roll.
        ' Slot 0 is not used.
        Dim temprating(7) As Integer
        Dim sc As Integer
        Dim yr As Integer
        Dim roll As Integer
        Dim temp As Integer
        Dim iYear As Integer
        Dim countryRows As New List(Of Dictionary(Of String, Object))
        Dim tempRecruit As clsRecruit
        Dim UIID As Integer
        Dim o As Integer, h As Integer
        Dim bUnique As Boolean
        Dim iCountry As Integer
        Dim homestate As String
        Dim imgNum As String
        ' Reset and reused twice: first for Credits from the slot 1 ratings, then for CreditsPot
        ' from the slot 2 ratings.
        Dim RecruitWSSNScore As Double
        Dim tempStat As Integer
        Dim i As Integer, r As Integer
        tempplayer = New clsRecruit
        ' Star tiers come from cumulative thresholds over one roll. For spots up to 1500 the roll
        ' is 1 to 1500: 1-3 five star, 4-5 four and a half, 6-11 four or three and a half, 12-29
        ' three or two and a half, 30-63 two or one and a half, 64-800 one star, the rest zero.
        If iSpot <= 1500 Then
            temprating(1) = 3
            temprating(2) = 5
            temprating(3) = 11
            temprating(4) = 29
            temprating(5) = 63
            temprating(6) = 800
            temprating(7) = 1500
            roll = RandomClass.Next(1, 1501)
        ElseIf iSpot <= 1650 Then
            ' For spots 1501 to 1650 the roll is 1 to 150, and the top four thresholds are 0, so
            ' the best tier is two or one and a half stars. Rolls 1-5 give that tier, 6-59 give
            ' one star and 60-150 give zero.
            temprating(1) = 0
            temprating(2) = 0
            temprating(3) = 0
            temprating(4) = 0
            temprating(5) = 5
            temprating(6) = 59
            temprating(7) = 150
            roll = RandomClass.Next(1, 151)
        Else
            ' Beyond spot 1650 only a roll of 1 reaches three or two and a half stars. Rolls 2-5
            ' give two or one and a half, 6-79 give one star and 80-150 give zero.
            temprating(1) = 0
            temprating(2) = 0
            temprating(3) = 0
            temprating(4) = 1
            temprating(5) = 5
            temprating(6) = 79
            temprating(7) = 150
            roll = RandomClass.Next(1, 151)
        End If
        ' Each threshold is a running upper bound, so the first one the roll does not exceed
        ' decides the tier, and a threshold of 0 can never stop a positive roll. Example: a roll
        ' of 20 out of 1500 passes 3, 5 and 11 and stops at 29.
        If roll <= temprating(1) Then
            sType = "5star"
        ElseIf roll <= temprating(2) Then
            sType = "4.5star"
        ElseIf roll <= temprating(3) Then
            ' roll is reused for a second draw from 1 to 100 that splits the paired tier. The
            ' first roll is no longer needed at this point.
            roll = RandomClass.Next(1, 101)
            If roll <= 33 Then
                sType = "4star"
            Else
                sType = "3.5star"
            End If
        ElseIf roll <= temprating(4) Then
            roll = RandomClass.Next(1, 101)
            If roll <= 45 Then
                sType = "3star"
            Else
                sType = "2.5star"
            End If
        ElseIf roll <= temprating(5) Then
            roll = RandomClass.Next(1, 101)
            If roll <= 41 Then
                sType = "2star"
            Else
                sType = "1.5star"
            End If
        ElseIf roll <= temprating(6) Then
            sType = "1star"
        Else
            sType = "0star"
        End If
        ' sType and sPlayer are not locals. They are set before GetAnyState receives sType. sc
        ' becomes the starting Year, so spots 1501 to 1650 start in Year 2 and are two years
        ' older.
        If iSpot > 1650 Then
            sPlayer = "INTL"
            sc = 0
        ElseIf iSpot > 1500 Then
            sPlayer = "JUCO"
            sc = 2
        Else
            sPlayer = "HSSR"
            sc = 0
        End If
        ' Age is 17 plus sc, or one year more on a roll of 10 or less.
        roll = RandomClass.Next(1, 101)
        If roll <= 10 Then
            yr = 18 + sc
        Else
            yr = 17 + sc
        End If
        With tempplayer
            ' RecruitID matches the list position where the recruit is stored at the end.
            .RecruitID = iSpot
            .WillDeclare = False
            ' Stat fields start at zero. PPG, APG, RPG, BPG and SPG are overwritten near the end,
            ' and the rest stay at 0.
            .FG3APG = 0
            .FG3Percent = 0
            .APG = 0
            .BPG = 0
            .FGAPG = 0
            .FGPercent = 0
            .FPG = 0
            .FTPercent = 0
            .MPG = 0
            .PPG = 0
            .RPG = 0
            .SPG = 0
            .TOPG = 0
            .Age = yr
            .Year = sc
            .Position = iPos
            ' Names and school start empty and are refilled on each pass of the uniqueness loop.
            .SetFirstName("")
            .SetLastName("")
            .SetHighSchool("")
            bUnique = False
            ' imgNum is set again on every pass. The value from the final, unique pass becomes
            ' both the photo and the model number.
            imgNum = "default.png"
            ' Each pass redraws name, photo, home, SAT and GPA. Tier, kind, age and year are fixed
            ' before the loop and do not change on a redraw.
            Do Until bUnique = True
                ' High school seniors and JUCO recruits use country id 1 and the US name lists,
                ' and get a state, school and town. Everyone else takes the international branch.
                If sPlayer = "HSSR" Or sPlayer = "JUCO" Then
                    iCountry = 1
                    .SetFirstName(GetFirstName(True, "US"))
                    .SetLastName(GetLastName(True, "US"))
                    ' Photo numbers use three ranges: 1 to BlackEnd, 1000 to 999 plus WhiteEnd,
                    ' and 2000 to 1999 plus AsianEnd. A count of zero falls back to default.png.
                    If RandomRange(1, 100) > 20 Then
                        If BlackEnd > 0 Then
                            imgNum = RandomRange(1, BlackEnd) & ".png"
                        Else
                            imgNum = "default.png"
                        End If
                    Else
                        If WhiteEnd > 0 Then
                            imgNum = RandomRange(1000, 999 + WhiteEnd) & ".png"
                        Else
                            imgNum = "default.png"
                        End If
                    End If
                    .Country = iCountry
                    .SetHomeState(GetAnyState(0, sType))
                    ' The same index i picks both school and town, so the two stay paired within
                    ' the state.
                    i = RandomRange(1, dbSplitCounts(GetStateNumber(tempplayer.GetHomeState())))
                    tempplayer.SetHighSchool(dbSplitSchools(GetStateNumber(tempplayer.GetHomeState()), i))
                    tempplayer.SetHomeTown(dbSplitTowns(GetStateNumber(tempplayer.GetHomeState()), i))
                Else
                    ' The 5 to 29 draw is remapped, so ids 6, 10, 13, 14, 27, 28 and 29 are never
                    ' stored. 31 is reached from both 10 and 29, so it comes up twice as often as
                    ' an unmapped id.
                    iCountry = RandomRange(5, 29)
                    If iCountry = 6 Then
                        iCountry = 45
                    ElseIf iCountry = 10 Then
                        iCountry = 31
                    ElseIf iCountry = 13 Then
                        iCountry = 39
                    ElseIf iCountry = 14 Then
                        iCountry = 44
                    ElseIf iCountry = 27 Then
                        iCountry = 24
                    ElseIf iCountry = 28 Then
                        iCountry = 26
                    ElseIf iCountry = 29 Then
                        iCountry = 31
                    End If
                    .Country = iCountry
                    ' Takes the first row for the id, so every id the draw above can produce needs
                    ' a row in Countries.
                    homestate = CType(g_defaultDB.loadDataListSQL("SELECT * FROM Countries WHERE Id = " & .Country), List(Of Dictionary(Of String, Object)))(0)("Country")
                    .SetFirstName(GetFirstName(False, homestate))
                    .SetLastName(GetLastName(False, homestate))
                    ' The photo pool follows the country name: the first range for Nigeria,
                    ' Argentina or Brazil, the third for China, and the second for any other
                    ' country. Each falls back to default.png when its count is zero.
                    If GetCountry(iCountry, False) = "Nigeria" Or GetCountry(iCountry, False) = "Argentina" Or GetCountry(iCountry, False) = "Brazil" Then
                        If BlackEnd > 0 Then
                            imgNum = RandomRange(1, BlackEnd) & ".png"
                        Else
                            imgNum = "default.png"
                        End If
                    ElseIf GetCountry(iCountry, False) = "China" Then
                        If AsianEnd > 0 Then
                            imgNum = RandomRange(2000, 1999 + AsianEnd) & ".png"
                        Else
                            imgNum = "default.png"
                        End If
                    Else
                        If WhiteEnd > 0 Then
                            imgNum = RandomRange(1000, 999 + WhiteEnd) & ".png"
                        Else
                            imgNum = "default.png"
                        End If
                    End If
                    ' International recruits store no school or town, and the home state field
                    ' holds the country name instead.
                    .SetHighSchool("")
                    .SetHomeTown("")
                    .SetHomeState(GetCountry(iCountry, False))
                End If
                ' Each band adds RandomRange steps of 10 to a base: 2% of rolls build on 600, 8%
                ' on 800, 60% on 900, 25% on 1000, 3% on 1100 and 2% on 1400.
                If sPlayer = "HSSR" Then
                    roll = RandomClass.Next(1, 101)
                    If roll <= 2 Then
                        .SAT = RandomRange(1, 40) * 10 + 600
                    ElseIf roll <= 10 Then
                        .SAT = RandomRange(1, 25) * 10 + 800
                    ElseIf roll <= 70 Then
                        .SAT = RandomRange(1, 20) * 10 + 900
                    ElseIf roll <= 95 Then
                        .SAT = RandomRange(1, 15) * 10 + 1000
                    ElseIf roll <= 98 Then
                        .SAT = RandomRange(1, 30) * 10 + 1100
                    Else
                        .SAT = RandomRange(1, 20) * 10 + 1400
                    End If
                    ' SAT values are multiples of 10. For these tiers, 1100 and up drop 100,
                    ' 900-990 gain 100, and both 800-890 and 1000-1090 gain 50 through the last
                    ' branch. Below 800 is unchanged.
                    If sType = "4star" Or sType = "4.5star" Or sType = "5star" Then
                        If .SAT >= 1100 Then
                            .SAT -= 100
                        ElseIf .SAT >= 900 And .SAT <= 990 Then
                            .SAT += 100
                        ElseIf .SAT >= 800 Then
                            .SAT += 50
                        End If
                    End If
                    ' GPA steps are tenths. Int(Rnd()*8)+1 is 1 to 8, giving 3.6 to 4.3 before the
                    ' cap at 4. The lower bands give 3.1-4.0, 2.8-3.2, 2.3-2.9, 2.1-2.5, 2.0-2.4
                    ' and 1.8-2.1.
                    If .SAT >= 1300 Then
                        .GPA = (Int(Rnd() * 8) + 1) / 10 + 3.5
                        If .GPA > 4 Then .GPA = 4
                    ElseIf .SAT >= 1100 Then
                        .GPA = (Int(Rnd() * 10) + 1) / 10 + 3
                    ElseIf .SAT >= 1000 Then
                        .GPA = (Int(Rnd() * 5) + 1) / 10 + 2.7
                    ElseIf .SAT >= 925 Then
                        .GPA = (Int(Rnd() * 7) + 1) / 10 + 2.2
                    ElseIf .SAT >= 875 Then
                        .GPA = (Int(Rnd() * 5) + 1) / 10 + 2
                    ElseIf .SAT >= 825 Then
                        .GPA = (Int(Rnd() * 5) + 1) / 10 + 1.9
                    Else
                        .GPA = (Int(Rnd() * 4) + 1) / 10 + 1.7
                    End If
                Else
                    ' Recruits other than high school seniors skip the SAT bands: SAT is 850 to
                    ' 1190 in steps of 10 and GPA is 2.1 to 2.7.
                    .SAT = Int(Rnd() * 35) * 10 + 850
                    .GPA = (Int(Rnd() * 7) + 1) / 10 + 2
                End If
                bUnique = True
                ' Only the 49 recruits just before iSpot are checked. A clash needs first name,
                ' last name and school all equal. International recruits all carry an empty
                ' school, so for them the name alone decides. A clash sends the loop back to
                ' redraw name, photo, home and test scores.
                If iSpot >= 50 Then
                    For h = 1 To 49
                        If RecruitList.Item(iSpot - h).GetFirstName = .GetFirstName And RecruitList.Item(iSpot - h).GetLastName = .GetLastName And RecruitList.Item(iSpot - h).GetHighSchool = .GetHighSchool Then
                            bUnique = False
                        End If
                    Next h
                Else
                    ' For spots below 50 the check runs over every earlier entry down to index 1.
                    ' Spot 1 checks nothing, so its first draw is accepted.
                    For h = 1 To (iSpot - 1)
                        If RecruitList.Item(iSpot - h).GetFirstName = .GetFirstName And RecruitList.Item(iSpot - h).GetLastName = .GetLastName And RecruitList.Item(iSpot - h).GetHighSchool = .GetHighSchool Then
                            bUnique = False
                        End If
                    Next
                End If
                ' On a clash, spots where iSpot Mod 3 is 1 or 2 consume one or two extra Rnd draws
                ' before the loop draws again. temp keeps only the last draw.
                If bUnique = False Then
                    If iSpot Mod 3 = 1 Then
                        For o = 1 To 1
                            temp = Int(Rnd() * 10)
                        Next
                    ElseIf iSpot Mod 3 = 2 Then
                        For o = 1 To 2
                            temp = Int(Rnd() * 10)
                        Next
                    ElseIf iSpot Mod 3 = 3 Then
                        For o = 1 To 3
                            temp = Int(Rnd() * 10)
                        Next
                    End If
                End If
            Loop
            ' Heights are in inches and display as feet-inches, so 77 shows "6-5". For guards the
            ' roll is drawn first but only used below four stars. An iPos outside 1 to 5 gets no
            ' height or weight here, yet still goes through MakeC below.
            If iPos = 1 Then
                roll = RandomClass.Next(1, 101)
                If sType = "5star" Or sType = "4.5star" Or sType = "4star" Then
                    ' Guards of four stars and up get 73 to 80 inches and 190 to 220 pounds. The
                    ' rest use percentile bands: 5% at 65 to 71 inches, 53% at 72 to 74, 40% at 75
                    ' to 77 and 2% at 77 to 78.
                    .Height = RandomRange(73, 80)
                    ' Int(.Height / 12) floors the floating division to whole feet, and the inches
                    ' are what remains after those feet, so 80 shows as "6-8".
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = RandomRange(190, 220)
                ElseIf roll <= 5 Then
                    ' 65 to 71 inches and 155 to 174 pounds.
                    .Height = Int(Rnd() * 7) + 65
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 20) + 155
                ElseIf roll <= 15 Then
                    ' The 6-15 and 16-58 bands share the 72 to 74 inch height and differ only in
                    ' weight: 155 to 194 pounds against 170 to 209.
                    .Height = Int(Rnd() * 3) + 72
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 40) + 155
                ElseIf roll <= 58 Then
                    .Height = Int(Rnd() * 3) + 72
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 40) + 170
                ElseIf roll <= 98 Then
                    .Height = Int(Rnd() * 3) + 75
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 50) + 170
                Else
                    .Height = Int(Rnd() * 2) + 77
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 50) + 170
                End If
            ElseIf iPos = 2 Then
                roll = RandomClass.Next(1, 101)
                ' Shooting guards of four stars and up get 76 to 80 inches and 195 to 230 pounds.
                ' The others split 58% at 72 to 74 inches, 38% at 75 to 77 and 4% at 77 to 78.
                If sType = "5star" Or sType = "4.5star" Or sType = "4star" Then
                    .Height = RandomRange(76, 80)
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = RandomRange(195, 230)
                ElseIf roll <= 58 Then
                    .Height = Int(Rnd() * 3) + 72
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 40) + 170
                ElseIf roll <= 96 Then
                    .Height = Int(Rnd() * 3) + 75
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 50) + 170
                Else
                    .Height = Int(Rnd() * 2) + 77
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 50) + 170
                End If
            ElseIf iPos = 3 Then
                roll = RandomClass.Next(1, 101)
                ' Small forwards: 17% are 75 to 77 inches and 83% are 78 to 80, and the taller
                ' group's weight starts 10 pounds higher.
                If roll <= 17 Then
                    .Height = Int(Rnd() * 3) + 75
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 50) + 185
                Else
                    .Height = Int(Rnd() * 3) + 78
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 50) + 195
                End If
            ElseIf iPos = 4 Then
                roll = RandomClass.Next(1, 101)
                ' Power forwards: 92% are 78 to 80 inches and 8% are 81 to 83, with the taller
                ' group weighing 210 to 249 pounds.
                If roll <= 92 Then
                    .Height = Int(Rnd() * 3) + 78
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 50) + 190
                Else
                    .Height = Int(Rnd() * 3) + 81
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 40) + 210
                End If
            ElseIf iPos = 5 Then
                roll = RandomClass.Next(1, 101)
                ' Centers: 5% are exactly 79 inches, 85% are 80 to 82, 9% are 83 to 85 and 1% are
                ' 86 to 88. Weight runs from a 220 minimum to a 309 maximum.
                If roll <= 5 Then
                    .Height = 79
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 50) + 220
                ElseIf roll <= 90 Then
                    .Height = Int(Rnd() * 3) + 80
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 50) + 230
                ElseIf roll <= 99 Then
                    .Height = Int(Rnd() * 3) + 83
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 60) + 250
                Else
                    .Height = Int(Rnd() * 3) + 86
                    .SetDisplayHeight(Int(.Height / 12) & "-" & .Height - (Int(.Height / 12) * 12))
                    .Weight = Int(Rnd() * 60) + 250
                End If
            End If
        End With
        ' GenerateBasics runs first, then the position builder, then SetInitialRatings. The credit
        ' scores below read the ratings these steps leave in slots 1 and 2.
        GenerateBasics(tempplayer)
        If iPos = 1 Then
            MakePG(tempplayer)
        ElseIf iPos = 2 Then
            MakeSG(tempplayer)
        ElseIf iPos = 3 Then
            MakeSF(tempplayer)
        ElseIf iPos = 4 Then
            MakePF(tempplayer)
        Else
            MakeC(tempplayer)
        End If
        SetInitialRatings(tempplayer)
        ' Each starting Year runs one DevelopPlayer pass, so the Year 2 group is developed twice
        ' before its value is scored.
        If tempplayer.Year > 0 Then
            For iYear = 1 To tempplayer.Year
                DevelopPlayer(tempplayer)
            Next
        End If
        With tempplayer
            ' In the sum below, scoring carries the steepest slope at 0.4143 per point above 29.
            ' Passing and defensive rebounding follow at 0.1429, then offensive rebounding at
            ' 0.05, blocks at 0.0357 and steals at 0.0214.
            RecruitWSSNScore = 0
            ' Each rating adds nothing below 10, and (r-10)*0.053 from 10 to 29. From 30 up it
            ' adds a per-rating slope plus an offset summing to 1.0 at 30, near the 1.007 reached
            ' at 29. Scoring 50 adds 21*0.4143+0.5857 = 9.286, about 761 after the 82 scale.
            If .GetScoring(1) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetScoring(1) - 29) * 0.4143 + 0.5857
            ElseIf .GetScoring(1) >= 10 Then
                RecruitWSSNScore += ((.GetScoring(1) - 10) * 0.053)
            End If

            If .GetPassing(1) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetPassing(1) - 29) * 0.1429 + 0.8571
            ElseIf .GetPassing(1) >= 10 Then
                RecruitWSSNScore += ((.GetPassing(1) - 10) * 0.053)
            End If

            If .GetOReb(1) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetOReb(1) - 29) * 0.05 + 0.95
            ElseIf .GetOReb(1) >= 10 Then
                RecruitWSSNScore += ((.GetOReb(1) - 10) * 0.053)
            End If

            If .GetDReb(1) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetDReb(1) - 29) * 0.1429 + 0.8571
            ElseIf .GetDReb(1) >= 10 Then
                RecruitWSSNScore += ((.GetDReb(1) - 10) * 0.053)
            End If

            If .GetBlock(1) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetBlock(1) - 29) * 0.0357 + 0.9643
            ElseIf .GetBlock(1) >= 10 Then
                RecruitWSSNScore += ((.GetBlock(1) - 10) * 0.053)
            End If

            If .GetSteal(1) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetSteal(1) - 29) * 0.0214 + 0.9786
            ElseIf .GetSteal(1) >= 10 Then
                RecruitWSSNScore += ((.GetSteal(1) - 10) * 0.053)
            End If

            ' Scaling by 82 puts the sum on the credit scale. A defender rating of 85 or more then
            ' adds a flat 200.
            RecruitWSSNScore *= 82

            If .GetDefender(1) >= 85 Then RecruitWSSNScore += 200
            ' Int truncates the scaled total before the step below. If all six ratings are under
            ' 10 and defender is under 85, the total is 0, and halving keeps it at 0.
            .Credits = Int(RecruitWSSNScore)
            ' Totals of 400 or more lose 190 and lower ones are halved, so 399 gives 199 while 400
            ' gives 210, and 761 gives 571.
            If .Credits >= 400 Then
                .Credits -= 190
            Else
                .Credits = Int(.Credits * 0.5)
            End If

            ' Same formula on the slot 2 ratings. CreditsPot subtracts a flat 390 with no floor,
            ' so it can be negative.
            RecruitWSSNScore = 0
            If .GetScoring(2) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetScoring(2) - 29) * 0.4143 + 0.5857
            ElseIf .GetScoring(2) >= 10 Then
                RecruitWSSNScore += ((.GetScoring(2) - 10) * 0.053)
            End If

            If .GetPassing(2) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetPassing(2) - 29) * 0.1429 + 0.8571
            ElseIf .GetPassing(2) >= 10 Then
                RecruitWSSNScore += ((.GetPassing(2) - 10) * 0.053)
            End If

            If .GetOReb(2) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetOReb(2) - 29) * 0.05 + 0.95
            ElseIf .GetOReb(2) >= 10 Then
                RecruitWSSNScore += ((.GetOReb(2) - 10) * 0.053)
            End If

            If .GetDReb(2) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetDReb(2) - 29) * 0.1429 + 0.8571
            ElseIf .GetDReb(2) >= 10 Then
                RecruitWSSNScore += ((.GetDReb(2) - 10) * 0.053)
            End If

            If .GetBlock(2) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetBlock(2) - 29) * 0.0357 + 0.9643
            ElseIf .GetBlock(2) >= 10 Then
                RecruitWSSNScore += ((.GetBlock(2) - 10) * 0.053)
            End If

            If .GetSteal(2) >= 30 Then
                RecruitWSSNScore = RecruitWSSNScore + (.GetSteal(2) - 29) * 0.0214 + 0.9786
            ElseIf .GetSteal(2) >= 10 Then
                RecruitWSSNScore += ((.GetSteal(2) - 10) * 0.053)
            End If

            RecruitWSSNScore *= 82

            If .GetDefender(2) >= 85 Then RecruitWSSNScore += 200
            ' Example: six slot 2 ratings of exactly 30 each add about 1.0, so the sum scales to
            ' about 492, and subtracting 390 leaves a CreditsPot of about 102.
            .CreditsPot = Int(RecruitWSSNScore - 390)
        End With
        With tempplayer
            ' UIID is -7 to 4, scaling each stat by 0.93 to 1.04.
            UIID = Int(Rnd() * 12) - 7
            ' tempStat keeps the tens digit of the rating and adds 1 to 10. Scoring 60 with
            ' tempStat 61, Rnd 0.5 and UIID 0 gives 49*0.25+1.5+8 = 21.75 points.
            tempStat = Int(.GetScoring(2) / 10) * 10 + Int(Rnd() * 10) + 1
            .PPG = (1 + (UIID / 100)) * ((tempStat - 12) * 0.25 + Rnd() * 3 + 8)
            UIID = Int(Rnd() * 12) - 7
            ' Passing adds only 1 to 5 to its tens digit, against 1 to 10 for scoring.
            tempStat = Int(.GetPassing(2) / 10) * 10 + Int(Rnd() * 5) + 1
            ' Point guards get a base of 1 assist and a steeper 0.16 slope.
            If .Position = 1 Then
                ' Example with UIID 0: passing 60 can give a tempStat of 63. A point guard then
                ' gets (63 - 17) * 0.16 + 1 = 8.36 assists, and other positions get 46 * 0.11 =
                ' 5.06.
                .APG = (1 + (UIID / 100)) * ((tempStat - 17) * 0.16 + 1)
            Else
                .APG = (1 + (UIID / 100)) * ((tempStat - 17) * 0.11)
            End If
            UIID = Int(Rnd() * 12) - 7
            ' Here there is no Int around the division, so /10*10 gives back the full rating.
            ' Offense is weighted at 30% and defense at 70%: OReb 40 and DReb 60, each with 3
            ' added, give Int(12.9) + Int(44.1) = 56.
            tempStat = Int((.GetOReb(2) / 10 * 10 + Int(Rnd() * 5) + 1) * 0.3) + Int((.GetDReb(2) / 10 * 10 + Int(Rnd() * 5) + 1) * 0.7)
            If .Position <= 3 Then
                ' Positions 1 to 3 use the flatter 0.175 slope with a random bonus of up to 2, and
                ' positions 4 and up use 0.225 with a bonus of up to 6. A tempStat of 56 with UIID
                ' 0 gives 5.95 plus the bonus at position 3.
                .RPG = (1 + (UIID / 100)) * ((tempStat - 22) * 0.175 + Rnd() * 2)
            Else
                .RPG = (1 + (UIID / 100)) * ((tempStat - 22) * 0.225 + Rnd() * 6)
            End If
            UIID = Int(Rnd() * 12) - 7
            tempStat = Int(.GetBlock(2) / 10) * 10 + Int(Rnd() * 5) + 1
            ' Point guards subtract 22 instead of 17, so they need a higher block rating before
            ' blocks turn positive.
            If .Position = 1 Then
                .BPG = (1 + (UIID / 100)) * ((tempStat - 22) * 0.05)
            ElseIf .Position <= 3 Then
                ' Positions 2 and 3 use 0.05 per point and positions 4 and up use 0.11, both
                ' offset by 17. A tempStat of 37 at UIID 0 therefore gives 1.0 or 2.2 blocks.
                .BPG = (1 + (UIID / 100)) * ((tempStat - 17) * 0.05)
            Else
                .BPG = (1 + (UIID / 100)) * ((tempStat - 17) * 0.11)
            End If
            UIID = Int(Rnd() * 12) - 7
            tempStat = Int(.GetSteal(2) / 10) * 10 + Int(Rnd() * 5) + 1
            .SPG = (1 + (UIID / 100)) * ((tempStat - 17) * 0.095)
            ' The linear formulas go negative for low ratings; a steal rating of 10 gives tempStat
            ' 11 to 15 and a negative SPG. Each stat is therefore floored at 0.
            If .PPG < 0 Then .PPG = 0
            If .APG < 0 Then .APG = 0
            If .RPG < 0 Then .RPG = 0
            If .BPG < 0 Then .BPG = 0
            If .SPG < 0 Then .SPG = 0
        End With
        RecruitList.Add(tempplayer)
        ' Relies on RecruitList already holding iSpot entries before the Add, so the new recruit
        ' lands at index iSpot. The duplicate check above reads the same indices.
        tempRecruit = RecruitList.Item(iSpot)
        With tempRecruit
            ' Copies each field of tempplayer onto the stored entry: both slots for every rating,
            ' and every index of the array fields, with 1 to 363 the largest range.
            .Qualified = tempplayer.Qualified
            .Signed = tempplayer.Signed
            For r = 1 To 363
                .SetScholarshipOffer(tempplayer.GetScholarshipOffer(r), r)
                .SetVisited(tempplayer.GetVisited(r), r)
            Next r
            .Verbal = tempplayer.Verbal
            .FG3APG = tempplayer.FG3APG
            .FG3Percent = tempplayer.FG3Percent
            .APG = tempplayer.APG
            .BPG = tempplayer.BPG
            .FGAPG = tempplayer.FGAPG
            .FGPercent = tempplayer.FGPercent
            .FPG = tempplayer.FPG
            .FTPercent = tempplayer.FTPercent
            .GPA = tempplayer.GPA
            .MPG = tempplayer.MPG
            .PPG = tempplayer.PPG
            .RPG = tempplayer.RPG
            .SPG = tempplayer.SPG
            .TOPG = tempplayer.TOPG
            .Age = tempplayer.Age
            .SetAthletic(tempplayer.GetAthletic(1), 1)
            .SetAthletic(tempplayer.GetAthletic(2), 2)
            .SetBballIQ(tempplayer.GetBballIQ(1), 1)
            .SetBballIQ(tempplayer.GetBballIQ(2), 2)
            .SetBlock(tempplayer.GetBlock(1), 1)
            .SetBlock(tempplayer.GetBlock(2), 2)
            .CampAttend = tempplayer.CampAttend
            .CommittedTeam = tempplayer.CommittedTeam
            .Consistency = tempplayer.Consistency
            .SetDefender(tempplayer.GetDefender(1), 1)
            .SetDefender(tempplayer.GetDefender(2), 2)
            For r = 1 To 10
                .SetDefenseAware(tempplayer.GetDefenseAware(r), r)
            Next r
            .SetDiscipline(tempplayer.GetDiscipline(1), 1)
            .SetDiscipline(tempplayer.GetDiscipline(2), 2)
            .SetDrawFoul(tempplayer.GetDrawFoul(1), 1)
            .SetDrawFoul(tempplayer.GetDrawFoul(2), 2)
            .SetDReb(tempplayer.GetDReb(1), 1)
            .SetDReb(tempplayer.GetDReb(2), 2)
            .Durability = tempplayer.Durability
            .SetFG3(tempplayer.GetFG3(1), 1)
            .SetFG3(tempplayer.GetFG3(2), 2)
            .SetFGD(tempplayer.GetFGD(1), 1)
            .SetFGD(tempplayer.GetFGD(2), 2)
            .SetFGI(tempplayer.GetFGI(1), 1)
            .SetFGI(tempplayer.GetFGI(2), 2)
            .SetFGJ(tempplayer.GetFGJ(1), 1)
            .SetFGJ(tempplayer.GetFGJ(2), 2)
            .SetFT(tempplayer.GetFT(1), 1)
            .SetFT(tempplayer.GetFT(2), 2)
            For r = 1 To 4
                .SetWSSNRank(tempplayer.GetWSSNRank(r), r)
                .SetWSSNRankLast(tempplayer.GetWSSNRankLast(r), r)
            Next r
            .SetHandling(tempplayer.GetHandling(1), 1)
            .SetHandling(tempplayer.GetHandling(2), 2)
            .Height = tempplayer.Height
            For r = 1 To 363
                .SetInterest(tempplayer.GetInterest(r), r)
            Next r
            For r = 1 To 2
                .SetNationalRank(tempplayer.GetNationalRank(r), r)
                .SetNationalRankLast(tempplayer.GetNationalRankLast(r), r)
            Next r
            .NumParents = tempplayer.NumParents
            For r = 1 To 10
                .SetOffenseAware(tempplayer.GetOffenseAware(r), r)
            Next r
            .SetOReb(tempplayer.GetOReb(1), 1)
            .SetOReb(tempplayer.GetOReb(2), 2)
            .ParentInfluence = tempplayer.ParentInfluence
            For r = 1 To 2
                .SetParentsSchools(tempplayer.GetParentsSchools(r), r)
            Next r
            For r = 1 To 7
                .SetParentWants(tempplayer.GetParentWants(r), r)
            Next r
            For r = 1 To 5
                .SetParentsTop(tempplayer.GetParentsTop(r), r)
            Next r
            .ParentsWealth = tempplayer.ParentsWealth
            .SetPassing(tempplayer.GetPassing(1), 1)
            .SetPassing(tempplayer.GetPassing(2), 2)
            .Personality = tempplayer.Personality
            For r = 1 To 10
                .SetPlayerTop(tempplayer.GetPlayerTop(r), r)
            Next r
            For r = 1 To 7
                .SetPlayerWants(tempplayer.GetPlayerWants(r), r)
            Next r
            For r = 1 To 363
                .SetPointsSpent(tempplayer.GetPointsSpent(r), r)
                .SetBribes(tempplayer.GetBribes(r), r)
            Next r
            .Popularity = tempplayer.Popularity
            .Position = tempplayer.Position
            .PrefDrive = tempplayer.PrefDrive
            .PrefDunk = tempplayer.PrefDunk
            .PrefJumper = tempplayer.PrefJumper
            .PrefPerim = tempplayer.PrefPerim
            .PrefPost = tempplayer.PrefPost
            For r = 1 To 2
                .SetRegionRank(tempplayer.GetRegionRank(r), r)
                .SetRegionRankLast(tempplayer.GetRegionRankLast(r), r)
            Next r
            .SAT = tempplayer.SAT
            .SetScoring(tempplayer.GetScoring(1), 1)
            .SetScoring(tempplayer.GetScoring(2), 2)
            .SetSteal(tempplayer.GetSteal(1), 1)
            .SetSteal(tempplayer.GetSteal(2), 2)
            .Weight = tempplayer.Weight
            .WorkEthic = tempplayer.WorkEthic
            .Year = tempplayer.Year
            .Credits = tempplayer.Credits
            .CreditsPot = tempplayer.CreditsPot
            For r = 1 To 363
                .SetScoutedCredits(tempplayer.GetScoutedCredits(r), r)
            Next r
            .SetDisplayHeight(tempplayer.GetDisplayHeight)
            .SetFirstName(tempplayer.GetFirstName)
            .SetHighSchool(tempplayer.GetHighSchool)
            .SetHomeState(tempplayer.GetHomeState)
            .SetHomeTown(tempplayer.GetHomeTown)
            .SetLastName(tempplayer.GetLastName)
            .Country = tempplayer.Country
            ' imgNum holds the value from the last pass of the uniqueness loop.
            .SetPhoto(imgNum)
            ' Val reads the number before ".png": "1005.png" is model 1005, and "default.png" is
            ' model 0, as create3.SetupPlayers.vb sets when there is no photo.
            .ModelNumber = Val(imgNum)
        End With
    End Sub
End Module
