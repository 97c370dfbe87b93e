' Runs the end-of-day work for one simulated day and decides whether the simulation keeps going.
' CheckEndSimDay first confirms that no game in today's schedule slot still has a visitor score of
' 0. Only then does it post injury toasts, handle owner emails, publish hot-seat stories, fire
' fixed-day events, let computer-run teams adjust rosters through ComputerMoves, advance the
' league date and start the tournament routine that matches the new date. It shares module-level
' state with the rest of the sim: DaysToSim, intDay4Sim, bKillSim, g_iStartSim, g_iProgress and
' StopForSelectionShow decide whether the next day runs and where. Schedule slots are indexed by
' League.GameDate minus 196, and the date must be advanced before the tournament branch, which
' reads the new date.
Option Strict Off
Option Explicit On

Imports ElectricUI.Au.DataAccess


Imports QlmLicenseLib
Partial Module modProcesses
    ''' <summary>
    ''' Expects intDay4Sim to hold the schedule slot just played. On a continuing run it leaves
    ''' intDay4Sim and intCurrentDay pointing at the slot for the advanced date; otherwise it sets
    ''' bKillSim.
    ''' </summary>
    Public Sub CheckEndSimDay()
        Dim bNoGameDay As Boolean
        Dim intDay As Integer
        Dim i As Integer
        Dim sTitle As String
        Dim sStory As String
        ' h is used only to build postseason schedules when the sim-all path reaches date 316.
        Dim h As CSchedule = New CSchedule()
        Dim intRand As Integer
        Dim strToast As String
        ' parameters is rebuilt with New before each statement, so no list carries values from an
        ' earlier query.
        Dim parameters As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)
        Dim data As List(Of Dictionary(Of String, Object))
        data = New List(Of Dictionary(Of String, Object))
        ' Starts True and is cleared if any game in today's slot still has a visitor score of 0. A
        ' slot with no games leaves it True, so the day is closed out.
        bNoGameDay = True
        ' Reset at the start of each day; only the date-316 branch sets it back to True.
        StopForSelectionShow = False
        ' Lets pending UI events run before the day's heavier work starts.
        PSDoevents()
        ' Scans today's schedule slot; a single game with VisitorScore 0 is enough to stop the day
        ' from closing.
        For j As Integer = 1 To ScheduleList(intDay4Sim).Count
            If ScheduleList(intDay4Sim).Item(j).VisitorScore = 0 Then
                bNoGameDay = False
            End If
        Next
        If bNoGameDay Then
            ' Counts down the remaining days. Any branch below that sets DaysToSim to 0 makes the
            ' end-of-method check stop the sim.
            DaysToSim = DaysToSim - 1
            ' Runs on every day that closes, before the weekly check.
            UpdateIntangibles()
            ' j runs from 1 to 21, so WeeklyActivity fires on slots 7, 14, ..., 147; a slot such
            ' as 10 matches no multiple and skips it.
            For j As Integer = 1 To 21
                If intDay4Sim = j * 7 Then
                    WeeklyActivity()
                End If
            Next
            ' Checks every player on every human-owned team; players on computer-owned teams raise
            ' no toast.
            For l As Integer = 1 To TeamList.Count
                If TeamList.Item(l).HumanOwned = True Then
                    For m As Integer = 1 To TeamList.Item(l).NumPlayers
                        ' Only an injury dated today with TimeInjured greater than 7 raises a
                        ' toast, so short injuries and older ones stay silent.
                        If PlayerList.Item(TeamList.Item(l).GetCurrentPlayers(m)).DayInjured = League.GameDate And PlayerList.Item(TeamList.Item(l).GetCurrentPlayers(m)).TimeInjured > 7 Then
                            strToast = PlayerList.Item(TeamList.Item(l).GetCurrentPlayers(m)).GetFirstName + " " + PlayerList.Item(TeamList.Item(l).GetCurrentPlayers(m)).GetLastName + " has suffered an injury."
                            ' Apostrophes and double quotes become HTML entities because the name
                            ' goes inside a single-quoted JavaScript string literal; a name like
                            ' O'Neil would otherwise end the literal early.
                            strToast = strToast.Replace("'", "&apos;")
                            strToast = strToast.Replace("""", "&quot;")
                            g_webUI.executeJavaScript("injuryToast('" + strToast + "')")
                            ' The injury stop works only through DaysToSim; the rest of the
                            ' current day still finishes.
                            If bInjuryStop = True Then
                                DaysToSim = 0
                            End If
                        End If
                    Next
                End If
            Next
            ' Email handling runs only outside multiplayer leagues, and only for human-owned teams
            ' whose first coach is human.
            If League.IsMPLeague = False Then
                For l As Integer = 1 To TeamList.Count
                    If TeamList.Item(l).HumanOwned = True Then
                        If CoachList.Item(TeamList.Item(l).GetCoachID(1)).IsHuman Then
                            ' Loads the whole Emails table from that coach's owner database; the
                            ' loop then filters the rows by TeamID.
                            data = g_ownerDB(CoachList.Item(TeamList.Item(l).GetCoachID(1)).CoachID).loadDataListSQL(query:="SELECT * FROM Emails")
                            For Each row As Dictionary(Of String, Object) In data
                                If row("TeamID") = TeamList.Item(l).TeamID Then
                                    ' An email that needs action, has none taken and arrived today
                                    ' can halt the sim when bEmailStop is set. It is left open so
                                    ' the coach can respond.
                                    If row("ActionNeeded") And row("ActionTaken") = 0 And row("Day") = League.GameDate Then
                                        If bEmailStop = True Then
                                            DaysToSim = 0
                                        End If
                                    Else
                                        ' An email that needs action and is still untaken from an
                                        ' earlier day is marked as taken. This closes emails the
                                        ' coach let pass instead of letting them stop later days.
                                        If row("ActionNeeded") = 1 And row("ActionTaken") = 0 And row("Day") < League.GameDate Then
                                            parameters = New List(Of insertParameterSQLite)
                                            parameters.Add(New insertParameterSQLite With {
                                                          .name = "@ActionTaken",
                                                          .value = 1
                                                                })
                                            parameters.Add(New insertParameterSQLite With {
                                                          .name = "@ID",
                                                          .value = row("ID")
                                                                })
                                            ' sStory is reused here as SQL text; it is a scratch
                                            ' string shared by the news, email and update
                                            ' statements.
                                            sStory = "UPDATE Emails " &
                                                    "SET ActionTaken = @ActionTaken " &
                                                    "WHERE ID = @ID"
                                            g_ownerDB(CoachList.Item(TeamList.Item(l).GetCoachID(1)).CoachID).preparedInsert(query:=sStory, parameters:=parameters)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            If intDay4Sim > 72 Then
                ' One conference is handled per day from sim day 73 on. With intDay = intDay4Sim -
                ' 72, sim day 73 covers conference 1 and day 80 covers conference 8. Days whose
                ' intDay exceeds ConferenceList.Count do nothing.
                intDay = intDay4Sim - 72
                If intDay <= ConferenceList.Count Then
                    For t As Integer = 1 To ConferenceList.Item(intDay).NumTeams
                        Dim clsTeamTemp As clsTeam
                        clsTeamTemp = TeamList.Item(ConferenceList.Item(intDay).GetTeams(t))
                        ' Teams whose current plus historical prestige reach 50 roll from 1 to 70,
                        ' and all others roll from 1 to 110. Both must roll 40 or lower, so
                        ' higher-prestige programs produce rumors more often.
                        If clsTeamTemp.CurrentPrestige + clsTeamTemp.HistoricalPrestige >= 50 Then
                            intRand = RandomRange(1, 70)
                        Else
                            intRand = RandomRange(1, 110)
                        End If
                        ' A rumor needs all three conditions: the head coach's FireRating at 5 or
                        ' below, more losses than wins, and the prestige-weighted roll.
                        If CoachList.Item(clsTeamTemp.GetCoachID(1)).FireRating <= 5 And clsTeamTemp.Losses > clsTeamTemp.Wins And intRand <= 40 Then
                            sTitle = CoachList.Item(clsTeamTemp.GetCoachID(1)).GetFirstName + " " + CoachList.Item(clsTeamTemp.GetCoachID(1)).GetLastName + " - HC - " + clsTeamTemp.GetSchoolName
                            sStory = ""
                            ' A second roll picks one of five story templates; a result outside 1
                            ' to 5 leaves sStory empty.
                            intRand = RandomRange(1, 5)
                            If intRand = 1 Then
                                sStory = "Rumors are circulating that " + clsTeamTemp.GetSchoolName + " head coach " + CoachList.Item(clsTeamTemp.GetCoachID(1)).GetFirstName + " " + CoachList.Item(clsTeamTemp.GetCoachID(1)).GetLastName + " is sitting on the hot seat. The team's lackluster play is reportedly not sitting well with school administrators and a change could be made after the season."
                            ElseIf intRand = 2 Then
                                sStory = CoachList.Item(clsTeamTemp.GetCoachID(1)).GetFirstName + " " + CoachList.Item(clsTeamTemp.GetCoachID(1)).GetLastName + " has found himself the subject of rumors recently that he may no longer be working the sidelines at " + clsTeamTemp.GetSchoolName + " after this season. School officials had no comment but you have to think that unless he can pick up some more victories that he may not be the coach much longer."
                            ElseIf intRand = 3 Then
                                sStory = "An unconfirmed story has broken saying " + clsTeamTemp.GetSchoolName + " head coach " + CoachList.Item(clsTeamTemp.GetCoachID(1)).GetFirstName + " " + CoachList.Item(clsTeamTemp.GetCoachID(1)).GetLastName + " is likely on his way out after this season. Nothing is confirmed so it is possible a strong finish or tournament showing could save his job."
                            ElseIf intRand = 4 Then
                                sStory = CoachList.Item(clsTeamTemp.GetCoachID(1)).GetFirstName + " " + CoachList.Item(clsTeamTemp.GetCoachID(1)).GetLastName + " is the latest name on the coaching hot seat. He has led " + clsTeamTemp.GetSchoolName + " to a lackluster season so far and school administration is reportedly losing patience with their coach."
                            ElseIf intRand = 5 Then
                                sStory = "Unconfirmed reports say that " + clsTeamTemp.GetSchoolName + " coach " + CoachList.Item(clsTeamTemp.GetCoachID(1)).GetFirstName + " " + CoachList.Item(clsTeamTemp.GetCoachID(1)).GetLastName + " might be looking for a new job after this season. The team has played uninspired ball and it will take an excellent showing or some fast talking to save his job if these rumors are to be believed."
                            End If
                            parameters = New List(Of insertParameterSQLite)
                            ' The story is dated the day after the current GameDate, so it appears
                            ' with the next day's news.
                            parameters.Add(New insertParameterSQLite With {
                                          .name = "@Day",
                                          .value = League.GameDate + 1
                                                })
                            parameters.Add(New insertParameterSQLite With {
                                          .name = "@StoryType",
                                          .value = 6
                                                })
                            parameters.Add(New insertParameterSQLite With {
                                          .name = "@Title",
                                          .value = sTitle
                                                })
                            parameters.Add(New insertParameterSQLite With {
                                          .name = "@Story",
                                          .value = sStory
                                                })
                            ' These values read the same team again through the conference's team
                            ' list, so they match clsTeamTemp.
                            parameters.Add(New insertParameterSQLite With {
                                          .name = "@RefID",
                                          .value = TeamList.Item(ConferenceList.Item(intDay).GetTeams(t)).GetCoachID(1)
                                                })
                            parameters.Add(New insertParameterSQLite With {
                                          .name = "@MainTeam",
                                          .value = TeamList.Item(ConferenceList.Item(intDay).GetTeams(t)).TeamID
                                                })
                            ' Conf and Conf2 both hold the team's own conference because the story
                            ' concerns a single school.
                            parameters.Add(New insertParameterSQLite With {
                                          .name = "@Conf",
                                          .value = TeamList.Item(ConferenceList.Item(intDay).GetTeams(t)).ConferenceID
                                                })
                            parameters.Add(New insertParameterSQLite With {
                                          .name = "@Conf2",
                                          .value = TeamList.Item(ConferenceList.Item(intDay).GetTeams(t)).ConferenceID
                                                })
                            parameters.Add(New insertParameterSQLite With {
                                          .name = "@StoryValue",
                                          .value = 20
                                                })
                            parameters.Add(New insertParameterSQLite With {
                                          .name = "@PersonType",
                                          .value = "C"
                                                })
                            ' The parameter names in this INSERT match the list built above, one
                            ' for one.
                            sStory = "INSERT INTO MediaNews (Day, StoryType, Title, Story, RefID, MainTeam, Conf, Conf2, StoryValue, PersonType) " &
                                    "VALUES (@Day, @StoryType, @Title, @Story, @RefID, @MainTeam, @Conf, @Conf2, @StoryValue, @PersonType)"
                            ' Hot-seat news goes to the shared game database, not to an owner
                            ' database.
                            g_gameDB.preparedInsert(query:=sStory, parameters:=parameters)
                        End If
                        ' Drops the reference before the next team in the conference is read.
                        clsTeamTemp = Nothing
                    Next
                End If
            End If
            ' These events fire on fixed schedule slots, and each slot runs at most one of them.
            If intDay4Sim = 42 Then
                'update grades
                CheckGrades()
            ElseIf intDay4Sim = 50 Then
                'Rate the full roster
                If League.IsMPLeague = False Then
                    ' Single-player leagues rate only human-owned rosters, while multiplayer
                    ' leagues rate every team. RatePlayers receives the team ID for both
                    ' arguments.
                    For t As Integer = 1 To TeamList.Count
                        If TeamList.Item(t).HumanOwned = True Then
                            RatePlayers(TeamList.Item(t).TeamID, TeamList.Item(t).TeamID)
                        End If
                    Next
                Else
                    For t As Integer = 1 To TeamList.Count
                        RatePlayers(TeamList.Item(t).TeamID, TeamList.Item(t).TeamID)
                    Next
                End If
            ElseIf intDay4Sim = 77 Then
                'Sign-day
                For t As Integer = 1 To RecruitList.Count
                    ' Only recruits with Year 0 and an SAT below 800 become unqualified. Every
                    ' other recruit is set qualified, which also clears any flag left from before.
                    If RecruitList.Item(t).SAT < 800 And RecruitList.Item(t).Year = 0 Then
                        RecruitList.Item(t).Qualified = False
                    Else
                        RecruitList.Item(t).Qualified = True
                    End If
                Next
                ' All qualification flags are set before RevokeScholarships runs.
                RevokeScholarships()
            ElseIf intDay4Sim = 112 Then
                'Rate the full roster
                If League.IsMPLeague = False Then
                    For t As Integer = 1 To TeamList.Count
                        If TeamList.Item(t).HumanOwned = True Then
                            RatePlayers(TeamList.Item(t).TeamID, TeamList.Item(t).TeamID)
                        End If
                    Next
                Else
                    For t As Integer = 1 To TeamList.Count
                        RatePlayers(TeamList.Item(t).TeamID, TeamList.Item(t).TeamID)
                    Next
                End If
            End If
            For t As Integer = 1 To TeamList.Count
                ' A team gets automatic moves if it is computer-owned, if the league has AutoDepth
                ' on, or if its first coach is not human. A human-owned team with a human coach is
                ' skipped only while AutoDepth is off.
                If TeamList.Item(t).HumanOwned = False Or League.AutoDepth = True Or CoachList.Item(TeamList.Item(t).GetCoachID(1)).IsHuman = False Then
                    ComputerMoves(TeamList.Item(t).TeamID)
                End If
            Next
            ' Date 316 is the one date not advanced here. Every other date moves forward one day
            ' before the tournament branch below reads it.
            If League.GameDate <> 316 Then
                'Regular Season
                AdvanceDate(1)
            Else
                ' When bSimAll is False, the sim stops on this date and the selection show is
                ' announced; when it is True, postseason schedules are built directly.
                If bSimAll = False Then 'Selection Sunday will auto start when sim all finishes - so don't do the code below lol
                    ' Zeroing DaysToSim makes the end check set bKillSim and clear g_iStartSim.
                    DaysToSim = 0
                    If League.IsMPLeague = False Then
                        'Selection Sunday
                        For t As Integer = 1 To CoachList.Count
                            ' Each human coach gets the announcement in their own owner database.
                            If CoachList.Item(t).IsHuman = True Then
                                strToast = "Coach - it is time for the moment each coach waits for all season long. The pairings for the championship tournament are ready to be announced. You can watch them announced live by clicking the selection show link in the left side menu. You will also be given the opportunity to bypass the live show."
                                parameters = New List(Of insertParameterSQLite)
                                parameters.Add(New insertParameterSQLite With {
                                              .name = "@From",
                                              .value = "DDS:CB 2024 Developer"
                                                   })
                                parameters.Add(New insertParameterSQLite With {
                                              .name = "@Subject",
                                              .value = "Selection Show"
                                                   })
                                parameters.Add(New insertParameterSQLite With {
                                              .name = "@Message",
                                              .value = strToast
                                                   })
                                parameters.Add(New insertParameterSQLite With {
                                              .name = "@Day",
                                              .value = League.GameDate
                                                   })
                                parameters.Add(New insertParameterSQLite With {
                                              .name = "@CoachID",
                                              .value = CoachList.Item(t).CoachID
                                                   })
                                parameters.Add(New insertParameterSQLite With {
                                              .name = "@ActionNeeded",
                                              .value = 0
                                                   })
                                parameters.Add(New insertParameterSQLite With {
                                              .name = "@ActionTaken",
                                              .value = 0
                                                   })
                                parameters.Add(New insertParameterSQLite With {
                                              .name = "@Read",
                                              .value = 0
                                                   })
                                parameters.Add(New insertParameterSQLite With {
                                              .name = "@Player",
                                              .value = 0
                                                   })
                                parameters.Add(New insertParameterSQLite With {
                                              .name = "@TeamID",
                                              .value = CoachList.Item(t).TeamID
                                                   })
                                parameters.Add(New insertParameterSQLite With {
                                              .name = "@Type",
                                              .value = "selectionshow"
                                                   })
                                ' From is bracketed in the SQL text because FROM is a SQL keyword.
                                sStory = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) " &
                                "VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                g_ownerDB(CoachList.Item(t).CoachID).preparedInsert(query:=sStory, parameters:=parameters)
                                ' The sound plays only for the coach whose session is loaded, not
                                ' for every human coach who is written to.
                                If CoachList.Item(t).CoachID = League.CoachLoaded Then
                                    PlayNonLoopSound("app\sound\email.wav")
                                End If
                            End If
                        Next
                    Else
                        ' Multiplayer leagues send a single announcement to the commissioner
                        ' database, with CoachID and TeamID set to 0.
                        strToast = "The pairings for the championship tournament are ready to be announced. You can watch them announced live by clicking the selection show link in the left side menu. You will also be given the opportunity to bypass the live show."
                        parameters = New List(Of insertParameterSQLite)
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@From",
                                      .value = "DDS:CB 2024 Developer"
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Subject",
                                      .value = "Selection Show"
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Message",
                                      .value = strToast
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Day",
                                      .value = League.GameDate
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@CoachID",
                                      .value = 0
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@ActionNeeded",
                                      .value = 0
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@ActionTaken",
                                      .value = 0
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Read",
                                      .value = 0
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Player",
                                      .value = 0
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@TeamID",
                                      .value = 0
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Type",
                                      .value = "selectionshow"
                                           })
                        sStory = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) " &
                                "VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_commishDB.preparedInsert(query:=sStory, parameters:=parameters)
                    End If
                    ' Set after the announcement so callers can hold at the selection show.
                    StopForSelectionShow = True
                Else
                    h.InitializePostSeasonSchedules()
                End If

            End If
            ' g_iProgress starts at 1, so dates with no tournament branch skip the wait loop; each
            ' branch sets it to 0 before calling its routine.
            g_iProgress = 1
            ' These ranges test the date after AdvanceDate. For example, a day ending on 308
            ' becomes 309 and sets up conference tournaments, 310 to 316 play them, and 240 to 308
            ' and 317 run nothing. A date held at 316 still falls in the 310 to 316 range.
            If League.GameDate <= 239 Then
                g_iProgress = 0
                UpdateTournaments()
            ElseIf League.GameDate = 309 Then
                'set up conference tournaments
                g_iProgress = 0
                SetupConferenceTournaments()
            ElseIf League.GameDate >= 310 And League.GameDate <= 316 Then
                'playing conference tournaments
                g_iProgress = 0
                UpdateConferenceTournaments()
            ElseIf League.GameDate >= 318 And League.GameDate <= 338 Then
                'Run Tournament simulations
                g_iProgress = 0
                UpdatePostSeasonTournaments()
            ElseIf League.GameDate = 339 Then
                'Inform owners and commish about the award winners for this season have been chosen
                For i = 1 To CoachList.Count
                    If CoachList.Item(i).IsHuman = True Then
                        ' Each human coach's owner database gets an awards email from the Athletic
                        ' Director.
                        strToast = "Coach - the season is now complete and the award winners for this season have been chosen. To see the winners click the advance link in the left side menu."
                        parameters = New List(Of insertParameterSQLite)
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@From",
                                      .value = "Athletic Director"
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Subject",
                                      .value = "League Award Winners Announced!"
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Message",
                                      .value = strToast
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Day",
                                      .value = League.GameDate
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@CoachID",
                                      .value = CoachList.Item(i).CoachID
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@ActionNeeded",
                                      .value = 0
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@ActionTaken",
                                      .value = 0
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Read",
                                      .value = 0
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Player",
                                      .value = 0
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@TeamID",
                                      .value = CoachList.Item(i).TeamID
                                           })
                        parameters.Add(New insertParameterSQLite With {
                                      .name = "@Type",
                                      .value = "awardsrun"
                                           })
                        sStory = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) " &
                                "VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_ownerDB(CoachList.Item(i).CoachID).preparedInsert(query:=sStory, parameters:=parameters)
                        If CoachList.Item(i).CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                Next i
                ' A second copy goes to the commissioner database, with CoachID and TeamID set to
                ' 0.
                strToast = "The season is now complete and the award winners for this season have been chosen. To see the winners click the advance link in the left side menu."
                parameters = New List(Of insertParameterSQLite)
                parameters.Add(New insertParameterSQLite With {
                              .name = "@From",
                              .value = "DDS:CB 2024 Developer"
                                   })
                parameters.Add(New insertParameterSQLite With {
                              .name = "@Subject",
                              .value = "League Award Winners Announced!"
                                   })
                parameters.Add(New insertParameterSQLite With {
                              .name = "@Message",
                              .value = strToast
                                   })
                parameters.Add(New insertParameterSQLite With {
                              .name = "@Day",
                              .value = League.GameDate
                                   })
                parameters.Add(New insertParameterSQLite With {
                              .name = "@CoachID",
                              .value = 0
                                   })
                parameters.Add(New insertParameterSQLite With {
                              .name = "@ActionNeeded",
                              .value = 0
                                   })
                parameters.Add(New insertParameterSQLite With {
                              .name = "@ActionTaken",
                              .value = 0
                                   })
                parameters.Add(New insertParameterSQLite With {
                              .name = "@Read",
                              .value = 0
                                   })
                parameters.Add(New insertParameterSQLite With {
                              .name = "@Player",
                              .value = 0
                                   })
                parameters.Add(New insertParameterSQLite With {
                              .name = "@TeamID",
                              .value = 0
                                   })
                parameters.Add(New insertParameterSQLite With {
                              .name = "@Type",
                              .value = "awardsrun"
                                   })
                sStory = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) " &
                        "VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_commishDB.preparedInsert(query:=sStory, parameters:=parameters)
            End If
            ' Pumps UI events until the routine called above sets g_iProgress back to a nonzero
            ' value.
            Do While g_iProgress = 0
                PSDoevents()
            Loop
            Dim b As Boolean
            ' A DaysToSim of 0 or below ends the run, whether it came from the countdown or from
            ' an injury, email or selection-show stop.
            If DaysToSim <= 0 Then
                b = True
                bKillSim = True
            Else
                b = False
            End If
            If b Then
                g_iStartSim = 0
            Else
                ' Re-derives the slot from the advanced date; for example, GameDate 250 gives slot
                ' 54. On the held date 316, the slot stays 120.
                intDay4Sim = League.GameDate - 196
                intCurrentDay = intDay4Sim
            End If
        Else
            ' Reached when a game in today's slot still has a visitor score of 0. The date is not
            ' advanced and DaysToSim is unchanged.
            bKillSim = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a team's roster setup only when the team plays today or tomorrow. intTeam is passed
    ''' ByRef but only read.
    ''' </summary>
    Private Sub ComputerMoves(ByRef intTeam As Integer)
        Dim r As CRosterSetup = New CRosterSetup()
        Dim bIsThereAGameDayTodayOrTomorrowForThisTeam As Boolean = False
        ' Dates 338 and later skip the schedule checks, so no roster setup runs on them.
        If League.GameDate < 338 Then
            ' Example: GameDate 250 checks slots 54 and 55 for the team as either home or visitor.
            For i As Integer = 1 To ScheduleList(League.GameDate - 196).Count
                If ScheduleList(League.GameDate - 196).Item(i).Home = intTeam Or ScheduleList(League.GameDate - 196).Item(i).Visitor = intTeam Then
                    bIsThereAGameDayTodayOrTomorrowForThisTeam = True
                End If
            Next
            For i As Integer = 1 To ScheduleList(League.GameDate + 1 - 196).Count
                If ScheduleList(League.GameDate + 1 - 196).Item(i).Home = intTeam Or ScheduleList(League.GameDate + 1 - 196).Item(i).Visitor = intTeam Then
                    bIsThereAGameDayTodayOrTomorrowForThisTeam = True
                End If
            Next
        End If
        If bIsThereAGameDayTodayOrTomorrowForThisTeam Then
            ' A new CRosterSetup is built on each call, and Initialize runs once even if the team
            ' appears in both days' slots.
            r.Initialize(intTeam, False)
        End If
    End Sub
End Module
