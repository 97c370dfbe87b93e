' Folds one finished simulated game into persistent data for both sides, indexed by team a (0 and
' 1) and roster slot b (1 to NumPlayers) in the shared arrays mTeam, mPlayers, mStats and
' mWorking, so those must hold this game's final figures before either routine runs. AddTMStats
' adds each player's box-score numbers to a running row in the Stats table of g_miscDB, inserting
' a row the first time a player is seen, and then passes g_miscDB and the tournament file path to
' BackupAndClean. UpdatePlayerIntangibles uses the score, each player's minutes and their expected
' PlayingTime to adjust AttitudeT and AttitudeC on the PlayerList entries, then clamps both to
' 1..100. A player who sat too long in a loss can also produce an incident email in the coach's
' owner database, plus a toast and a sound for the loaded user.
Imports System.Math
Imports System.Data.SQLite
Imports ElectricUI.Au.DataAccess
Partial Public Class CSimEngine

    '*** Classwide Variable Declarations



    Private Sub AddTMStats()

        ' True when the Stats table already holds a row for the current player; this picks UPDATE
        ' over INSERT.
        Dim PlayerAdded As Boolean
        Dim params As New List(Of insertParameterSQLite)
        Dim command As String
        ' Reused for two queries: the full table scan for the existence check, then the single-row
        ' lookup for the player's stored totals.
        Dim result As New List(Of Dictionary(Of String, Object))

        ' a selects the team (the intangibles code treats 0 as home and 1 as away); roster slots b
        ' run from 1, not 0.
        For a = 0 To 1

            For b = 1 To mTeam(a).NumPlayers
                ' The table is re-read for every player, so rows inserted for earlier players in
                ' this same call are already visible to the check.
                result = g_miscDB.loadDataListSQL("SELECT * FROM Stats")
                PlayerAdded = False
                ' Linear scan over every row; a second match just sets the flag again, so
                ' duplicate rows don't change the outcome.
                For Each row In result
                    If row("PlayerID") = mPlayers(a, b).PlayerID Then
                        PlayerAdded = True
                    End If
                Next
                ' A new list per player keeps one player's parameters from carrying into the next
                ' statement.
                params = New List(Of insertParameterSQLite)
                If PlayerAdded Then
                    ' Only the first returned row is read; its columns are the running totals that
                    ' this game's numbers are added to.
                    result = g_miscDB.loadDataListSQL("SELECT * FROM Stats WHERE PlayerID = " & mStats(a, b).PlayerID)
                    ' GS is added before the played/not-played split, so both branches below
                    ' supply it and the UPDATE can always set GS.
                    params.Add(New insertParameterSQLite With {.name = "@GS", .value = result(0)("GS") + mStats(a, b).GamesStarted})
                    ' Any positive SecondsPlayed counts as a game appearance and adds 1 to G.
                    If mStats(a, b).SecondsPlayed > 0 Then
                        params.Add(New insertParameterSQLite With {.name = "@G", .value = result(0)("G") + 1})
                        ' Minutes round down above 60 seconds and count as 1 otherwise, e.g. 150s
                        ' gives Int(2.5) = 2, 61s gives 1, 60s and 45s take the Else and also give
                        ' 1.
                        If mStats(a, b).SecondsPlayed > 60 Then
                            params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = result(0)("Minutes") + Int(mStats(a, b).SecondsPlayed / 60)})
                        Else
                            params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = result(0)("Minutes") + 1})
                        End If
                        params.Add(New insertParameterSQLite With {.name = "@FGA", .value = result(0)("FGA") + mStats(a, b).FGA})
                        params.Add(New insertParameterSQLite With {.name = "@FGM", .value = result(0)("FGM") + mStats(a, b).FGM})
                        params.Add(New insertParameterSQLite With {.name = "@FTA", .value = result(0)("FTA") + mStats(a, b).FTA})
                        params.Add(New insertParameterSQLite With {.name = "@FTM", .value = result(0)("FTM") + mStats(a, b).FTM})
                        ' The in-memory fields FGA3 and FGM3 feed the table's FG3PA and FG3PM
                        ' columns.
                        params.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = result(0)("FG3PA") + mStats(a, b).FGA3})
                        params.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = result(0)("FG3PM") + mStats(a, b).FGM3})
                        params.Add(New insertParameterSQLite With {.name = "@Points", .value = result(0)("Points") + mStats(a, b).Points})
                        params.Add(New insertParameterSQLite With {.name = "@Assists", .value = result(0)("Assists") + mStats(a, b).Assists})
                        params.Add(New insertParameterSQLite With {.name = "@ORebs", .value = result(0)("ORebs") + mStats(a, b).ORebs})
                        params.Add(New insertParameterSQLite With {.name = "@DRebs", .value = result(0)("DRebs") + mStats(a, b).DRebs})
                        params.Add(New insertParameterSQLite With {.name = "@Steals", .value = result(0)("Steals") + mStats(a, b).Steals})
                        params.Add(New insertParameterSQLite With {.name = "@Blocks", .value = result(0)("Blocks") + mStats(a, b).Blocks})
                        params.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = result(0)("Turnovers") + mStats(a, b).Turnovers})
                    Else
                        ' A player who did not play gets his stored values written back unchanged,
                        ' because the UPDATE below names all 16 columns and needs a value for
                        ' every parameter.
                        params.Add(New insertParameterSQLite With {.name = "@G", .value = result(0)("G")})
                        params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = result(0)("Minutes")})
                        params.Add(New insertParameterSQLite With {.name = "@FGA", .value = result(0)("FGA")})
                        params.Add(New insertParameterSQLite With {.name = "@FGM", .value = result(0)("FGM")})
                        params.Add(New insertParameterSQLite With {.name = "@FTA", .value = result(0)("FTA")})
                        params.Add(New insertParameterSQLite With {.name = "@FTM", .value = result(0)("FTM")})
                        params.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = result(0)("FG3PA")})
                        params.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = result(0)("FG3PM")})
                        params.Add(New insertParameterSQLite With {.name = "@Points", .value = result(0)("Points")})
                        params.Add(New insertParameterSQLite With {.name = "@Assists", .value = result(0)("Assists")})
                        params.Add(New insertParameterSQLite With {.name = "@ORebs", .value = result(0)("ORebs")})
                        params.Add(New insertParameterSQLite With {.name = "@DRebs", .value = result(0)("DRebs")})
                        params.Add(New insertParameterSQLite With {.name = "@Steals", .value = result(0)("Steals")})
                        params.Add(New insertParameterSQLite With {.name = "@Blocks", .value = result(0)("Blocks")})
                        params.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = result(0)("Turnovers")})
                    End If
                    ' The same UPDATE serves both branches; the row is chosen by the PlayerID from
                    ' mStats concatenated into the SQL, while the column values travel as
                    ' parameters.
                    command = "UPDATE Stats SET GS = @GS, G = @G, Minutes = @Minutes, FGA = @FGA, FGM = @FGM, FTA = @FTA, FTM = @FTM, FG3PA = @FG3PA, FG3PM = @FG3PM, Points = @Points, Assists = @Assists, ORebs = @ORebs, DRebs = @DRebs, Steals = @Steals, Blocks = @Blocks, Turnovers = @Turnovers WHERE PLayerID = " & mStats(a, b).PlayerID

                Else
                    ' First appearance: the row also records PlayerID, a display name built as
                    ' first name, space, last name, and the team's SchoolName.
                    params.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = mPlayers(a, b).PlayerID})
                    params.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = mPlayers(a, b).FirstName & " " & mPlayers(a, b).LastName})
                    params.Add(New insertParameterSQLite With {.name = "@Team", .value = mTeam(a).SchoolName})
                    params.Add(New insertParameterSQLite With {.name = "@GS", .value = mStats(a, b).GamesStarted})
                    ' Same rules as the update path, applied from zero: G is 1 only if the player
                    ' got time, and minutes use the same rounding (150s gives 2, 30s gives 1).
                    If mStats(a, b).SecondsPlayed > 0 Then
                        params.Add(New insertParameterSQLite With {.name = "@G", .value = 1})
                        If mStats(a, b).SecondsPlayed > 60 Then
                            params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = Int(mStats(a, b).SecondsPlayed / 60)})
                        Else
                            params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = 1})
                        End If
                        params.Add(New insertParameterSQLite With {.name = "@FGA", .value = mStats(a, b).FGA})
                        params.Add(New insertParameterSQLite With {.name = "@FGM", .value = mStats(a, b).FGM})
                        params.Add(New insertParameterSQLite With {.name = "@FTA", .value = mStats(a, b).FTA})
                        params.Add(New insertParameterSQLite With {.name = "@FTM", .value = mStats(a, b).FTM})
                        params.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = mStats(a, b).FGA3})
                        params.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = mStats(a, b).FGM3})
                        params.Add(New insertParameterSQLite With {.name = "@Points", .value = mStats(a, b).Points})
                        params.Add(New insertParameterSQLite With {.name = "@Assists", .value = mStats(a, b).Assists})
                        params.Add(New insertParameterSQLite With {.name = "@ORebs", .value = mStats(a, b).ORebs})
                        params.Add(New insertParameterSQLite With {.name = "@DRebs", .value = mStats(a, b).DRebs})
                        params.Add(New insertParameterSQLite With {.name = "@Steals", .value = mStats(a, b).Steals})
                        params.Add(New insertParameterSQLite With {.name = "@Blocks", .value = mStats(a, b).Blocks})
                        params.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = mStats(a, b).Turnovers})
                    Else
                        ' A rostered player with no playing time still gets a row, with zeros
                        ' everywhere except GS.
                        params.Add(New insertParameterSQLite With {.name = "@G", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Minutes", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@FGA", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@FGM", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@FTA", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@FTM", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Points", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Assists", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ORebs", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@DRebs", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Steals", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Blocks", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = 0})
                    End If
                    ' Nineteen columns: the three identity columns plus the same sixteen stat
                    ' columns the UPDATE sets.
                    command = "INSERT INTO Stats (PlayerID, PlayerName, Team, GS, G, Minutes, FGA, FGM, FTA, FTM, FG3PA, FG3PM, Points, Assists, ORebs, DRebs, Steals, Blocks, Turnovers) VALUES (@PlayerID, @PlayerName, @Team, @GS, @G, @Minutes, @FGA, @FGM, @FTA, @FTM, @FG3PA, @FG3PM, @Points, @Assists, @ORebs, @DRebs, @Steals, @Blocks, @Turnovers)"
                End If
                ' Both the UPDATE and the INSERT run through preparedInsert with the parameter
                ' list built above.
                g_miscDB.preparedInsert(command, params, Nothing)
            Next
        Next
        ' Runs once, after both rosters are written, on the tournament file named by TMFile under
        ' the application directory.
        BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/tournaments/" & TMFile)

    End Sub

    ''' <summary>
    ''' Works in two passes: the first applies playing-time and result effects per player, which can
    ''' push attitudes outside range (an exchange subtracts 10), and the second clamps every
    ''' rostered player's attitudes afterwards.
    ''' </summary>
    Private Sub UpdatePlayerIntangibles()
        'Cycle through all players and adjust Attitude based on game results and playing time.

        'At the end, if attitude is > 100 the attitude is set to 100. If 0 or less then it is set to 1.
        Dim params As New List(Of insertParameterSQLite)
        ' Minimum seconds of playing time the player expects before he is upset; 0 means any
        ' playing time meets it.
        Dim ML As Integer
        ' Set when the player's team lost and he played under ML, which triggers the teammate
        ' incident.
        Dim Exchange As Boolean
        ' First holds the random draw for the incident check, then the signed change applied to
        ' AttitudeC.
        Dim RND As Integer
        ' Sum of the two players' Personality values, used to make an incident less likely.
        Dim High As Integer
        For a = 0 To 1
            'FOR EACH TEAM...
            For b = 1 To mTeam(a).NumPlayers
                'FOR EACH PLAYER ON THEIR ROSTER
                With PlayerList(mPlayers(a, b).PlayerID)
                    'Determine Minimum necesary minutes for no attitude loss.
                    If .Credits >= 200 Then
                        ' Only players with Credits of 200 or more are processed at all; everyone
                        ' else is only clamped in the second pass. PlayingTime tiers map to 30,
                        ' 20, 10 or 5 minutes (1800, 1200, 600, 300 seconds), and below 20 to 0.
                        If .PlayingTime >= 80 Then
                            ML = 30 * 60
                        ElseIf .PlayingTime >= 60 And .PlayingTime < 80 Then
                            ML = 20 * 60
                        ElseIf .PlayingTime >= 40 And .PlayingTime < 60 Then
                            ML = 10 * 60
                        ElseIf .PlayingTime >= 20 And .PlayingTime < 40 Then
                            ML = 5 * 60
                        Else
                            ML = 0
                        End If
                        ' An injured player has no minimum, so he cannot fall short of ML.
                        If .InjuryID > 0 Then ML = 0
                        ' Reset per player so one player's incident does not carry into the next.
                        Exchange = False
                        If a = 0 Then
                            'Home team is me.
                            If mWorking.ScoreHome < mWorking.ScoreAway Then
                                'LOST THE MATCH
                                If mStats(a, b).SecondsPlayed < ML Then
                                    ' The loss test is strict, so a tied score never starts an
                                    ' incident here.
                                    Exchange = True
                                End If
                            End If
                        Else
                            'Away Team
                            If mWorking.ScoreAway < mWorking.ScoreHome Then
                                'LOST THE MATCH

                                If mStats(a, b).SecondsPlayed < ML Then
                                    Exchange = True
                                End If
                            End If
                        End If
                        'EXCHANGING OF CROSSHAIRS
                        If Exchange Then
                            'IF THEY GOT LESS THAN THE MINIMUM NEEDED TIME
                            If mPlayers(a, b).PlayerID <> TeamList(mTeam(a).TeamID).GetSubMatrix(mPlayers(a, b).Position, 1) Then
                                ' The incident compares the player with whoever GetSubMatrix
                                ' returns for his Position at index 1; if that is the player
                                ' himself, nothing happens. Equal Destiny takes the harsher path.
                                If .Destiny = PlayerList(TeamList(mTeam(a).TeamID).GetSubMatrix(mPlayers(a, b).Position, 1)).Destiny Then
                                    ' Int truncates before the extra 10 is removed, e.g. AttitudeT
                                    ' 80 becomes Int(74.4) - 10 = 64, and 5 becomes -6 until the
                                    ' second pass raises it to 1.
                                    .AttitudeT = Int(.AttitudeT * 0.93) - 10
                                    ' The other player also loses 7 percent, but without the extra
                                    ' 10, e.g. 80 becomes 74.
                                    PlayerList(TeamList(mTeam(a).TeamID).GetSubMatrix(mPlayers(a, b).Position, 1)).AttitudeT = Int(PlayerList(TeamList(mTeam(a).TeamID).GetSubMatrix(mPlayers(a, b).Position, 1)).AttitudeT * 0.93)
                                    ' Emails are written only when the team is human-owned and its
                                    ' coach at index 1 is human; on other teams the attitude
                                    ' change happens silently.
                                    If TeamList(mTeam(a).TeamID).HumanOwned And CoachList(TeamList(mTeam(a).TeamID).GetCoachID(1)).IsHuman Then
                                        ' The toast shows only when that coach is the user
                                        ' currently loaded; the email below is written either way.
                                        If UserLoaded = TeamList(mTeam(a).TeamID).GetCoachID(1) Then
                                            'This is the user's team.
                                            Dim message As String
                                            ' The text is embedded inside single quotes in the
                                            ' JavaScript call, so it must not contain an
                                            ' apostrophe or the script string breaks.
                                            message = "You have a team incident email that needs handling in your inbox!"
                                            g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & message & "')")
                                        End If

                                        Dim command As String
                                        params = New List(Of insertParameterSQLite)
                                        ' The sender is the coach at index 2, by last name, and
                                        ' the email is addressed to the coach at index 1.
                                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "Coach " & CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(2)).GetLastName()})
                                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Post Game Incident Report"})
                                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = "I think you need to know about something that happened after you left the locker room. Apparently " & PlayerList(mPlayers(a, b).PlayerID).GetFirstName & " " & PlayerList(mPlayers(a, b).PlayerID).GetLastName & " started yelling at " & PlayerList(TeamList(mTeam(a).TeamID).GetSubMatrix(mPlayers(a, b).Position, 1)).GetFirstName & " " & PlayerList(TeamList(mTeam(a).TeamID).GetSubMatrix(mPlayers(a, b).Position, 1)).GetLastName & ". He accused him of costing us this game and claimed he could do a far better job if given the chance. I'll leave it up to you to handle this one but be careful, this probably won't be the only instance like this." & "<br><br>" & PlayerList(mPlayers(a, b).PlayerID).GetFirstName & " " & PlayerList(mPlayers(a, b).PlayerID).GetLastName & "'s attitude towards his teammates has dropped because of this incident."})
                                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = TeamList(mTeam(a).TeamID).GetCoachID(1)})
                                        ' ActionNeeded 1 with ActionTaken and Read at 0 marks the
                                        ' email as a new, unread item awaiting a decision.
                                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 1})
                                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(mTeam(a).TeamID).GetCoachID(1)).TeamID})
                                        ' Both incident paths use the same Type value and differ
                                        ' only in message text.
                                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "incident3"})
                                        command = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                        ' The email goes to the g_ownerDB entry keyed by the
                                        ' coach's CoachID, not to g_miscDB.
                                        g_ownerDB(CoachList.Item(TeamList(mTeam(a).TeamID).GetCoachID(1)).CoachID).preparedInsert(command, params, Nothing)
                                        ' The sound plays only when that coach is
                                        ' League.CoachLoaded.
                                        If CoachList(TeamList(mTeam(a).TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")

                                    End If
                                Else
                                    ' Higher combined Personality raises the bar, e.g. 40 and 30
                                    ' give High 70, so only a draw above 170 causes an incident. A
                                    ' combined value of 100 or more needs a draw above 200.
                                    High = .Personality + PlayerList(TeamList(mTeam(a).TeamID).GetSubMatrix(mPlayers(a, b).Position, 1)).Personality
                                    RND = RandomRange(1, 200)
                                    If RND > High + 100 Then
                                        ' On this path only the complaining player loses 7
                                        ' percent, with no extra 10 and no change to the teammate.
                                        .AttitudeT = Int(.AttitudeT * 0.93)
                                        If TeamList(mTeam(a).TeamID).HumanOwned And CoachList(TeamList(mTeam(a).TeamID).GetCoachID(1)).IsHuman Then
                                            If UserLoaded = TeamList(mTeam(a).TeamID).GetCoachID(1) Then
                                                Dim message As String
                                                message = "You have a team incident email that needs handling in your inbox!"
                                                ' Same single-quote rule as the other toast message
                                                ' applies to this text.
                                                g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & message & "')")
                                            End If
                                            Dim command As String
                                            params = New List(Of insertParameterSQLite)
                                            params.Add(New insertParameterSQLite With {.name = "@From", .value = "Coach " & CoachList.Item(TeamList.Item(mTeam(a).TeamID).GetCoachID(2)).GetLastName()})
                                            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Post Game Incident Report"})
                                            ' The message names both players through PlayerList
                                            ' getters and uses HTML line breaks, so it is stored
                                            ' as markup.
                                            params.Add(New insertParameterSQLite With {.name = "@Message", .value = "I think you need to know about something that happened after you left the locker room. A couple of the guys came to me and said that " & PlayerList(mPlayers(a, b).PlayerID).GetFirstName & " " & PlayerList(mPlayers(a, b).PlayerID).GetLastName & " was mouthing off about " & PlayerList(TeamList(mTeam(a).TeamID).GetSubMatrix(mPlayers(a, b).Position, 1)).GetFirstName & " " & PlayerList(TeamList(mTeam(a).TeamID).GetSubMatrix(mPlayers(a, b).Position, 1)).GetLastName & ". He was saying the usual stuff about how you don't like him and we would be so much better if you played him instead. I'll leave it up to you to handle this one but be careful, this probably won't be the only instance like this." & "<br><br>" & PlayerList(mPlayers(a, b).PlayerID).GetFirstName & " " & PlayerList(mPlayers(a, b).PlayerID).GetLastName & "'s attitude towards his teammates has dropped because of this incident."})
                                            params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = TeamList(mTeam(a).TeamID).GetCoachID(1)})
                                            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 1})
                                            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(mTeam(a).TeamID).GetCoachID(1)).TeamID})
                                            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "incident3"})
                                            command = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                            g_ownerDB(CoachList.Item(TeamList(mTeam(a).TeamID).GetCoachID(1)).CoachID).preparedInsert(command, params, Nothing)
                                            If CoachList(TeamList(mTeam(a).TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then PlayNonLoopSound("app\sound\email.wav")
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        'RANDOM INTANGIBLE RESULTS
                        RND = 0
                        ' Injured players keep RND at 0, so the step below adds nothing to
                        ' AttitudeC.
                        If .InjuryID = 0 Then
                            'If the player is injured, the attitude does not change.

                            If a = 0 Then
                                'My team
                                If mWorking.ScoreHome > mWorking.ScoreAway Then
                                    'I Won
                                    If mStats(a, b).SecondsPlayed >= ML And .AttitudeC < 100 Then
                                        'If the player played more than the ML and is not real happy with the result.
                                        RND = RandomRange(0, 1) + 1
                                    ElseIf mStats(a, b).SecondsPlayed < ML Then
                                        ' After a win, a player under his minimum gets
                                        ' RandomRange(0, 1) - 1, and a player at or above it gets
                                        ' RandomRange(0, 1) + 1, but only while AttitudeC is below
                                        ' 100.
                                        RND = RandomRange(0, 1) - 1
                                    End If
                                Else
                                    'I Lost
                                    If mStats(a, b).SecondsPlayed < ML And .AttitudeC > 0 Then
                                        ' Unlike the Exchange test, this Else also covers a tie,
                                        ' so a tied game is scored as a loss here. Players under
                                        ' their minimum get the larger drop (offset -2) and others
                                        ' offset -1, both only while AttitudeC is above 0.
                                        RND = RandomRange(0, 1) - 2
                                    ElseIf mStats(a, b).SecondsPlayed >= ML And .AttitudeC > 0 Then
                                        RND = RandomRange(0, 1) - 1
                                    End If
                                End If

                            Else
                                'Away Team
                                If mWorking.ScoreAway > mWorking.ScoreHome Then
                                    'I Won
                                    If mStats(a, b).SecondsPlayed >= ML And .AttitudeC < 100 Then
                                        'If the player played more than the ML and is not real happy with the result.
                                        RND = RandomRange(0, 1) + 1
                                    ElseIf mStats(a, b).SecondsPlayed < ML Then
                                        ' Away-team mirror of the home logic, with the scores
                                        ' swapped.
                                        RND = RandomRange(0, 1) - 1
                                    End If
                                Else
                                    'I Lost
                                    If mStats(a, b).SecondsPlayed < ML And .AttitudeC > 0 Then
                                        ' As for the home side, a tie lands in this loss branch,
                                        ' and the drop needs AttitudeC above 0.
                                        RND = RandomRange(0, 1) - 2
                                    ElseIf mStats(a, b).SecondsPlayed >= ML And .AttitudeC > 0 Then
                                        RND = RandomRange(0, 1) - 1

                                    End If
                                End If
                            End If
                        End If
                        'At this point RND is a positive or negative number depending on the results.
                        Dim RND2 As Integer
                        ' Second draw that decides whether a negative change actually sticks.
                        RND2 = RandomRange(1, 100)
                        ' Higher Personality needs a higher RND2 before a drop applies, e.g.
                        ' Personality 65 with RND -2 keeps its attitude when RND2 is 55 and loses
                        ' 2 when RND2 is 60. A negative Personality matches no tier, so drops
                        ' never apply.
                        If RND < 0 Then
                            If .Personality >= 80 And RND2 >= 70 Then
                                .AttitudeC += RND
                            ElseIf .Personality >= 60 And .Personality < 80 And RND2 >= 60 Then
                                .AttitudeC += RND
                            ElseIf .Personality >= 40 And .Personality < 60 And RND2 >= 45 Then
                                .AttitudeC += RND
                            ElseIf .Personality >= 20 And .Personality < 40 And RND2 >= 30 Then
                                .AttitudeC += RND
                            ElseIf .Personality >= 0 And .Personality < 20 And RND2 >= 20 Then
                                .AttitudeC += RND
                            End If
                        Else
                            ' Zero and positive changes are always applied, with no Personality
                            ' check.
                            .AttitudeC += RND
                        End If

                    End If

                End With
            Next
        Next
        ' Second pass over the same rosters, so a value pushed out of range in the first pass is
        ' clamped once at the end.
        For a = 0 To 1
            For b = 1 To mTeam(a).NumPlayers
                With PlayerList(mPlayers(a, b).PlayerID)
                    If .AttitudeT > 100 Then
                        .AttitudeT = 100
                    ' Zero and negatives both become 1, e.g. an AttitudeT of -6 after an incident
                    ' ends at 1.
                    ElseIf .AttitudeT <= 0 Then
                        .AttitudeT = 1
                    End If
                    If .AttitudeC > 100 Then
                        .AttitudeC = 100
                    ElseIf .AttitudeC <= 0 Then
                        .AttitudeC = 1
                    End If
                End With
            Next
        Next

    End Sub

End Class
