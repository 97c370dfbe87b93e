' Writes generated news stories and preseason summary rows into the game database, always through
' g_gameDB.preparedInsert with named parameters. After a game, MakeGameStory finds the game in
' that day's schedule and picks players from both rosters who qualify by Credits or by a big stat
' line. It hands each one to PrintStory, which fills one of several random templates (injury,
' triple double or ordinary line) and inserts a MediaNews row dated the next day. A game between
' two teams ranked 1 to 10 also gets its own team story row. SeasonPreview calls ConfPreview for
' each conference, which inserts one SeasonPrev row per team, and only afterwards sets Top25 on
' those rows by UPDATE, so the inserts must come first. The code reads the shared TeamList,
' PlayerList, CoachList, ConferenceList and League state and the TeamsLast and LastSeason tables.
Imports System.Data.SQLite
Imports ElectricUI.Au.DataAccess
Imports Steamworks

Module modNewsGen
    Private WinPlayers(3) As typPlayer
    Private LosePlayers(3) As typPlayer
    Private Teams(2) As typTeam
    Private iStoryValue As Integer

    Private Structure typPlayer
        Dim PID As Integer
        Dim LastName As String
        Dim Score As Integer
    End Structure

    Private Structure typTeam
        Dim TeamID As Integer
        Dim TeamName As String
        Dim Score As Integer
        Dim Rank As Integer
    End Structure

    ''' <summary>
    ''' Writes the news for one finished game: GameDate selects the schedule day and GameID the game
    ''' within it, and both are only read even though they are ByRef. Each player on either roster
    ''' who has a stat line for this game, played for that side and passes the Credits or big-game
    ''' test gets one PrintStory row. A meeting of two top-ten teams adds one more team row at the
    ''' end.
    ''' </summary>
    Public Sub MakeGameStory(ByRef GameDate As Integer, ByRef GameID As String)
        Dim i As Integer
        Dim z As Integer
        Dim HomeID As Integer
        Dim VisitorID As Integer
        Dim Winner As String
        Dim InjuryFound As Boolean
        Dim Result As String
        Dim CGPlay As Boolean
        Dim x As Integer
        Dim HomeScore As Integer
        Dim VisitorScore As Integer
        Dim TopMatch As Boolean = False
        Dim sText As String
        Dim ColName As New List(Of insertParameterSQLite)

        ' Winner stays empty only when no schedule entry matches; in that case HomeID and
        ' VisitorID also keep their default 0, and the exit check below ends the sub before Winner
        ' is read.
        Winner = ""
        ' The schedule for a day is stored at ScheduleList(GameDate - 196), and each day's games
        ' are read from index 1 to Count. Example: GameDate 200 reads ScheduleList(4).
        For i = 1 To ScheduleList(GameDate - 196).Count

            With ScheduleList(GameDate - 196).Item(i)
                ' There is no Exit For after a match, so the scan always walks the whole day. If
                ' the same GameNo appeared twice, the values from the last matching entry would be
                ' the ones kept.
                If .GameNo = GameID Then
                    HomeID = .Home
                    VisitorID = .Visitor
                    ' Only a strictly higher home score counts as a home win. Equal scores set
                    ' Winner to "V", so the visitor side's players would get Result "win" and the
                    ' home side "loss".
                    If .HomeScore > .VisitorScore Then
                        Winner = "H"
                    Else
                        Winner = "V"
                    End If
                    HomeScore = .HomeScore
                    VisitorScore = .VisitorScore
                    ' Both teams must hold a Rank from 1 to 10 and GameDate must be 302 or less.
                    ' Example: ranks 3 and 9 on day 250 set TopMatch; ranks 3 and 11, or day 303,
                    ' do not. And evaluates every operand, so both TeamList lookups always run.
                    If TeamList.Item(HomeID).Rank >= 1 And TeamList.Item(HomeID).Rank <= 10 And TeamList.Item(VisitorID).Rank >= 1 And TeamList.Item(VisitorID).Rank <= 10 And GameDate <= 302 Then
                        TopMatch = True
                    Else
                        TopMatch = False
                    End If
                End If
            End With

        Next

        ' Exits when no game matched, because both ids then keep their default 0. This stops the
        ' roster loops from looking up team 0.
        If HomeID <= 0 Or VisitorID <= 0 Then Exit Sub

        ' Home roster pass. The value that GetCurrentPlayers(i) returns is used as the PlayerList
        ' key for the player in slot i.
        For i = 1 To TeamList.Item(HomeID).NumPlayers
            With PlayerList.Item(TeamList.Item(HomeID).GetCurrentPlayers(i))
                InjuryFound = False
                ' Despite its name, InjuryFound only records that the player has a stat line whose
                ' GetGameID equals this game. Injury itself is decided later through DayInjured.
                ' The loop scans the whole list and does not stop at the first hit.
                For x = 1 To .clsGameStatsList.Count
                    If .clsGameStatsList.Item(x).GetGameID = GameID Then
                        InjuryFound = True
                    End If
                Next
                If InjuryFound Then
                    ' Item(GameID) looks the stat line up by the game id string, unlike the
                    ' numeric index used in the scan above. Continue For skips a player whose line
                    ' for this game was recorded under another team, so each player is written up
                    ' only for the side he played on.
                    If .clsGameStatsList.Item(GameID).TeamID <> HomeID Then Continue For
                    CGPlay = False
                    ' The first test lets a player with 370 or more Credits qualify whenever he
                    ' logged any minutes. Otherwise he needs 20+ points, 15+ assists, 15+
                    ' offensive plus defensive rebounds, 5+ blocks or 5+ steals. Example: 350
                    ' Credits with 12 points and 9+7 rebounds qualifies through the rebound total
                    ' of 16.
                    If .Credits >= 370 And .clsGameStatsList.Item(GameID).Minutes > 0 Then
                        CGPlay = True
                    ElseIf .clsGameStatsList.Item(GameID).Points >= 20 Or .clsGameStatsList.Item(GameID).Assists >= 15 Or .clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs >= 15 Or .clsGameStatsList.Item(GameID).Blocks >= 5 Or .clsGameStatsList.Item(GameID).Steals >= 5 Then
                        CGPlay = True
                    End If

                    ' Result is from the home side's point of view here. It is recomputed for each
                    ' player, but its value is the same for the whole pass.
                    If Winner = "H" Then
                        Result = "win"
                    Else
                        Result = "loss"
                    End If

                    If CGPlay = True Then
                        ' A player whose DayInjured equals League.GameDate gets the injury story
                        ' ("yes"); every other qualifying player gets a stat story ("no"). The
                        ' comparison uses League.GameDate, not the GameDate argument.
                        If .DayInjured = League.GameDate Then
                            ' For a home player the opponent is VisitorID and HomeScore is passed
                            ' first. This keeps PrintStory's iScore1 as the player's own team
                            ' score; the visitor pass swaps both the opponent and the score order.
                            PrintStory(.PlayerID, .clsGameStatsList.Item(GameID).Points, .clsGameStatsList.Item(GameID).Assists, .clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs, .clsGameStatsList.Item(GameID).Blocks, .clsGameStatsList.Item(GameID).Steals, .clsGameStatsList.Item(GameID).FGA, .clsGameStatsList.Item(GameID).FGM, .clsGameStatsList.Item(GameID).FTA, .clsGameStatsList.Item(GameID).FTM, .clsGameStatsList.Item(GameID).Minutes, Result, "yes", VisitorID, HomeScore, VisitorScore, GameID)
                        Else
                            PrintStory(.PlayerID, .clsGameStatsList.Item(GameID).Points, .clsGameStatsList.Item(GameID).Assists, .clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs, .clsGameStatsList.Item(GameID).Blocks, .clsGameStatsList.Item(GameID).Steals, .clsGameStatsList.Item(GameID).FGA, .clsGameStatsList.Item(GameID).FGM, .clsGameStatsList.Item(GameID).FTA, .clsGameStatsList.Item(GameID).FTM, .clsGameStatsList.Item(GameID).Minutes, Result, "no", VisitorID, HomeScore, VisitorScore, GameID)
                        End If
                    End If
                End If
            End With
        Next

        ' Visitor roster pass. It mirrors the home pass, with VisitorID as the required stat-line
        ' team and a visitor-side win or loss.
        For i = 1 To TeamList.Item(VisitorID).NumPlayers
            With PlayerList.Item(TeamList.Item(VisitorID).GetCurrentPlayers(i))
                InjuryFound = False
                For x = 1 To .clsGameStatsList.Count
                    If .clsGameStatsList.Item(x).GetGameID = GameID Then
                        InjuryFound = True
                    End If
                Next
                If InjuryFound Then
                    ' Same team check as the home pass. A visitor who has a stat line for this
                    ' game that is recorded under another TeamID is skipped.
                    If .clsGameStatsList.Item(GameID).TeamID <> VisitorID Then Continue For
                    CGPlay = False
                    If .Credits >= 370 And .clsGameStatsList.Item(GameID).Minutes > 0 Then
                        CGPlay = True
                    ElseIf .clsGameStatsList.Item(GameID).Points >= 20 Or .clsGameStatsList.Item(GameID).Assists >= 15 Or .clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs >= 15 Or .clsGameStatsList.Item(GameID).Blocks >= 5 Or .clsGameStatsList.Item(GameID).Steals >= 5 Then
                        CGPlay = True
                    End If

                    ' Winner "V" also covers tied scores, as set when the game was found.
                    If Winner = "V" Then
                        Result = "win"
                    Else
                        Result = "loss"
                    End If
                    If CGPlay = True Then
                        If .DayInjured = League.GameDate Then
                            ' The opponent is HomeID and VisitorScore comes first, so iScore1 is
                            ' again the player's own team score. Example: a home loss of 70 to 75
                            ' reaches a visitor's story as 75-70.
                            PrintStory(.PlayerID, .clsGameStatsList.Item(GameID).Points, .clsGameStatsList.Item(GameID).Assists, .clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs, .clsGameStatsList.Item(GameID).Blocks, .clsGameStatsList.Item(GameID).Steals, .clsGameStatsList.Item(GameID).FGA, .clsGameStatsList.Item(GameID).FGM, .clsGameStatsList.Item(GameID).FTA, .clsGameStatsList.Item(GameID).FTM, .clsGameStatsList.Item(GameID).Minutes, Result, "yes", HomeID, VisitorScore, HomeScore, GameID)
                        Else
                            PrintStory(.PlayerID, .clsGameStatsList.Item(GameID).Points, .clsGameStatsList.Item(GameID).Assists, .clsGameStatsList.Item(GameID).ORebs + .clsGameStatsList.Item(GameID).DRebs, .clsGameStatsList.Item(GameID).Blocks, .clsGameStatsList.Item(GameID).Steals, .clsGameStatsList.Item(GameID).FGA, .clsGameStatsList.Item(GameID).FGM, .clsGameStatsList.Item(GameID).FTA, .clsGameStatsList.Item(GameID).FTM, .clsGameStatsList.Item(GameID).Minutes, Result, "no", HomeID, VisitorScore, HomeScore, GameID)
                        End If
                    End If
                End If
            End With
        Next

        ' One extra team story for a top-ten meeting, written after all player stories for the
        ' game. It uses the same MediaNews columns but is told from the winner's side.
        If TopMatch = True Then
            ColName = New List(Of insertParameterSQLite)
            ' Day is League.GameDate + 1, matching PrintStory, so the team and player items for a
            ' game share a Day value. StoryType is 5 for both.
            ColName.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 1})
            ColName.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 5})

            Dim Title As String = ""
            If Winner = "H" Then
                ' Rnd returns a value from 0 up to but not including 1, so z is 1 to 5 and exactly
                ' one template is chosen. Example: Rnd 0.63 gives 3.15, Int gives 3, and z is 4.
                z = Int(Rnd() * 5) + 1
                If z = 1 Then
                    Title = TeamList.Item(HomeID).GetSchoolName & " and " & TeamList.Item(VisitorID).GetSchoolName & " took to the court last night in a battle of top ten teams. The much anticipated matchup saw the " & TeamList.Item(HomeID).GetMascotName & " come away with a " & HomeScore & "-" & VisitorScore & " victory."
                ElseIf z = 2 Then
                    Title = "All eyes were on the marquee matchup between top ten teams " & TeamList.Item(HomeID).GetSchoolName & " and " & TeamList.Item(VisitorID).GetSchoolName & " last night with the victory going to " & TeamList.Item(HomeID).GetSchoolName & " by a score of " & HomeScore & " to " & VisitorScore & "."
                ElseIf z = 3 Then
                    Title = "A top ten matchup in the league took place between " & TeamList.Item(HomeID).GetSchoolName & " and " & TeamList.Item(VisitorID).GetSchoolName & " with " & TeamList.Item(HomeID).GetSchoolName & " coming out victorious " & HomeScore & " to " & VisitorScore & "."
                ElseIf z = 4 Then
                    Title = TeamList.Item(HomeID).GetSchoolName & " and " & TeamList.Item(VisitorID).GetSchoolName & " met in a battle of two highly ranked teams. The exciting matchup was won by the " & TeamList.Item(HomeID).GetMascotName & " by a score of " & HomeScore & " to " & VisitorScore & "."
                ElseIf z = 5 Then
                    Title = "It was must see TV as top ten teams " & TeamList.Item(HomeID).GetSchoolName & " and " & TeamList.Item(VisitorID).GetSchoolName & " squared off in a potential championship matchup with " & TeamList.Item(HomeID).GetSchoolName & " taking home a " & HomeScore & " to " & VisitorScore & " victory."
                End If

                ' The row's Title is the winning team's coach from GetCoachID(1), in the form
                ' "First Last - HC - School". The text held in the variable named Title is stored
                ' as @Story on the next line.
                ColName.Add(New insertParameterSQLite With {.name = "@Title", .value = CoachList.Item(TeamList.Item(HomeID).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(HomeID).GetCoachID(1)).GetLastName & " - HC - " & TeamList.Item(HomeID).GetSchoolName})
                ' @Story receives the template text chosen above; for a home win it names the home
                ' school first and quotes HomeScore before VisitorScore.
                ColName.Add(New insertParameterSQLite With {.name = "@Story", .value = Title})
                ColName.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = HomeID})
                ' Conf and Conf2 both carry the winning team's ConferenceID, so a top-ten story is
                ' tied only to the winner's conference.
                ColName.Add(New insertParameterSQLite With {.name = "@Conf", .value = TeamList.Item(HomeID).ConferenceID})
                ColName.Add(New insertParameterSQLite With {.name = "@Conf2", .value = TeamList.Item(HomeID).ConferenceID})
            Else
                ' The visitor-win branch, also reached on a tied score. It uses the same five
                ' templates with the visitor named first and VisitorScore quoted first.
                z = Int(Rnd() * 5) + 1
                If z = 1 Then
                    Title = TeamList.Item(VisitorID).GetSchoolName & " and " & TeamList.Item(HomeID).GetSchoolName & " took to the court last night in a battle of top ten teams. The much anticipated matchup saw the " & TeamList.Item(VisitorID).GetMascotName & " come away with a " & VisitorScore & "-" & HomeScore & " victory."
                ElseIf z = 2 Then
                    Title = "All eyes were on the marquee matchup between top ten teams " & TeamList.Item(VisitorID).GetSchoolName & " and " & TeamList.Item(HomeID).GetSchoolName & " last night with the victory going to " & TeamList.Item(VisitorID).GetSchoolName & " by a score of " & VisitorScore & " to " & HomeScore & "."
                ElseIf z = 3 Then
                    Title = "A top ten matchup in the league took place between " & TeamList.Item(VisitorID).GetSchoolName & " and " & TeamList.Item(HomeID).GetSchoolName & " with " & TeamList.Item(VisitorID).GetSchoolName & " coming out victorious " & VisitorScore & " to " & HomeScore & "."
                ElseIf z = 4 Then
                    Title = TeamList.Item(VisitorID).GetSchoolName & " and " & TeamList.Item(HomeID).GetSchoolName & " met in a battle of two highly ranked teams. The exciting matchup was won by the " & TeamList.Item(VisitorID).GetMascotName & " by a score of " & VisitorScore & " to " & HomeScore & "."
                ElseIf z = 5 Then
                    Title = "It was must see TV as top ten teams " & TeamList.Item(VisitorID).GetSchoolName & " and " & TeamList.Item(HomeID).GetSchoolName & " squared off in a potential championship matchup with " & TeamList.Item(VisitorID).GetSchoolName & " taking home a " & VisitorScore & " to " & HomeScore & " victory."
                End If

                ' Coach title and MainTeam now come from VisitorID, so the story is always
                ' credited to the team that Winner names.
                ColName.Add(New insertParameterSQLite With {.name = "@Title", .value = CoachList.Item(TeamList.Item(VisitorID).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(VisitorID).GetCoachID(1)).GetLastName & " - HC - " & TeamList.Item(VisitorID).GetSchoolName})
                ColName.Add(New insertParameterSQLite With {.name = "@Story", .value = Title})
                ColName.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = VisitorID})
                ColName.Add(New insertParameterSQLite With {.name = "@Conf", .value = TeamList.Item(VisitorID).ConferenceID})
                ColName.Add(New insertParameterSQLite With {.name = "@Conf2", .value = TeamList.Item(VisitorID).ConferenceID})
            End If

            ' Team stories carry RefID 0 and an empty PersonType, while PrintStory's player rows
            ' set RefID to the player and PersonType to "P". StoryValue is fixed at 10, the same
            ' value a triple-double player story gets.
            ColName.Add(New insertParameterSQLite With {.name = "@RefID", .value = 0})
            ColName.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = 10})
            ColName.Add(New insertParameterSQLite With {.name = "@PersonType", .value = ""})

            sText = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, Conf, Conf2, StoryValue, PersonType) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @Conf, @Conf2, @StoryValue, @PersonType)"
            ' The same INSERT text as PrintStory's, sent with this list of ten named parameters;
            ' the third argument is Nothing, as in every preparedInsert call in this module.
            g_gameDB.preparedInsert(sText, ColName, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Builds and inserts one MediaNews row for one player. sInj "yes" picks an injury template by
    ''' InjuryLength. Otherwise, the number of stat categories at 10 or more picks either a
    ''' triple-double template or one of five ordinary templates. iOpp, iScore1 and iScore2 must
    ''' already be ordered from the player's side, as MakeGameStory passes them.
    ''' </summary>
    Private Sub PrintStory(ByVal iPID As Integer, ByVal iPoints As Integer, ByVal iAssists As Integer, ByVal iRebounds As Integer, ByVal iBlocks As Integer, ByVal iSteals As Integer, ByVal iFGA As Integer, ByVal iFGM As Integer, ByVal iFTA As Integer, ByVal iFTM As Integer, ByVal iMinutes As Integer, ByVal sResult As String, ByVal sInj As String, ByVal iOpp As Integer, ByVal iScore1 As Integer, ByVal iScore2 As Integer, ByRef GameID As String)
        Dim ColName As New List(Of insertParameterSQLite)
        Dim iTeam As Integer
        Dim iStory As Integer
        Dim sTitle As String
        Dim sStory As String
        Dim sText As String
        Dim iDoubleDigits As Integer
        Dim sScore As String
        Dim bSort As Boolean
        ' A player with TeamID 0 gets no story and no row; the sub ends before any text is built.
        If PlayerList.Item(iPID).TeamID = 0 Then Exit Sub
        ' iTeam is the player's current team in PlayerList, and it supplies the school, coach and
        ' conference for the row, not the team passed by the caller.
        iTeam = PlayerList.Item(iPID).TeamID
        sStory = ""
        ' The injury branch uses the player's InjuryLength and InjuryID from PlayerList. Its only
        ' game numbers are points, rebounds and assists, and only some templates include them.
        If sInj = "yes" Then
            With PlayerList.Item(iPID)
                ' InjuryLength is split into three bands: 7 or less, 8 to 21, and over 21. The
                ' three tests cover every integer, so one band always runs and sStory is always
                ' set. Example: 10 days fails the first test and lands in the middle band; 0 or
                ' less falls in the first.
                If .InjuryLength <= 7 Then  'minor
                    ' Same 1 to 5 draw as in MakeGameStory; each band then has exactly five
                    ' templates, one for each value.
                    iStory = Int(Rnd() * 5) + 1
                    If iStory = 1 Then
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    ElseIf iStory = 2 Then
                        sStory = .GetFirstName & " " & .GetLastName & " went down with an injury last night. Early reports say that " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & "."
                    ElseIf iStory = 3 Then
                        sStory = .GetFirstName & " " & .GetLastName & " came away from yesterday's game injured. Initial reports state that " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & "."
                    ElseIf iStory = 4 Then
                        ' Template 4 in this band quotes the first coach of iTeam and leaves out
                        ' both the injury length and the injury name.
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. Coach " & CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetLastName & " did not seem too concerned in his post game press conference. He said that " & .GetLastName & " would probably be day-to-day."
                    ElseIf iStory = 5 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was injured in last night's game. A spokesman for " & TeamList.Item(iTeam).GetSchoolName & " said " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    End If
                ' The middle band is reached only when InjuryLength is above 7, so it covers 8 to
                ' 21 days.
                ElseIf .InjuryLength <= 21 Then
                    iStory = Int(Rnd() * 5) + 1
                    If iStory = 1 Then
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. " & .GetLastName & " was pretty shaken up from the play and early reports state he could miss a couple of weeks with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    ElseIf iStory = 2 Then
                        ' This template states a fixed "1 to 3 weeks" instead of the InjuryLength
                        ' value.
                        sStory = .GetFirstName & " " & .GetLastName & " left last night's game with an injury. " & .GetLastName & " had a rough fall and was clearly shaken up by it. Initial reports put him out anywhere from 1 to 3 weeks with " & InjuryList.Item(.InjuryID).GetInjuryName & ". More tests will be peformed to verify the severity of the injury."
                    ElseIf iStory = 3 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was forced out of action last night. Initial reports state that " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He is scheduled to undergo further tests today."
                    ElseIf iStory = 4 Then
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. Coach " & CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetLastName & " avoided questions on the injury after the game. He said that " & .GetLastName & " would need to be evaluated today but is definitely going to miss some time."
                    ElseIf iStory = 5 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was injured in last night's game. A team spokesman for " & TeamList.Item(iTeam).GetSchoolName & " said " & .GetLastName & " will likely miss a couple of weeks with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    End If
                ' The last band is for lengths above 21. Templates 1 and 4 give no day count; the
                ' others quote InjuryLength.
                ElseIf .InjuryLength > 21 Then ' seriously injured
                    iStory = Int(Rnd() * 5) + 1
                    If iStory = 1 Then
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. " & .GetLastName & " was in serious and visible pain and initial reports say he is out with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    ElseIf iStory = 2 Then
                        sStory = .GetFirstName & " " & .GetLastName & " left last night's game with an injury. " & .GetLastName & " took a nasty spill and early reports put him out anywhere up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". Doctors will perform further tests today but expect " & .GetLastName & " to miss a significant chunk of time."
                    ElseIf iStory = 3 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was seriously injured last night. Initial reports state that " & .GetLastName & " could miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He is scheduled to undergo further tests today but " & TeamList.Item(iTeam).GetSchoolName & " will definitely be without his services for some time."
                    ElseIf iStory = 4 Then
                        sStory = .GetFirstName & " " & .GetLastName & " suffered an injury in last night's game. Coach " & CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(iTeam).GetCoachID(1)).GetLastName & " was very somber in discussing the injury. He said that " & .GetLastName & " would need to be evaluated today but that the injury is severe and will keep " & .GetLastName & " out an extended period of time."
                    ElseIf iStory = 5 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was injured in last night's game. A team spokesman for " & TeamList.Item(iTeam).GetSchoolName & " said " & .GetLastName & " will miss up to " & .InjuryLength & " days with " & InjuryList.Item(.InjuryID).GetInjuryName & ". He finished the game with " & iPoints & " points, " & iRebounds & " rebounds and " & iAssists & " assists."
                    End If
                End If
            End With
        Else
            ' Counts the stat categories at 10 or more. Example: 14 points, 11 rebounds, 10
            ' assists, 2 steals and 0 blocks give 3, which selects the triple-double templates and
            ' StoryValue 10. With 9 assists the count is 2 and an ordinary template is used.
            iDoubleDigits = 0
            If iPoints >= 10 Then iDoubleDigits = iDoubleDigits + 1
            If iRebounds >= 10 Then iDoubleDigits = iDoubleDigits + 1
            If iAssists >= 10 Then iDoubleDigits = iDoubleDigits + 1
            If iSteals >= 10 Then iDoubleDigits = iDoubleDigits + 1
            If iBlocks >= 10 Then iDoubleDigits = iDoubleDigits + 1
            With PlayerList.Item(iPID)
                ' iDoubleDigits is only counted in this branch; an injury story leaves it at 0, so it always
                ' gets StoryValue 1 below.
                If iDoubleDigits >= 3 Then
                    'top performance
                    If sResult = "win" Then
                        ' sResult is ByVal, so rewriting it into the "win over" / "loss to" phrase
                        ' changes only this call's copy and never the caller's Result.
                        sResult = "win over"
                    ElseIf sResult = "loss" Then
                        sResult = "loss to"
                    End If
                    ' Each of the five triple-double templates quotes both scores, the opponent's
                    ' school and all five stats in one fixed order: points, assists, rebounds,
                    ' steals, blocks.
                    iStory = Int(Rnd() * 5) + 1
                    If iStory = 1 Then
                        ' Reads as "... in their 75-70 win over School." because iScore1 is the
                        ' player's own score and sResult already holds the preposition.
                        sStory = .GetFirstName & " " & .GetLastName & " led " & TeamList.Item(iTeam).GetSchoolName & " with a triple double in their " & iScore1 & "-" & iScore2 & " " & sResult & " " & TeamList.Item(iOpp).GetSchoolName & ". " & .GetLastName & " had " & iPoints & " points, " & iAssists & " assists and " & iRebounds & " rebounds with " & iSteals & " steals and " & iBlocks & " blocks."
                    ElseIf iStory = 2 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was outstanding for " & TeamList.Item(iTeam).GetSchoolName & " last night leading them with a triple double in their " & iScore1 & "-" & iScore2 & " " & sResult & " " & TeamList.Item(iOpp).GetSchoolName & ". " & .GetLastName & " had " & iPoints & " points, " & iAssists & " assists and " & iRebounds & " rebounds with " & iSteals & " steals and " & iBlocks & " blocks."
                    ElseIf iStory = 3 Then
                        sStory = .GetFirstName & " " & .GetLastName & " had it going on last night as he led " & TeamList.Item(iTeam).GetSchoolName & " with a triple double in their " & iScore1 & "-" & iScore2 & " " & sResult & " " & TeamList.Item(iOpp).GetSchoolName & ". " & .GetLastName & " dazzled with " & iPoints & " points, " & iAssists & " assists and " & iRebounds & " rebounds with " & iSteals & " steals and " & iBlocks & " blocks."
                    ElseIf iStory = 4 Then
                        sStory = .GetFirstName & " " & .GetLastName & " was a force for " & TeamList.Item(iTeam).GetSchoolName & " posting a triple double in their " & iScore1 & "-" & iScore2 & " " & sResult & " " & TeamList.Item(iOpp).GetSchoolName & ". " & .GetLastName & " finished with a line of " & iPoints & " points, " & iAssists & " assists and " & iRebounds & " rebounds with " & iSteals & " steals and " & iBlocks & " blocks."
                    ElseIf iStory = 5 Then
                        ' Template 5 opens with the school name, then ConvertFullPosition of the
                        ' player's Position in lower case, then the full name.
                        sStory = TeamList.Item(iTeam).GetSchoolName & " " & LCase(ConvertFullPosition(.Position)) & " " & .GetFirstName & " " & .GetLastName & " wowed the fans with a triple double in a " & iScore1 & "-" & iScore2 & " " & sResult & " " & TeamList.Item(iOpp).GetSchoolName & ". " & .GetLastName & " posted " & iPoints & " points, " & iAssists & " assists and " & iRebounds & " rebounds with " & iSteals & " steals and " & iBlocks & " blocks."
                    End If
                Else
                    ' Ordinary games: each of the five templates rewrites sResult itself, because
                    ' template 5 needs verb forms instead of "win over" / "loss to".
                    iStory = Int(Rnd() * 5) + 1
                    If iStory = 1 Then
                        If sResult = "win" Then
                            sResult = "win over"
                        ElseIf sResult = "loss" Then
                            sResult = "loss to"
                        End If

                        ' Scoring wording has three cases: 10 or more points "scored N points", 1
                        ' to 9 "was held to just N points", and 0 "was held scoreless".
                        If iPoints >= 10 Then
                            sScore = " scored " & iPoints & " points"
                        ElseIf iPoints > 0 Then
                            sScore = " was held to just " & iPoints & " points"
                        Else
                            sScore = " was held scoreless"
                        End If
                        ' The sentence ends in " added" so that the stat list built next follows
                        ' straight on; the final score is included in this template.
                        sStory = .GetFirstName & " " & .GetLastName & sScore & " in " & TeamList.Item(iTeam).GetSchoolName & "'s " & iScore1 & "-" & iScore2 & " " & sResult & "  " & TeamList.Item(iOpp).GetSchoolName & ". " & .GetLastName & " added"
                        ' bSort records whether a stat item has already been appended, and each
                        ' later item gets a leading comma only when it is True. Example: 3
                        ' assists, 0 rebounds, 2 steals and 1 block give " added 3 assists, 2
                        ' steals, 1 blocks". Items equal to 0 are left out.
                        bSort = False
                        If iAssists > 0 Then
                            sStory = sStory & " " & iAssists & " assists"
                            bSort = True
                        End If
                        If iRebounds > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iRebounds & " rebounds"
                            bSort = True
                        End If
                        If iSteals > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iSteals & " steals"
                            bSort = True
                        End If
                        If iBlocks > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iBlocks & " blocks"
                            bSort = True
                        End If
                        ' Shooting is appended last as made of attempted field goals, e.g. " on 6
                        ' of 14 shooting.".
                        sStory = sStory & " on " & iFGM & " of " & iFGA & " shooting."
                    ElseIf iStory = 2 Then
                        If sResult = "win" Then
                            sResult = "win over"
                        ElseIf sResult = "loss" Then
                            sResult = "loss to"
                        End If
                        If iPoints >= 10 Then
                            sScore = " poured in " & iPoints & " points"
                        ElseIf iPoints > 0 Then
                            sScore = " scored only " & iPoints & " points"
                        Else
                            sScore = " was held scoreless"
                        End If

                        ' Example: 2 assists, 2 rebounds, 1 steal and 0 blocks sum to 5, so the
                        ' fixed "pedestrian" sentence is used. A sum of 6 or more builds the
                        ' itemised list instead. Neither form quotes the final score or shooting.
                        If iAssists + iRebounds + iSteals + iBlocks <= 5 Then   'Pedestrian
                            sStory = TeamList.Item(iTeam).GetSchoolName & " " & LCase(ConvertFullPosition(.Position)) & " " & .GetFirstName & " " & .GetLastName & sScore & " in " & TeamList.Item(iTeam).GetSchoolName & "'s " & sResult & " " & TeamList.Item(iOpp).GetSchoolName & " last night. " & .GetLastName & " struggled to add anything else posting a very pedestrian stat line."
                        Else
                            sStory = TeamList.Item(iTeam).GetSchoolName & " " & LCase(ConvertFullPosition(.Position)) & " " & .GetFirstName & " " & .GetLastName & sScore & " in " & TeamList.Item(iTeam).GetSchoolName & "'s " & sResult & " " & TeamList.Item(iOpp).GetSchoolName & " last night. " & .GetLastName & " also chipped in with"
                            bSort = False
                            If iAssists > 0 Then
                                sStory = sStory & " " & iAssists & " assists"
                                bSort = True
                            End If
                            If iRebounds > 0 Then
                                If bSort = True Then sStory = sStory & ","
                                sStory = sStory & " " & iRebounds & " rebounds"
                                bSort = True
                            End If
                            If iSteals > 0 Then
                                If bSort = True Then sStory = sStory & ","
                                sStory = sStory & " " & iSteals & " steals"
                                bSort = True
                            End If
                            If iBlocks > 0 Then
                                If bSort = True Then sStory = sStory & ","
                                sStory = sStory & " " & iBlocks & " blocks"
                                bSort = True
                            End If
                        End If
                    ElseIf iStory = 3 Then
                        If sResult = "win" Then
                            sResult = "win over"
                        ElseIf sResult = "loss" Then
                            sResult = "loss to"
                        End If
                        If iPoints >= 10 Then
                            sScore = " scored " & iPoints & " points"
                        ElseIf iPoints > 0 Then
                            sScore = " scored only " & iPoints & " points"
                        Else
                            sScore = " went without scoring"
                        End If
                        ' Template 3 places shooting right after the scoring clause and then lists
                        ' the other stats after " added". It uses " went without scoring" for zero
                        ' points.
                        sStory = .GetFirstName & " " & .GetLastName & sScore & " on " & iFGM & " of " & iFGA & " shooting in " & TeamList.Item(iTeam).GetSchoolName & "'s " & iScore1 & "-" & iScore2 & " " & sResult & " " & TeamList.Item(iOpp).GetSchoolName & ". " & .GetLastName & " added"
                        bSort = False
                        If iAssists > 0 Then
                            sStory = sStory & " " & iAssists & " assists"
                            bSort = True
                        End If
                        If iRebounds > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iRebounds & " rebounds"
                            bSort = True
                        End If
                        If iSteals > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iSteals & " steals"
                            bSort = True
                        End If
                        If iBlocks > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iBlocks & " blocks"
                            bSort = True
                        End If

                    ElseIf iStory = 4 Then
                        If sResult = "win" Then
                            sResult = "win over"
                        ElseIf sResult = "loss" Then
                            sResult = "loss to"
                        End If
                        If iPoints >= 10 Then
                            sScore = " scored " & iPoints & " points"
                        ElseIf iPoints > 0 Then
                            sScore = " was held to just " & iPoints & " points"
                        Else
                            sScore = " went scoreless"
                        End If
                        ' Template 4 leads with minutes played, then puts the scoring clause after
                        ' the game result and lists the other stats after " with".
                        sStory = .GetFirstName & " " & .GetLastName & " played " & iMinutes & " minutes in " & TeamList.Item(iTeam).GetSchoolName & "'s " & iScore1 & "-" & iScore2 & " " & sResult & " " & TeamList.Item(iOpp).GetSchoolName & ". " & .GetLastName & sScore & " with"
                        bSort = False
                        If iAssists > 0 Then
                            sStory = sStory & " " & iAssists & " assists"
                            bSort = True
                        End If
                        If iRebounds > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iRebounds & " rebounds"
                            bSort = True
                        End If
                        If iSteals > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iSteals & " steals"
                            bSort = True
                        End If
                        If iBlocks > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iBlocks & " blocks"
                            bSort = True
                        End If
                    ElseIf iStory = 5 Then
                        ' Template 5 is phrased with a verb, so the result becomes "defeated" or
                        ' "lost to" and is placed at the end of the sentence.
                        If sResult = "win" Then
                            sResult = "defeated"
                        ElseIf sResult = "loss" Then
                            sResult = "lost to"
                        End If
                        sStory = TeamList.Item(iTeam).GetSchoolName & " " & LCase(ConvertFullPosition(.Position)) & " " & .GetFirstName & " " & .GetLastName & " hit " & iFGM & " of " & iFGA & " shots on his way to " & iPoints & " points"
                        ' bSort starts True because the points clause is already written, so every
                        ' following item gets a comma. Example: 12 points, 4 assists and 3
                        ' rebounds read "12 points, 4 assists, 3 rebounds".
                        bSort = True
                        If iAssists > 0 Then
                            sStory = sStory & ", " & iAssists & " assists"
                            bSort = True
                        End If
                        If iRebounds > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iRebounds & " rebounds"
                            bSort = True
                        End If
                        If iSteals > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iSteals & " steals"
                            bSort = True
                        End If
                        If iBlocks > 0 Then
                            If bSort = True Then sStory = sStory & ","
                            sStory = sStory & " " & iBlocks & " blocks"
                            bSort = True
                        End If
                        ' Closes with the result and opponent clause; this template never quotes
                        ' the game score.
                        sStory = sStory & " as " & TeamList.Item(iTeam).GetSchoolName & " " & sResult & " " & TeamList.Item(iOpp).GetSchoolName & " last night."
                    End If
                End If
            End With
        End If
        ' Title is "First Last - position - School". It uses ConvertPosition, while the story
        ' templates use ConvertFullPosition.
        With PlayerList.Item(iPID)
            sTitle = .GetFirstName & " " & .GetLastName & " - " & ConvertPosition(.Position) & " - " & TeamList.Item(iTeam).GetSchoolName
        End With
        ColName = New List(Of insertParameterSQLite)
        ' Dated League.GameDate + 1, the same Day that MakeGameStory gives a top-ten team story,
        ' and also StoryType 5.
        ColName.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate + 1})
        ColName.Add(New insertParameterSQLite With {.name = "@StoryType", .value = 5})
        ColName.Add(New insertParameterSQLite With {.name = "@Title", .value = sTitle})
        ColName.Add(New insertParameterSQLite With {.name = "@Story", .value = sStory})
        ' RefID is read back from PlayerList at iPID. MakeGameStory passes .PlayerID as iPID, so
        ' this links the row to the player the story is about.
        ColName.Add(New insertParameterSQLite With {.name = "@RefID", .value = PlayerList.Item(iPID).PlayerID})
        ColName.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = iTeam})
        ColName.Add(New insertParameterSQLite With {.name = "@Conf", .value = TeamList.Item(iTeam).ConferenceID})
        ColName.Add(New insertParameterSQLite With {.name = "@Conf2", .value = TeamList.Item(iTeam).ConferenceID})
        ' iDoubleDigits stays 0 in the injury branch, so only a non-injury triple double gets
        ' StoryValue 10; every other player story gets 1.
        If iDoubleDigits >= 3 Then
            ColName.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = 10})
        Else
            ColName.Add(New insertParameterSQLite With {.name = "@StoryValue", .value = 1})
        End If

        ColName.Add(New insertParameterSQLite With {.name = "@PersonType", .value = "P"})

        sText = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, Conf, Conf2, StoryValue, PersonType) VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @Conf, @Conf2, @StoryValue, @PersonType)"
        ' The INSERT text is the same as MakeGameStory's, so player and team stories land in one
        ' MediaNews table with the same ten columns.
        g_gameDB.preparedInsert(sText, ColName, Nothing)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Inserts one SeasonPrev row per team of conference iConf. Teams are ordered by PowerRankTeam
    ''' to set ConfRank. They are also ranked separately by last-season points scored and allowed
    ''' from TeamsLast. Each row stores last-season averages for up to 12 depth-chart players from
    ''' LastSeason, with Top25 left at 0 for SeasonPreview.
    ''' </summary>
    Public Sub ConfPreview(ByVal iConf As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim x As Object
        Dim y As Integer
        ' The arrays run 0 to 18 and only indexes 1 to NumTeams are used, so a conference can have
        ' at most 18 teams.
        Dim ID() As Integer = New Integer(18) {}
        Dim Rank() As Object = New Object(18) {}
        Dim PtsScored() As Integer = New Integer(18) {}
        Dim Team(18) As Integer
        Dim PtsAllow(18) As Integer
        Dim ConfRank As Integer
        Dim ColName As New List(Of insertParameterSQLite)
        Dim sText As String
        Dim dt As New List(Of Dictionary(Of String, Object))

        ' ConfRank is incremented before each insert in power-rank order, so the top-rated team
        ' gets 1.
        ConfRank = 0
        For i = 1 To ConferenceList.Item(iConf).NumTeams
            ' Rank(i) and ID(i) come from the same GetTeams(i), which keeps each rating paired
            ' with its team before the sort.
            Rank(i) = PowerRankTeam(ConferenceList.Item(iConf).GetTeams(i))
            ID(i) = ConferenceList.Item(iConf).GetTeams(i)
        Next

        ' Bubble sort, highest power rating first, with ID moved along with Rank so that ID(1)
        ' ends as the top-rated team. The strict comparison leaves equal ratings in their
        ' conference order. Example: 2700, 2900, 2800 become 2900, 2800, 2700.
        For i = 1 To ConferenceList.Item(iConf).NumTeams
            For j = 1 To ConferenceList.Item(iConf).NumTeams - 1
                If Rank(j) < Rank(j + 1) Then
                    x = Rank(j)
                    Rank(j) = Rank(j + 1)
                    Rank(j + 1) = x
                    y = ID(j)
                    ID(j) = ID(j + 1)
                    ID(j + 1) = y
                End If
            Next
        Next

        ' One TeamsLast read per team. A team with no row keeps 0 points scored and sorts last in
        ' the scoring order.
        For i = 1 To ConferenceList.Item(iConf).NumTeams
            PtsScored(i) = 0
            dt = g_gameDB.loadDataListSQL("SELECT * FROM TeamsLast WHERE TeamID = " & ConferenceList.Item(iConf).GetTeams(i))
            If dt.Count > 0 Then
                ' The PtsScored column value is taken from the first row returned and converted
                ' into the Integer array.
                PtsScored(i) = dt(0)("PtsScored")
            End If
            Team(i) = ConferenceList.Item(iConf).GetTeams(i)
        Next

        ' Sorts descending by points scored and carries Team along, so Team(1) is the
        ' highest-scoring team. The PtsScoredRank search below reads positions from this order.
        For i = 1 To ConferenceList.Item(iConf).NumTeams
            For j = 1 To ConferenceList.Item(iConf).NumTeams - 1
                If PtsScored(j) < PtsScored(j + 1) Then
                    x = PtsScored(j)
                    PtsScored(j) = PtsScored(j + 1)
                    PtsScored(j + 1) = x
                    y = Team(j)
                    Team(j) = Team(j + 1)
                    Team(j + 1) = y
                End If
            Next
        Next

        ' PtsScored is reused here to hold points allowed. Every slot is overwritten before the
        ' next sort, so the scoring order above is kept only in Team.
        For i = 1 To ConferenceList.Item(iConf).NumTeams
            PtsScored(i) = 0
            dt = g_gameDB.loadDataListSQL("SELECT * FROM TeamsLast WHERE TeamID = " & ConferenceList.Item(iConf).GetTeams(i))
            If dt.Count > 0 Then
                PtsScored(i) = dt(0)("PtsAllowed")
            End If
            ' PtsAllow holds team ids, not points; it is the id column that travels with the
            ' allowed totals in the sort.
            PtsAllow(i) = ConferenceList.Item(iConf).GetTeams(i)
        Next

        ' Ascending sort, so PtsAllow(1) is the team that allowed the fewest points and gets
        ' PtsAllowedRank 1. A team with no TeamsLast row counts as 0 allowed and sorts first.
        For i = 1 To ConferenceList.Item(iConf).NumTeams
            For j = 1 To ConferenceList.Item(iConf).NumTeams - 1
                If PtsScored(j) > PtsScored(j + 1) Then
                    x = PtsScored(j)
                    PtsScored(j) = PtsScored(j + 1)
                    PtsScored(j + 1) = x
                    y = PtsAllow(j)
                    PtsAllow(j) = PtsAllow(j + 1)
                    PtsAllow(j + 1) = y
                End If
            Next
        Next

        ' Walks the teams in power-rank order through ID. Each pass re-reads TeamsLast, builds the
        ' full parameter list and inserts exactly one SeasonPrev row.
        For i = 1 To ConferenceList.Item(iConf).NumTeams
            With TeamList.Item(ID(i))

                Dim iWins As Integer
                Dim iLosses As Integer
                Dim sgScored As Double
                Dim sgConceded As Double
                Dim iRank As Integer

                ' ConfRank is the team's 1-based position in the power order. Example: the third
                ' team visited gets ConfRank 3.
                ConfRank = ConfRank + 1
                ColName = New List(Of insertParameterSQLite)
                ColName.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(ID(i)).TeamID})
                ' Top25 is written as 0 for every team here; SeasonPreview later updates it for
                ' ranked teams only.
                ColName.Add(New insertParameterSQLite With {.name = "@Top25", .value = 0})
                ColName.Add(New insertParameterSQLite With {.name = "@ConfID", .value = TeamList.Item(ID(i)).ConferenceID})
                ColName.Add(New insertParameterSQLite With {.name = "@DivID", .value = TeamList.Item(ID(i)).DivisionID})
                ColName.Add(New insertParameterSQLite With {.name = "@ConfRank", .value = ConfRank})
                ' DivRank is filled from the team's Rank field, the same field SeasonPreview uses
                ' to decide which teams are ranked.
                ColName.Add(New insertParameterSQLite With {.name = "@DivRank", .value = TeamList.Item(ID(i)).Rank})
                ' Third TeamsLast read for this team. A missing row leaves wins, losses and both
                ' point totals at 0 in the inserted row.
                dt = g_gameDB.loadDataListSQL("SELECT * FROM TeamsLast WHERE TeamID = " & .TeamID)
                iWins = 0
                iLosses = 0
                sgScored = 0
                sgConceded = 0
                ' Wins and losses are copied only when a row exists; the point totals go in as
                ' Doubles.
                If dt.Count > 0 Then
                    sgScored = dt(0)("PtsScored")
                    sgConceded = dt(0)("PtsAllowed")
                    iWins = dt(0)("Wins")
                    iLosses = dt(0)("Losses")
                End If
                ColName.Add(New insertParameterSQLite With {.name = "@Wins", .value = iWins})
                ColName.Add(New insertParameterSQLite With {.name = "@Losses", .value = iLosses})
                ColName.Add(New insertParameterSQLite With {.name = "@PtsScored", .value = sgScored})
                iRank = 0
                ' Finds this team's place in the scoring order. With every conference team in
                ' Team, iRank ends between 1 and NumTeams; the second-highest scorer gets 2.
                For j = 1 To ConferenceList.Item(iConf).NumTeams
                    If Team(j) = .TeamID Then iRank = j
                Next
                ColName.Add(New insertParameterSQLite With {.name = "@PtsScoredRank", .value = iRank})
                ColName.Add(New insertParameterSQLite With {.name = "@PtsAllowed", .value = sgConceded})
                ' Same position search over the points-allowed order, so the team that allowed the
                ' fewest points gets 1.
                iRank = 0
                For j = 1 To ConferenceList.Item(iConf).NumTeams
                    If PtsAllow(j) = .TeamID Then iRank = j
                Next
                ColName.Add(New insertParameterSQLite With {.name = "@PtsAllowedRank", .value = iRank})
                ' CoachID is the team's GetCoachID(1), the same coach that the news stories quote.
                ColName.Add(New insertParameterSQLite With {.name = "@CoachID", .value = TeamList.Item(ID(i)).GetCoachID(1)})

                Dim z As Integer
                ' Depth-chart slots 1 to 12 all follow this pattern. A slot value above 0 is
                ' stored as PlayerIDn and used as the PlayerList key; a value of 0 or less writes
                ' PlayerIDn and seven averages as zeros. Every branch adds all eight parameters
                ' for its slot, so the INSERT always receives the same names.
                If .GetDepthChart(1) > 0 Then
                    z = .GetDepthChart(1)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID1", .value = z})
                    ' LastSeason is searched by the player's UniquePID, not by the depth-chart
                    ' value that is stored in @PlayerID1.
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(1)).UniquePID)
                    ' Averages are copied only when Experience is above 1 and a LastSeason row
                    ' exists. And evaluates both sides, but dt(0) is read only inside the branch,
                    ' so an empty result is never indexed.
                    If PlayerList.Item(.GetDepthChart(1)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG1", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG1", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG1", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG1", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG1", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG1", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT1", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG1", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG1", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG1", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG1", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG1", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG1", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT1", .value = 0})
                    End If
                Else
                    ' An empty slot still needs all eight parameters, because the INSERT text
                    ' names every slot's columns.
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID1", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG1", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG1", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG1", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG1", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG1", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG1", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT1", .value = 0})
                End If
                ' Slot 2 follows the slot 1 rules. dt is replaced by each slot's query, so no
                ' LastSeason row carries over to the next slot.
                If .GetDepthChart(2) > 0 Then
                    z = .GetDepthChart(2)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID2", .value = z})
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(2)).UniquePID)
                    If PlayerList.Item(.GetDepthChart(2)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG2", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG2", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG2", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG2", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG2", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG2", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT2", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG2", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG2", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG2", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG2", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG2", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG2", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT2", .value = 0})
                    End If
                Else
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID2", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG2", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG2", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG2", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG2", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG2", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG2", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT2", .value = 0})
                End If
                If .GetDepthChart(3) > 0 Then
                    z = .GetDepthChart(3)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID3", .value = z})
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(3)).UniquePID)
                    If PlayerList.Item(.GetDepthChart(3)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG3", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG3", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG3", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG3", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG3", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG3", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT3", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG3", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG3", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG3", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG3", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG3", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG3", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT3", .value = 0})
                    End If
                Else
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID3", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG3", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG3", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG3", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG3", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG3", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG3", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT3", .value = 0})
                End If
                ' Slot 4: the same three outcomes as slot 1. Copied averages need a positive slot,
                ' Experience above 1 and a LastSeason row.
                If .GetDepthChart(4) > 0 Then
                    z = .GetDepthChart(4)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID4", .value = z})
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(4)).UniquePID)
                    If PlayerList.Item(.GetDepthChart(4)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG4", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG4", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG4", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG4", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG4", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG4", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT4", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG4", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG4", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG4", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG4", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG4", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG4", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT4", .value = 0})
                    End If
                Else
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID4", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG4", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG4", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG4", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG4", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG4", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG4", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT4", .value = 0})
                End If
                If .GetDepthChart(5) > 0 Then
                    z = .GetDepthChart(5)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID5", .value = z})
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(5)).UniquePID)
                    If PlayerList.Item(.GetDepthChart(5)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG5", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG5", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG5", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG5", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG5", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG5", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT5", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG5", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG5", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG5", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG5", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG5", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG5", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT5", .value = 0})
                    End If
                Else
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID5", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG5", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG5", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG5", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG5", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG5", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG5", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT5", .value = 0})
                End If
                If .GetDepthChart(6) > 0 Then
                    z = .GetDepthChart(6)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID6", .value = z})
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(6)).UniquePID)
                    If PlayerList.Item(.GetDepthChart(6)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG6", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG6", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG6", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG6", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG6", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG6", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT6", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG6", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG6", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG6", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG6", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG6", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG6", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT6", .value = 0})
                    End If
                Else
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID6", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG6", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG6", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG6", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG6", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG6", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG6", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT6", .value = 0})
                End If
                ' Slot 7: stats are read from LastSeason columns PPG, APG, RPG, BPG, SPG, FGPct
                ' and FTPct into the suffix-7 parameters.
                If .GetDepthChart(7) > 0 Then
                    z = .GetDepthChart(7)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID7", .value = z})
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(7)).UniquePID)
                    If PlayerList.Item(.GetDepthChart(7)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG7", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG7", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG7", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG7", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG7", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG7", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT7", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG7", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG7", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG7", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG7", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG7", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG7", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT7", .value = 0})
                    End If
                Else
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID7", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG7", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG7", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG7", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG7", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG7", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG7", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT7", .value = 0})
                End If
                If .GetDepthChart(8) > 0 Then
                    z = .GetDepthChart(8)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID8", .value = z})
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(8)).UniquePID)
                    If PlayerList.Item(.GetDepthChart(8)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG8", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG8", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG8", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG8", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG8", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG8", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT8", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG8", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG8", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG8", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG8", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG8", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG8", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT8", .value = 0})
                    End If
                Else
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID8", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG8", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG8", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG8", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG8", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG8", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG8", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT8", .value = 0})
                End If
                If .GetDepthChart(9) > 0 Then
                    z = .GetDepthChart(9)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID9", .value = z})
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(9)).UniquePID)
                    If PlayerList.Item(.GetDepthChart(9)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG9", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG9", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG9", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG9", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG9", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG9", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT9", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG9", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG9", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG9", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG9", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG9", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG9", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT9", .value = 0})
                    End If
                Else
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID9", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG9", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG9", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG9", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG9", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG9", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG9", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT9", .value = 0})
                End If
                ' Slot 10: the same pattern; only the numeric suffix on each parameter name
                ' changes.
                If .GetDepthChart(10) > 0 Then
                    z = .GetDepthChart(10)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID10", .value = z})
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(10)).UniquePID)
                    If PlayerList.Item(.GetDepthChart(10)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG10", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG10", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG10", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG10", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG10", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG10", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT10", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG10", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG10", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG10", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG10", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG10", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG10", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT10", .value = 0})
                    End If
                Else
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID10", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG10", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG10", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG10", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG10", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG10", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG10", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT10", .value = 0})
                End If
                If .GetDepthChart(11) > 0 Then
                    z = .GetDepthChart(11)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID11", .value = z})
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(11)).UniquePID)
                    If PlayerList.Item(.GetDepthChart(11)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG11", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG11", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG11", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG11", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG11", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG11", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT11", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG11", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG11", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG11", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG11", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG11", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG11", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT11", .value = 0})
                    End If
                Else
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID11", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG11", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG11", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG11", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG11", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG11", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG11", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT11", .value = 0})
                End If
                ' Slot 12 is the last depth-chart position that is stored; any later positions are
                ' not written.
                If .GetDepthChart(12) > 0 Then
                    z = .GetDepthChart(12)
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID12", .value = z})
                    dt = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason WHERE PlayerID = " & PlayerList.Item(.GetDepthChart(12)).UniquePID)
                    If PlayerList.Item(.GetDepthChart(12)).Experience > 1 And dt.Count > 0 Then
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG12", .value = dt(0)("PPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG12", .value = dt(0)("APG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG12", .value = dt(0)("RPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG12", .value = dt(0)("BPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG12", .value = dt(0)("SPG")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG12", .value = dt(0)("FGPct")})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT12", .value = dt(0)("FTPct")})
                    Else
                        ColName.Add(New insertParameterSQLite With {.name = "@PPG12", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@APG12", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@RPG12", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@BPG12", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@SPG12", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FG12", .value = 0})
                        ColName.Add(New insertParameterSQLite With {.name = "@FT12", .value = 0})
                    End If
                Else
                    ColName.Add(New insertParameterSQLite With {.name = "@PlayerID12", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@PPG12", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@APG12", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@RPG12", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@BPG12", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@SPG12", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FG12", .value = 0})
                    ColName.Add(New insertParameterSQLite With {.name = "@FT12", .value = 0})
                End If
                ' The column list has 13 team columns plus 8 for each of 12 slots, 109 in all, and
                ' they match one for one the parameters built above.
                sText = "INSERT INTO SeasonPrev (TeamID, Top25, ConfID, DivID, ConfRank, DivRank, Wins, Losses, PtsScored, PtsScoredRank, PtsAllowed, PtsAllowedRank, CoachID, PlayerID1, PPG1, APG1, RPG1, BPG1, SPG1, FG1, FT1, PlayerID2, PPG2, APG2, RPG2, BPG2, SPG2, FG2, FT2, PlayerID3, PPG3, APG3, RPG3, BPG3, SPG3, FG3, FT3, PlayerID4, PPG4, APG4, RPG4, BPG4, SPG4, FG4, FT4, PlayerID5, PPG5, APG5, RPG5, BPG5, SPG5, FG5, FT5, PlayerID6, PPG6, APG6, RPG6, BPG6, SPG6, FG6, FT6, PlayerID7, PPG7, APG7, RPG7, BPG7, SPG7, FG7, FT7, PlayerID8, PPG8, APG8, RPG8, BPG8, SPG8, FG8, FT8, PlayerID9, PPG9, APG9, RPG9, BPG9, SPG9, FG9, FT9, PlayerID10, PPG10, APG10, RPG10, BPG10, SPG10, FG10, FT10, PlayerID11, PPG11, APG11, RPG11, BPG11, SPG11, FG11, FT11, PlayerID12, PPG12, APG12, RPG12, BPG12, SPG12, FG12, FT12) VALUES (@TeamID, @Top25, @ConfID, @DivID, @ConfRank, @DivRank, @Wins, @Losses, @PtsScored, @PtsScoredRank, @PtsAllowed, @PtsAllowedRank, @CoachID, @PlayerID1, @PPG1, @APG1, @RPG1, @BPG1, @SPG1, @FG1, @FT1, @PlayerID2, @PPG2, @APG2, @RPG2, @BPG2, @SPG2, @FG2, @FT2, @PlayerID3, @PPG3, @APG3, @RPG3, @BPG3, @SPG3, @FG3, @FT3, @PlayerID4, @PPG4, @APG4, @RPG4, @BPG4, @SPG4, @FG4, @FT4, @PlayerID5, @PPG5, @APG5, @RPG5, @BPG5, @SPG5, @FG5, @FT5, @PlayerID6, @PPG6, @APG6, @RPG6, @BPG6, @SPG6, @FG6, @FT6, @PlayerID7, @PPG7, @APG7, @RPG7, @BPG7, @SPG7, @FG7, @FT7, @PlayerID8, @PPG8, @APG8, @RPG8, @BPG8, @SPG8, @FG8, @FT8, @PlayerID9, @PPG9, @APG9, @RPG9, @BPG9, @SPG9, @FG9, @FT9, @PlayerID10, @PPG10, @APG10, @RPG10, @BPG10, @SPG10, @FG10, @FT10, @PlayerID11, @PPG11, @APG11, @RPG11, @BPG11, @SPG11, @FG11, @FT11, @PlayerID12, @PPG12, @APG12, @RPG12, @BPG12, @SPG12, @FG12, @FT12)"
                ' The insert runs inside the loop, so a conference of N teams produces N rows with
                ' ConfRank 1 to N.
                g_gameDB.preparedInsert(sText, ColName, Nothing)
            End With
        Next

        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds the whole preseason table in two steps. First every conference's SeasonPrev rows are
    ''' inserted. Then each ranked team is given a Top25 position by ordering the ranked teams by
    ''' PowerRankTeam.
    ''' </summary>
    Public Sub SeasonPreview()
        Dim i As Integer
        Dim j As Integer
        Dim x As Object
        Dim y As Integer
        Dim ID(25) As Integer
        Dim Rank(25) As Object
        Dim PtsScored(363) As Integer
        Dim ColName As New List(Of insertParameterSQLite)
        Dim sText As String

        ' ConfPreview runs for conference indexes 1 to Count before any Top25 UPDATE, so the rows
        ' being updated already exist.
        For i = 1 To ConferenceList.Count
            ConfPreview(i)
        Next

        ' Collects only teams with Rank above 0, and puts each team's power rating and TeamID in
        ' the array slot equal to its current Rank.
        For i = 1 To TeamList.Count
            If TeamList.Item(i).Rank > 0 Then
                ' Rank is used directly as the index into 26-element arrays, so only Rank values 1
                ' to 25 fit. Two teams sharing a Rank would leave only the later one in that slot.
                Rank(TeamList.Item(i).Rank) = PowerRankTeam(TeamList.Item(i).TeamID)
                ID(TeamList.Item(i).Rank) = TeamList.Item(i).TeamID
            End If
        Next

        ' Bubble sort over slots 1 to 25, highest rating first, with ID carried along. Example: if
        ' the teams ranked 1 and 2 rate 2600 and 2800, they trade places and the second gets Top25
        ' 1.
        For i = 1 To 25
            For j = 1 To 24
                If Rank(j) < Rank(j + 1) Then
                    x = Rank(j)
                    Rank(j) = Rank(j + 1)
                    Rank(j + 1) = x
                    y = ID(j)
                    ID(j) = ID(j + 1)
                    ID(j + 1) = y
                End If
            Next
        Next

        ' Position i becomes the Top25 value of the team now in ID(i), replacing the 0 that
        ' ConfPreview wrote.
        For i = 1 To 25
            ColName = New List(Of insertParameterSQLite)
            ColName.Add(New insertParameterSQLite With {.name = "@Top25", .value = i})
            ' ID holds TeamIDs, which are used here as TeamList keys. The TeamID is concatenated
            ' into the UPDATE text, Top25 is passed as a parameter, and the statement goes through
            ' preparedInsert like the inserts.
            sText = "UPDATE SeasonPrev SET Top25 = @Top25 WHERE TeamID = " & TeamList.Item(ID(i)).TeamID
            g_gameDB.preparedInsert(sText, ColName, Nothing)
        Next

        Exit Sub
    End Sub

    ''' <summary>
    ''' Rates a team from its roster's Credits: the values are sorted high to low, the top nine are
    ''' weighted by position and the weighted sum is returned. ConfPreview and SeasonPreview both
    ''' order teams by this number.
    ''' </summary>
    Public Function PowerRankTeam(ByVal iTeam As Integer) As Integer
        Dim i As Integer
        Dim CR(20) As Integer
        Dim x, j, k As Integer

        ' CR has slots 0 to 20; players fill slots 1 to NumPlayers, so the roster must not exceed
        ' 20.
        For i = 1 To 15
            CR(i) = 0
        Next

        ' One Credits value per current player, in roster order; the sort below removes any
        ' dependence on that order.
        For i = 1 To TeamList.Item(iTeam).NumPlayers
            CR(i) = PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(i)).Credits
        Next

        ' Bubble sort over all 20 slots, largest first. Unused slots stay 0 and sink to the end,
        ' so a short roster simply adds zeros.
        For i = 1 To 20
            For j = 1 To 19
                If CR(j) < CR(j + 1) Then
                    x = CR(j)
                    CR(j) = CR(j + 1)
                    CR(j + 1) = x
                End If
            Next
        Next

        ' Weights by sorted position: slots 1-2 ×1.25, 3-4 ×1.1, 6-7 ×0.9 and 8-9 ×0.75, each
        ' floored by Int. Example: 400 becomes 500 and 190 in slot 9 becomes 142.
        For i = 1 To 2
            CR(i) = Int(CR(i) * 1.25)
        Next

        For i = 3 To 4
            CR(i) = Int(CR(i) * 1.1)
        Next

        ' Slot 5 is never rescaled and counts at full value; slots 10 and above are never summed.
        For i = 6 To 7
            CR(i) = Int(CR(i) * 0.9)
        Next

        For i = 8 To 9
            CR(i) = Int(CR(i) * 0.75)
        Next

        ' Example: sorted Credits 400, 380, 350, 340, 300, 290, 280, 200, 190 weight to 500, 475,
        ' 385, 374, 300, 261, 252, 150, 142, which sum to 2839.
        k = 0
        For i = 1 To 9
            k = k + CR(i)
        Next
        PowerRankTeam = k

        Exit Function
    End Function
End Module
