Partial Module modProcesses
    Private Sub WeeklyActivity()

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer ' index variables
        Dim highrating As Long
        Dim newrating As Long
        Dim tempG As Integer
        Dim highindex As Integer
        Dim currentindex As Integer
        Dim opponentID As Integer

        Dim MyAward As New clsAward
        Dim MyPractice As New CPractice
        Dim MyRecruits As New CRecruiting
        Dim MyEndSeason As New CEndSeason


        ' Runs only on this exact date.
        If ModGlobals.League.GameDate = 308 Then
            DeclarePlayers()
        End If

        ' update Power Rankings
        If ModGlobals.League.GameDate <= 316 Then
            UpdateNorton()
            UpdateRankings()
        End If


        ' review the practice every Monday morning
        MyPractice.InitializePractice()

        ' re-read the recruiting lists
        MyRecruits.InitializeRecruiting(False)

        ' All rating, projection and awards are skipped after date 294.
        If ModGlobals.League.GameDate <= 294 Then
            ' rate the players of the coming opponents for teams with a human coach
            For j = 1 To TeamList.Count
                ' Or does not short-circuit, so both coach lookups always run. The team qualifies
                ' if either coach is human.
                If CoachList.Item(TeamList.Item(j).GetCoachID(1)).IsHuman Or CoachList.Item(TeamList.Item(j).GetCoachID(TeamList.Item(j).GetAssignedCoach(2))).IsHuman Then
                    ' Picks the schedule days a week ahead of today. For example, GameDate 210
                    ' scans ScheduleList days 22 to 28, and every game there involving the team
                    ' rates that opponent.
                    For i = (ModGlobals.League.GameDate - 196 + 8) To (ModGlobals.League.GameDate - 196 + 14)
                        ' Schedule indexes above 142 are never read, so near the end of this
                        ' window fewer days are scanned.
                        If i <= 142 Then
                            For k = 1 To ScheduleList(i).Count
                                If ScheduleList(i).Item(k).Home = TeamList.Item(j).TeamID Then
                                    opponentID = ScheduleList(i).Item(k).Visitor
                                ElseIf ScheduleList(i).Item(k).Visitor = TeamList.Item(j).TeamID Then
                                    opponentID = ScheduleList(i).Item(k).Home
                                Else
                                    ' Reset for every game, so a game not involving this team
                                    ' cannot re-rate the previous opponent.
                                    opponentID = 0
                                End If

                                If opponentID > 0 Then
                                    modRatePlayers.RatePlayers(TeamList.Item(j).TeamID, opponentID)
                                End If
                            Next k
                        End If
                    Next i
                End If
            Next j

            ' update player's projected season stats
            For j = 1 To RecruitList.Count
                Dim myRecruit As clsRecruit

                myRecruit = RecruitList(j)

                ' point average
                newrating = ModGlobals.RandomRange(0, 14) - 5
                ' Example: scoring 50, modifier 4, random 9 gives 1.04 * (40 * 0.25 + 9) = 19.76.
                myRecruit.PPG = (1 + newrating / 100) * (((myRecruit.GetScoring(2) - 10) * 0.25) + ModGlobals.RandomRange(8, 10))

                ' assists
                myRecruit.APG = (1 + newrating / 100) * (((myRecruit.GetPassing(2) - 15) * 0.16) + ModGlobals.RandomRange(0, 1))

                ' rebounds
                If myRecruit.Position <= 3 Then
                    ' Rebounds weight offensive at 30% and defensive at 70%. Positions up to 3 get
                    ' a random bonus of 0 to 2 instead of 0 to 5.
                    myRecruit.RPG = (1 + newrating / 100) * (((((myRecruit.GetOReb(2) * 0.3) + (myRecruit.GetDReb(2) * 0.7)) - 20) * 0.225) + ModGlobals.RandomRange(0, 2))
                Else
                    myRecruit.RPG = (1 + newrating / 100) * (((((myRecruit.GetOReb(2) * 0.3) + (myRecruit.GetDReb(2) * 0.7)) - 20) * 0.225) + ModGlobals.RandomRange(0, 5))
                End If

                ' blocks
                myRecruit.BPG = (1 + newrating / 100) * ((myRecruit.GetBlock(2) - 15) * 0.11)

                ' steals
                myRecruit.SPG = (1 + newrating / 100) * ((myRecruit.GetSteal(2) - 15) * 0.095)

                ' Ratings below the subtracted baselines give negative projections, so they are
                ' floored at zero. For example, passing 10 gives (10 - 15) * 0.16 = -0.8 before
                ' the bonus.
                If myRecruit.PPG < 0 Then myRecruit.PPG = 0
                If myRecruit.APG < 0 Then myRecruit.APG = 0
                If myRecruit.RPG < 0 Then myRecruit.RPG = 0
                If myRecruit.BPG < 0 Then myRecruit.BPG = 0
                If myRecruit.SPG < 0 Then myRecruit.SPG = 0

                myRecruit = Nothing
            Next j

            ' One pass per conference plus one extra pass for the national award across all
            ' players.
            For i = 1 To (ConferenceList.Count + 1)
                ' get the best player in the history
                highrating = 0
                ' Reset per pass, so a conference with no qualifying player cannot reuse the
                ' previous pass's winner.
                highindex = 0 ' reset for each conference
                If i = (ConferenceList.Count + 1) Then ' this is the National Freshman of the Week
                    For j = 1 To PlayerList.Count
                        Dim myPlayer As clsPlayer

                        myPlayer = PlayerList(j)

                        If myPlayer.Experience = 1 Then
                            newrating = myPlayer.WeekScore

                            ' if the week score is based on multiple games, then
                            ' calculate the average
                            tempG = myPlayer.WeekG
                            If tempG > 0 Then
                                ' Int floors the per-game average. Example: 45 points over 2 games
                                ' rates as 22.
                                newrating = Int(newrating / tempG)
                            End If

                            ' see if the player's week score is best for season
                            If newrating > highrating Then
                                highindex = myPlayer.PlayerID
                                highrating = newrating
                            End If
                        End If

                        myPlayer = Nothing
                    Next j
                Else
                    ' Teams in the "Ind" conference get no conference award, but they still
                    ' compete in the national pass.
                    If ConferenceList.Item(i).GetConfAbbrev <> "Ind" Then
                        For j = 1 To TeamList.Count
                            If TeamList.Item(j).ConferenceID = ConferenceList.Item(i).ConferenceID Then
                                For k = 1 To TeamList.Item(j).NumPlayers
                                    Dim myPlayer As clsPlayer
                                    Dim playerID As Integer

                                    playerID = TeamList.Item(j).GetCurrentPlayers(k)

                                    ' Here PlayerList is looked up by the ID from the roster,
                                    ' while the national pass walks it by position.
                                    myPlayer = PlayerList.Item(playerID)

                                    If myPlayer.Experience = 1 Then
                                        newrating = myPlayer.WeekScore

                                        ' if the week score is based on multiple games, then
                                        ' calculate the average
                                        tempG = myPlayer.WeekG
                                        If tempG > 0 Then
                                            newrating = Int(newrating / tempG)
                                        End If

                                        ' see if the player's week score is best for season
                                        If newrating > highrating Then
                                            highindex = myPlayer.PlayerID
                                            highrating = newrating
                                        End If
                                    End If

                                    myPlayer = Nothing
                                Next k
                            End If
                        Next j
                    End If
                End If

                currentindex = highindex

                ' if theere is a player with a rating, then
                ' declare the best rookie
                If currentindex > 0 Then
                    Dim myPlayer As clsPlayer

                    myPlayer = PlayerList.Item(currentindex)

                    ' increment the player's dpy record
                    myPlayer.PlayerOfWeek = myPlayer.PlayerOfWeek + 1

                    ' declare the best rookie
                    ' create the award
                    MyAward = New clsAward
                    If i = (ConferenceList.Count + 1) Then
                        MyAward.SetAward("National Freshman of the Week")
                    Else
                        MyAward.SetAward(ModGlobals.ConferenceList.Item(i).GetConfName & " Freshman of the Week")
                    End If
                    MyAward.Season = ModGlobals.League.SeasonID
                    ' Example: GameDate 210 gives week 30.
                    MyAward.Week = Int(ModGlobals.League.GameDate / 7)
                    MyAward.SetPlayerName(myPlayer.GetFirstName & " " & myPlayer.GetLastName)
                    ' TeamList is looked up by the player's TeamID.
                    MyAward.SetTeamName(TeamList.Item(myPlayer.TeamID).GetSchoolName)
                    MyAward.PlayerID = currentindex

                    ' add the award to the list
                    AwardList.Add(MyAward)

                    ' release the new award and player variables
                    myPlayer = Nothing
                End If
            Next i

            ' clear the weekscores for all players in each conference
            For i = 1 To (ConferenceList.Count + 1)
                ' get the best player in the history
                highrating = 0
                highindex = 0
                If i = (ConferenceList.Count + 1) Then ' this is the National Player of the Week
                    For j = 1 To PlayerList.Count
                        Dim myPlayer As clsPlayer

                        myPlayer = PlayerList(j)

                        newrating = myPlayer.WeekScore

                        ' if the week score is based on multiple games, then
                        ' calculate the average
                        tempG = myPlayer.WeekG
                        If tempG > 0 Then
                            newrating = Int(newrating / tempG)
                        End If

                        ' see if the player's week score is best for season
                        If newrating > highrating Then
                            highindex = myPlayer.PlayerID
                            highrating = newrating
                        End If

                        ' clear the weekly G and score for next week
                        myPlayer.WeekG = 0
                        myPlayer.WeekScore = 0

                        myPlayer = Nothing
                    Next j
                Else
                    If ConferenceList.Item(i).GetConfAbbrev <> "Ind" Then
                        For j = 1 To TeamList.Count
                            If TeamList.Item(j).ConferenceID = ConferenceList.Item(i).ConferenceID Then
                                For k = 1 To TeamList.Item(j).NumPlayers
                                    Dim myPlayer As clsPlayer
                                    Dim playerID As Integer

                                    playerID = TeamList.Item(j).GetCurrentPlayers(k)

                                    myPlayer = PlayerList.Item(playerID)

                                    newrating = myPlayer.WeekScore

                                    ' if the week score is based on multiple games, then
                                    ' calculate the average
                                    tempG = myPlayer.WeekG
                                    If tempG > 0 Then
                                        newrating = Int(newrating / tempG)
                                    End If

                                    ' see if the player's week score is best for season
                                    If newrating > highrating Then
                                        highindex = myPlayer.PlayerID
                                        highrating = newrating
                                    End If

                                    myPlayer = Nothing
                                Next k
                            End If
                        Next j
                    End If
                End If

                currentindex = highindex

                ' if theere is a player with a rating, then
                ' declare the best player of week
                If currentindex > 0 Then
                    Dim myPlayer As clsPlayer

                    myPlayer = PlayerList.Item(currentindex)

                    ' increment the player's dpy record
                    myPlayer.PlayerOfWeek = myPlayer.PlayerOfWeek + 1

                    ' declare the best player of week
                    ' create the award
                    MyAward = New clsAward
                    If i = (ConferenceList.Count + 1) Then ' this is the National Player of the Week
                        MyAward.SetAward("National Player of the Week")
                    Else
                        MyAward.SetAward(ModGlobals.ConferenceList.Item(i).GetConfName & " Player of the Week")
                    End If
                    MyAward.Season = ModGlobals.League.SeasonID
                    MyAward.Week = Int(ModGlobals.League.GameDate / 7)
                    MyAward.SetPlayerName(myPlayer.GetFirstName & " " & myPlayer.GetLastName)
                    MyAward.SetTeamName(TeamList.Item(myPlayer.TeamID).GetSchoolName)
                    MyAward.PlayerID = currentindex

                    ' add the award to the list
                    AwardList.Add(MyAward)

                    ' release the new award and player variables
                    myPlayer = Nothing
                End If
            Next i
        End If

    End Sub
End Module
