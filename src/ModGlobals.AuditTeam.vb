' Runs two recurring simulation steps against the module's shared game state. AuditTeam draws one
' team at random and scores its rows in the Bribes table by severity and age. A roll of 1 to 100
' then decides the outcome: it may settle the case with scholarship and postseason bans, penalties
' for one coach and a MediaNews story. It may instead only post a story that an investigation has
' opened, or do nothing. UpdateSuggestion applies one SuggestionList entry to its player, shifting
' offensive preference ratings, GPA or personality values, and most changes depend on a roll
' against the player's WorkEthic. Both read League and change entries of the global TeamList,
' CoachList or PlayerList lists, and take every chance from RandomRange.
Imports ElectricUI.Au.DataAccess

Partial Module ModGlobals
    'global variables-----------------------
    '------Database Access---------------


    Private Sub AuditTeam()
        'Is called from an recurring event list that allows for checks on programs that have had past or present scandal.
        Dim iTeam As Integer
        Dim x As Integer
        Dim iRoll As Integer
        ' Set when any bribe row names the team's current head coach; it later decides whether
        ' that coach or another coach takes the penalties.
        Dim investigate As Boolean
        Dim bribes As String
        Dim iBribeScore As Integer
        ' Holds the CoachID of the last row that does not match the current head coach, so when
        ' several other coaches appear only the last one read is penalized; it stays 0 if no row
        ' sets it.
        Dim bribeCoachID As Integer
        Dim insertParams As New List(Of insertParameterSQLite)
        Dim insertQry As String
        Dim AuditTeamData_gameDB As List(Of Dictionary(Of String, Object))

        AuditTeamData_gameDB = New List(Of Dictionary(Of String, Object))


        ' Each call audits one team picked from 1 to League.NumTeams, so a team is only checked
        ' when the draw lands on it.
        iTeam = RandomRange(1, League.NumTeams)
        iBribeScore = 0
        investigate = False
        bribes = ""
        ' Every Bribes row for the team comes back whatever its season; age is weighed only in the
        ' score below.
        AuditTeamData_gameDB = g_gameDB.loadDataListSQL("SELECT * FROM Bribes WHERE TeamID = " & iTeam)
        For Each bribeDataRow In AuditTeamData_gameDB
            With bribeDataRow
                ' When the team has no head coach (ID 0 or less), every row's coach becomes the
                ' candidate in bribeCoachID.
                If TeamList.Item(iTeam).GetCoachID(1) > 0 Then
                    If bribeDataRow("CoachID") = CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).UniqueCID Then
                        investigate = True
                    Else
                        bribeCoachID = CInt(bribeDataRow("CoachID"))
                    End If
                Else
                    bribeCoachID = CInt(bribeDataRow("CoachID"))

                End If
                ' Every player is listed in the story, including rows too old to add to the score.
                bribes = bribes & bribeDataRow("Player") & "<br>"

                ' Rows more than 8 seasons old add nothing. Within that window each BribeID has a
                ' weight (4, 10, 15, 30, 60, 85 for IDs 1 to 6), scaled by (8 - age) / 8 and
                ' truncated. A BribeID 4 row from two seasons ago adds Int(30 * 6 / 8) = Int(22.5)
                ' = 22, and a row exactly 8 seasons old adds 0. Other BribeIDs add nothing.
                If League.SeasonID - bribeDataRow("SeasonID") <= 8 Then
                    If bribeDataRow("BribeID") = 1 Then
                        iBribeScore += Int(4 * ((8 - (League.SeasonID - bribeDataRow("SeasonID"))) / 8))
                    ElseIf bribeDataRow("BribeID") = 2 Then
                        iBribeScore += Int(10 * ((8 - (League.SeasonID - bribeDataRow("SeasonID"))) / 8))
                    ElseIf bribeDataRow("BribeID") = 3 Then
                        iBribeScore += Int(15 * ((8 - (League.SeasonID - bribeDataRow("SeasonID"))) / 8))
                    ElseIf bribeDataRow("BribeID") = 4 Then
                        iBribeScore += Int(30 * ((8 - (League.SeasonID - bribeDataRow("SeasonID"))) / 8))
                    ElseIf bribeDataRow("BribeID") = 5 Then
                        iBribeScore += Int(60 * ((8 - (League.SeasonID - bribeDataRow("SeasonID"))) / 8))
                    ElseIf bribeDataRow("BribeID") = 6 Then
                        iBribeScore += Int(85 * ((8 - (League.SeasonID - bribeDataRow("SeasonID"))) / 8))
                    End If
                End If
            End With
        Next
        ' The summed score works as a percentage chance: a score of 0 never triggers the finding
        ' and a score of 100 or more always does.
        iRoll = RandomRange(1, 100)
        If iRoll <= iBribeScore Then
            'announce investigation
            insertQry = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, Conf, Conf2, StoryValue, PersonType) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @Conf, @Conf2, @StoryValue, @PersonType)"
            bribes = "The investigation of the " & TeamList.Item(iTeam).GetSchoolName() & " basketball program came to a shocking conclusion today as it was found that the following player(s) had received bribes in order to attend the school.<br><br>" & bribes
            ' A score up to 10 costs one scholarship year only. Above 10, scholarships are lost
            ' for Int(score / 20) + 2 years and the postseason for Int(score / 20) + 1 years, each
            ' capped at 4. A score of 45 gives Int(2.25) = 2, so 4 scholarship years and a 3 year
            ' ban, and any score of 40 or more reaches the 4 year scholarship cap.
            If iBribeScore <= 10 Then
                TeamList.Item(iTeam).NoScholYearsLeft = 1
                bribes = bribes & "<br><br>Since the findings were on a relatively minor scale the school has only been punished with a year's loss of scholarships to be served next season."
            Else
                TeamList.Item(iTeam).NoScholYearsLeft = CInt(Int(iBribeScore / 20) + 2)
                TeamList.Item(iTeam).NoTournYearsLeft = CInt(Int(iBribeScore / 20) + 1)
                If TeamList.Item(iTeam).NoScholYearsLeft > 4 Then TeamList.Item(iTeam).NoScholYearsLeft = 4
                If TeamList.Item(iTeam).NoTournYearsLeft > 4 Then TeamList.Item(iTeam).NoTournYearsLeft = 4
                bribes = bribes & "<br><br>With the findings showing heavy infractions the school has been penalized " & TeamList.Item(iTeam).NoScholYearsLeft & " years without the ability to offer scholarships and will be serve a " & TeamList.Item(iTeam).NoTournYearsLeft & " year postseason ban as well."
            End If
            ' When the current head coach was named, that coach loses Int(score * 0.2) integrity
            ' (floored at 0) and 10 historical reputation, and FireRating is set to -100.
            If investigate = True Then
                CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).Integrity -= Int(iBribeScore * 0.2)
                If CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).Integrity < 0 Then CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).Integrity = 0
                ' Both recruiting ratings are cut to 90% only when the first one is above zero;
                ' the same rule holds for the other coach below.
                If CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetRecruiting(1) > 0 Then
                    CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).SetRecruiting(Int(CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetRecruiting(1) * 0.9), 1)
                    CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).SetRecruiting(Int(CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetRecruiting(2) * 0.9), 2)
                End If
                CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).HistoricalRep -= 10
                CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).FireRating = -100
                bribes = bribes & " The findings also concluded that current men's basketball coach " & CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetLastName & " is suspected of having direct knowledge of the infractions and will likely be removed as head basketball coach at the end of the season."
            Else
                ' Otherwise the story clears the current coach, if there is one. The penalties
                ' then go to the coach in bribeCoachID, found by scanning CoachList for a matching
                ' UniqueCID.
                If TeamList.Item(iTeam).GetCoachID(1) > 0 Then bribes = bribes & " The findings concluded that current men's basketball coach " & CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetLastName & " was not involved with any of the activity and will receive no reprimand from the school."
                For x = 1 To CoachList.Count()
                    If CoachList.Item(x).UniqueCID = bribeCoachID Then
                        CoachList.Item(x).Integrity -= Int(iBribeScore * 0.2)
                        If CoachList.Item(x).Integrity < 0 Then CoachList.Item(x).Integrity = 0
                        If CoachList.Item(x).GetRecruiting(1) > 0 Then
                            CoachList.Item(x).SetRecruiting(Int(CoachList.Item(x).GetRecruiting(1) * 0.9), 1)
                            CoachList.Item(x).SetRecruiting(Int(CoachList.Item(x).GetRecruiting(2) * 0.9), 2)
                        End If
                        CoachList.Item(x).HistoricalRep -= 10
                        ' Only a coach who has a team and is Level 1 gets a FireRating drop of 2
                        ' to 9 and a mention in the story; the other penalties apply wherever the
                        ' coach is.
                        If CoachList.Item(x).TeamID > 0 And CoachList.Item(x).Level = 1 Then
                            CoachList.Item(x).FireRating = CoachList.Item(x).FireRating - RandomRange(2, 9)
                            bribes = bribes & " However, " & TeamList.Item(CoachList.Item(x).TeamID).GetSchoolName() & " men's basketball coach " & CoachList.Item(x).GetFirstName & " " & CoachList.Item(x).GetLastName & " was mentioned as potentially having involvement with the illegal activity. There has been no mention of whether or not he will be disciplined by his current school."
                        End If
                        ' Setting the loop variable to Count makes Next step past the end, so the
                        ' scan stops at the first matching coach.
                        x = CoachList.Count()
                    End If
                Next
            End If

            ' The story is filed as type 6 with a fixed StoryValue of 1000, tied to the team and
            ' its conference through MainTeam and Conf.
            insertParams = New List(Of insertParameterSQLite)
            insertParams.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
            insertParams.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 6})      'this is a Coach crime story
            insertParams.Add(New insertParameterSQLite With {.name = "@Title", .value = TeamList.Item(iTeam).GetSchoolName})
            insertParams.Add(New insertParameterSQLite With {.name = "@Story", .value = bribes})
            insertParams.Add(New insertParameterSQLite With {.name = "@RefID", .value = 0})
            insertParams.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = iTeam})
            insertParams.Add(New insertParameterSQLite With {.name = "@Conf", .value = TeamList.Item(iTeam).ConferenceID})
            insertParams.Add(New insertParameterSQLite With {.name = "@Conf2", .value = 0})
            insertParams.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = 1000})
            insertParams.Add(New insertParameterSQLite With {.name = "@PersonType", .value = "T"})
            g_gameDB.preparedInsert(insertQry, insertParams)

        Else
            ' After a miss, iRoll becomes how far the roll landed above the score.
            iRoll = (iRoll - iBribeScore)
            ' A roll that misses by 1 to 10 only announces an investigation, with no penalties;
            ' for a score of 30 that means rolls 31 to 40. Scores under 10 never announce, and
            ' scores above 90 leave fewer than 10 rolls above them.
            If iRoll <= 10 And iBribeScore >= 10 Then
                'give only a small chance of exposing a scandal anyway before the news gets out.
                bribes = "The " & League.GetLeagueName() & " announced today that they would be opening up an investigation into the recruiting activities of the " & TeamList.Item(iTeam).GetSchoolName() & " men's basketball program. Allegations of illegal recruitment have surfaced in recent weeks although both the school's administration and coaching staff deny the claims as baseless."
                ' Uses the same MediaNews fields as the finding story and differs only in the
                ' story text.
                insertParams = New List(Of insertParameterSQLite)
                insertParams.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                insertParams.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 6})      'this is a Coach crime story
                insertParams.Add(New insertParameterSQLite With {.name = "@Title", .value = TeamList.Item(iTeam).GetSchoolName()})
                insertParams.Add(New insertParameterSQLite With {.name = "@Story", .value = bribes})
                insertParams.Add(New insertParameterSQLite With {.name = "@RefID", .value = 0})
                insertParams.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = iTeam})
                insertParams.Add(New insertParameterSQLite With {.name = "@Conf", .value = TeamList.Item(iTeam).ConferenceID})
                insertParams.Add(New insertParameterSQLite With {.name = "@Conf2", .value = 0})
                insertParams.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = 1000})
                insertParams.Add(New insertParameterSQLite With {.name = "@PersonType", .value = "T"})
                insertQry = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, Conf, Conf2, StoryValue, PersonType) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @Conf, @Conf2, @StoryValue, @PersonType)"
                g_gameDB.preparedInsert(insertQry, insertParams)

            End If
        End If

    End Sub


    ''' <summary>
    ''' The SuggestionID range picks the kind of change: 11 to 49 shift offensive preference
    ''' ratings, 51 to 53 raise GPA, and 61 to 64 change personality values. IDs of 100 or more
    ''' change nothing.
    ''' </summary>
    Private Sub UpdateSuggestion(iSuggest As Integer)
        ' Handles the development of a player's ratings and GPA from coach initiated suggestions
        Dim iPlay As Integer
        Dim iChange As Integer
        Dim tempplay As clsPlayer
        iPlay = SuggestionList.Item(iSuggest).Player
        tempplay = PlayerList.Item(iPlay)

        ' For IDs 11 to 49 the tens digit, Int(ID / 10), names the skill raised (1 PrefPerim, 2
        ' PrefJumper, 3 PrefPost, 4 PrefDrive). The units digit, ID - Int(ID / 10) * 10, names the
        ' skill lowered, with the same numbering. ID 23 raises PrefJumper and lowers PrefPost.
        If SuggestionList.Item(iSuggest).SuggestionID > 10 And SuggestionList.Item(iSuggest).SuggestionID < 50 Then
            ' A tens digit of 4 raises PrefDrive and lowers nothing. The raise lands only when a
            ' roll of 1 to 100 is at or below WorkEthic, so higher work ethic makes it more
            ' likely.
            If Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 4 Then 'has to only improve the dominant ability that is affected
                iChange = tempplay.PrefDrive - SuggestionList.Item(iSuggest).OldRating
                ' Length / 28 is the share of the gap applied. With OldRating 40, PrefDrive 60 and
                ' Length 14, iChange is Int(0.5 * 20) = 10 and PrefDrive becomes 50.
                iChange = Int(SuggestionList.Item(iSuggest).Length / 28 * iChange)
                If RandomRange(1, 100) <= tempplay.WorkEthic Then tempplay.PrefDrive = SuggestionList.Item(iSuggest).OldRating + iChange
            ElseIf SuggestionList.Item(iSuggest).SuggestionID - Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10 = 4 Then
                iChange = SuggestionList.Item(iSuggest).OldRating2
                iChange = Int(SuggestionList.Item(iSuggest).Length / 28 * iChange)
                If RandomRange(1, 100) <= tempplay.WorkEthic Then tempplay.PrefDrive = SuggestionList.Item(iSuggest).OldRating2 - iChange
            Else
                If Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 1 Then
                    ' The gap is the player's current rating in the raised skill minus OldRating.
                    ' Int rounds down, so a negative gap grows in size: Int(0.5 * -5) = -3, which
                    ' lowers the raised skill and lifts the lowered one.
                    iChange = tempplay.PrefPerim - SuggestionList.Item(iSuggest).OldRating
                ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 2 Then
                    iChange = tempplay.PrefJumper - SuggestionList.Item(iSuggest).OldRating
                ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 3 Then
                    iChange = tempplay.PrefPost - SuggestionList.Item(iSuggest).OldRating
                End If
                ' A Length of 28 applies the whole gap, and longer lengths apply more than the
                ' gap.
                iChange = Int(SuggestionList.Item(iSuggest).Length / 28 * iChange)
                ' A positive gain is capped at OldRating2, so the skill given up, later set to
                ' OldRating2 - iChange, cannot drop below zero. A units digit of 0 sets no cap and
                ' gives up no skill.
                If iChange > 0 Then
                    If SuggestionList.Item(iSuggest).SuggestionID - Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10 = 1 Then
                        If iChange > SuggestionList.Item(iSuggest).OldRating2 Then iChange = SuggestionList.Item(iSuggest).OldRating2 'because skills can not cross the loneStar line because Jumpers naturally have better perimeter skills than bigs by a self-limiting factor.
                    ElseIf SuggestionList.Item(iSuggest).SuggestionID - Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10 = 2 Then
                        If iChange > SuggestionList.Item(iSuggest).OldRating2 Then iChange = SuggestionList.Item(iSuggest).OldRating2
                    ElseIf SuggestionList.Item(iSuggest).SuggestionID - Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10 = 3 Then
                        If iChange > SuggestionList.Item(iSuggest).OldRating2 Then iChange = SuggestionList.Item(iSuggest).OldRating2
                    End If
                End If
                ' One WorkEthic roll decides both writes, so the raise and the matching loss land
                ' together or not at all.
                If RandomRange(1, 100) <= tempplay.WorkEthic Then
                    If Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 1 Then
                        tempplay.PrefPerim = SuggestionList.Item(iSuggest).OldRating + iChange
                    ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 2 Then
                        tempplay.PrefJumper = SuggestionList.Item(iSuggest).OldRating + iChange
                    ElseIf Int(SuggestionList.Item(iSuggest).SuggestionID / 10) = 3 Then
                        tempplay.PrefPost = SuggestionList.Item(iSuggest).OldRating + iChange
                    End If
                    ' This write comes after the raise, so when both digits name the same skill,
                    ' as in ID 22, that skill ends at OldRating2 - iChange.
                    If SuggestionList.Item(iSuggest).SuggestionID - Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10 = 1 Then
                        tempplay.PrefPerim = SuggestionList.Item(iSuggest).OldRating2 - iChange
                    ElseIf SuggestionList.Item(iSuggest).SuggestionID - Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10 = 2 Then
                        tempplay.PrefJumper = SuggestionList.Item(iSuggest).OldRating2 - iChange
                    ElseIf SuggestionList.Item(iSuggest).SuggestionID - Int(SuggestionList.Item(iSuggest).SuggestionID / 10) * 10 = 3 Then
                        tempplay.PrefPost = SuggestionList.Item(iSuggest).OldRating2 - iChange
                    End If
                End If
            End If
        ElseIf SuggestionList.Item(iSuggest).SuggestionID < 60 Then
            'handles work ethic GPA improvements

            If SuggestionList.Item(iSuggest).SuggestionID = 51 Then
                ' For IDs 51 to 53 a roll of 1 to 110 must be at or below WorkEthic - 10. A
                ' WorkEthic of 60 passes on 50 of the 110 values, and a WorkEthic of 10 or less
                ' never passes. A coin flip then picks the larger or smaller gain, scaled by
                ' Length / 7: ID 52 with Length 14 adds 0.4 or 0.2, and the smaller case of ID 51
                ' adds nothing.
                If RandomRange(1, 110) <= tempplay.WorkEthic - 10 Then
                    If RandomRange(1, 100) <= 50 Then
                        tempplay.GPA = tempplay.GPA + SuggestionList.Item(iSuggest).Length / 7 * 0.1
                    Else
                        tempplay.GPA = tempplay.GPA
                    End If
                End If
            ElseIf SuggestionList.Item(iSuggest).SuggestionID = 52 Then
                If RandomRange(1, 110) <= tempplay.WorkEthic - 10 Then
                    If RandomRange(1, 100) <= 50 Then
                        tempplay.GPA = tempplay.GPA + SuggestionList.Item(iSuggest).Length / 7 * 0.2
                    Else
                        tempplay.GPA = tempplay.GPA + SuggestionList.Item(iSuggest).Length / 7 * 0.1
                    End If
                End If
            ElseIf SuggestionList.Item(iSuggest).SuggestionID = 53 Then
                If RandomRange(1, 110) <= tempplay.WorkEthic - 10 Then
                    If RandomRange(1, 100) <= 50 Then
                        tempplay.GPA = tempplay.GPA + SuggestionList.Item(iSuggest).Length / 7 * 0.25
                    Else
                        tempplay.GPA = tempplay.GPA + SuggestionList.Item(iSuggest).Length / 7 * 0.1
                    End If
                End If
            End If

            ' The cap runs for every ID that reaches this branch, including IDs of 10 or below, 50
            ' and 54 to 59. These match no case, so for them only an existing GPA above 4.0
            ' changes.
            If tempplay.GPA > 4.0# Then tempplay.GPA = 4.0#
        ElseIf SuggestionList.Item(iSuggest).SuggestionID < 100 Then
            'these suggestions are provided by dorm advisors to allow for personality improvements of a character.
            If SuggestionList.Item(iSuggest).SuggestionID = 61 Then
                ' Each dorm suggestion applies only when a roll of 1 to 100 is at or below
                ' WorkEthic. IDs 61, 63 and 64 raise Personality by growing ranges, and 63 and 64
                ' also add to AttitudeC.
                If RandomRange(1, 100) <= tempplay.WorkEthic Then
                    tempplay.Personality += RandomRange(1, 4)
                End If
            ElseIf SuggestionList.Item(iSuggest).SuggestionID = 62 Then
                If RandomRange(1, 100) <= tempplay.WorkEthic Then
                    ' Destiny is replaced outright rather than adjusted, so it can go down as well
                    ' as up.
                    tempplay.Destiny = RandomRange(1, 100) 'is random, you can get better (or worse)
                End If
            ElseIf SuggestionList.Item(iSuggest).SuggestionID = 63 Then
                If RandomRange(1, 100) <= tempplay.WorkEthic Then
                    tempplay.Personality += RandomRange(5, 14)
                    tempplay.AttitudeC += 5#
                End If
            ElseIf SuggestionList.Item(iSuggest).SuggestionID = 64 Then
                If RandomRange(1, 100) <= tempplay.WorkEthic Then
                    tempplay.Personality += RandomRange(10, 19)
                    tempplay.AttitudeC += 10#
                End If
            End If
            ' Personality and AttitudeC are capped at 100 for every ID from 60 to 99, even when no
            ' case matched; nothing here sets a lower limit.
            If tempplay.Personality > 100 Then tempplay.Personality = 100
            If tempplay.AttitudeC > 100.0# Then tempplay.AttitudeC = 100.0#
        End If

        tempplay = Nothing
    End Sub


End Module
