' Applies a finished game's results to both teams. AddTMStats adds each player's box score into
' the Stats table of g_miscDB, updating an existing row or inserting a new one, and then passes
' that database to BackupAndClean with a file under app/disk/tournaments named by TMFile.
' UpdatePlayerIntangibles changes AttitudeT and AttitudeC in PlayerList based on the final score,
' each player's seconds against a target set by his PlayingTime, and random rolls weighted by
' Personality, and it may write an incident email into the owning coach's g_ownerDB database. Both
' methods walk team index 0 and 1 and player slots 1 to NumPlayers across mTeam, mPlayers and
' mStats, so those arrays must hold the finished game when either runs. Index 0 is the side scored
' by mWorking.ScoreHome and index 1 the side scored by ScoreAway.
Imports ElectricUI
Imports ElectricUI.Au
Imports ElectricUI.Au.DataAccess

Partial Public Class gamescreen2d
Inherits BasePageHandler
Implements ICustomPageBackground

    ''' <summary>
    ''' Runs one UPDATE or INSERT per player on both teams. The update path adds this game's numbers
    ''' to the stored totals, so a second call for the same game would count that game twice.
    ''' </summary>
    Private Sub AddTMStats()

        ' Parameters passed to preparedInsert. The list is rebuilt for each player so that no name
        ' from the previous player carries over into the next statement.
        Dim daTMStats As New List(Of insertParameterSQLite)
        Dim sql As String
        ' Reused for two purposes: first it holds the whole Stats table for the existence check,
        ' then it holds the single row for the current player.
        Dim data As New List(Of Dictionary(Of String, Object))
        Dim t As Integer
        Dim p As Integer
        Dim exists As Boolean

        ' Team index runs 0 to 1, and player slots start at 1, which is how mPlayers and mStats
        ' are indexed throughout this file.
        For t = 0 To 1

            For p = 1 To mTeam(t).NumPlayers

                ' The table is reread inside the loop, so a row inserted for an earlier player in
                ' this same call is visible to the existence check.
                data = g_miscDB.loadDataListSQL("SELECT * FROM Stats")

                exists = False

                ' Linear scan over every row. A match on any row sets exists, and later rows
                ' cannot clear it again.
                For Each x In data
                    ' The check matches on mPlayers' PlayerID, but the update below reads and
                    ' writes by mStats' PlayerID. Both arrays are read at the same t and p slot.
                    If x("PlayerID") = mPlayers(t, p).PlayerID Then
                        exists = True
                    End If
                Next

                daTMStats = New List(Of insertParameterSQLite)

                If exists Then

                    ' Reads back the stored row for this player. data(0) is the first row
                    ' returned, and it supplies the old totals that each parameter below adds to.
                    data = g_miscDB.loadDataListSQL("SELECT * FROM Stats WHERE PlayerID = " & mStats(t, p).PlayerID)

                    ' Games started is added whether or not the player saw the floor.
                    daTMStats.Add(New insertParameterSQLite With {.name = "@GS", .value = data(0)("GS") + mStats(t, p).GamesStarted})

                    ' Only a player with playing time gets a game, minutes and counting stats
                    ' added. Otherwise the else branch binds the stored values unchanged, so the
                    ' shared UPDATE statement still finds every parameter it names.
                    If mStats(t, p).SecondsPlayed > 0 Then

                        daTMStats.Add(New insertParameterSQLite With {.name = "@G", .value = data(0)("G") + 1})

                        ' Minutes are truncated to whole minutes by Int, with a minimum of one for
                        ' any appearance. For example, 185 seconds adds Int(3.08) = 3, while 45
                        ' seconds or exactly 60 seconds falls to the else branch and adds 1.
                        If mStats(t, p).SecondsPlayed > 60 Then
                            daTMStats.Add(New insertParameterSQLite With {.name = "@Minutes", .value = (data(0)("Minutes") + (Int(mStats(t, p).SecondsPlayed / 60)))})
                        Else
                            daTMStats.Add(New insertParameterSQLite With {.name = "@Minutes", .value = (data(0)("Minutes") + 1)})
                        End If

                        ' Each counting stat is the stored total plus this game's value. Note that
                        ' the mStats fields FGA3 and FGM3 feed the FG3PA and FG3PM columns.
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FGA", .value = data(0)("FGA") + mStats(t, p).FGA})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FGM", .value = data(0)("FGM") + mStats(t, p).FGM})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FTA", .value = data(0)("FTA") + mStats(t, p).FTA})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FTM", .value = data(0)("FTM") + mStats(t, p).FTM})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = data(0)("FG3PA") + mStats(t, p).FGA3})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = data(0)("FG3PM") + mStats(t, p).FGM3})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Points", .value = data(0)("Points") + mStats(t, p).Points})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Assists", .value = data(0)("Assists") + mStats(t, p).Assists})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@ORebs", .value = data(0)("ORebs") + mStats(t, p).ORebs})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@DRebs", .value = data(0)("DRebs") + mStats(t, p).DRebs})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Steals", .value = data(0)("Steals") + mStats(t, p).Steals})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@Blocks", .value = data(0)("Blocks") + mStats(t, p).Blocks})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = data(0)("Turnovers") + mStats(t, p).Turnovers})

                    Else

                        ' The player did not play, so G and every counting column are rebound to
                        ' their current values and stay as they were. Only GS, set above, can
                        ' change for this player.
                        daTMStats.Add(New insertParameterSQLite With {.name = "@G", .value = data(0)("G")})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@Minutes", .value = data(0)("Minutes")})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FGA", .value = data(0)("FGA")})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FGM", .value = data(0)("FGM")})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FTA", .value = data(0)("FTA")})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FTM", .value = data(0)("FTM")})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = data(0)("FG3PA")})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = data(0)("FG3PM")})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Points", .value = data(0)("Points")})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Assists", .value = data(0)("Assists")})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@ORebs", .value = data(0)("ORebs")})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@DRebs", .value = data(0)("DRebs")})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Steals", .value = data(0)("Steals")})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@Blocks", .value = data(0)("Blocks")})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = data(0)("Turnovers")})

                    End If

                    ' The key parameter is added in both branches, after the stat parameters, and
                    ' it is what the WHERE clause filters on.
                    daTMStats.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = mStats(t, p).PlayerID})
                    ' The column list sets seventeen parameters: GS, fifteen stats and the key.
                    ' Their names must stay in step with the Add calls above.
                    sql = "UPDATE Stats SET GS = @GS, G = @G, Minutes = @Minutes, FGA = @FGA, FGM = @FGM, FTA = @FTA, FTM = @FTM, FG3PA = @FG3PA, FG3PM = @FG3PM, Points = @Points, Assists = @Assists, ORebs = @ORebs, DRebs = @DRebs, Steals = @Steals, Blocks = @Blocks, Turnovers = @Turnovers WHERE PLayerID = @PlayerID"

                Else

                    ' First appearance in Stats: a new row keyed by mPlayers' PlayerID, storing
                    ' the full name and SchoolName alongside the numbers.
                    daTMStats.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = mPlayers(t, p).PlayerID})

                    daTMStats.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = mPlayers(t, p).FirstName & " " & mPlayers(t, p).LastName})
                    daTMStats.Add(New insertParameterSQLite With {.name = "@Team", .value = mTeam(t).SchoolName})

                    ' GS is recorded even for a player who did not play.
                    daTMStats.Add(New insertParameterSQLite With {.name = "@GS", .value = mStats(t, p).GamesStarted})

                    ' Same rule as the update path: when SecondsPlayed is above zero, G is 1 and
                    ' minutes are truncated whole minutes with a minimum of 1.
                    If mStats(t, p).SecondsPlayed > 0 Then
                        daTMStats.Add(New insertParameterSQLite With {.name = "@G", .value = 1})
                        If mStats(t, p).SecondsPlayed > 60 Then
                            daTMStats.Add(New insertParameterSQLite With {.name = "@Minutes", .value = (Int(mStats(t, p).SecondsPlayed / 60))})
                        Else
                            daTMStats.Add(New insertParameterSQLite With {.name = "@Minutes", .value = 1})
                        End If
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FGA", .value = mStats(t, p).FGA})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FGM", .value = mStats(t, p).FGM})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FTA", .value = mStats(t, p).FTA})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FTM", .value = mStats(t, p).FTM})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = mStats(t, p).FGA3})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = mStats(t, p).FGM3})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Points", .value = mStats(t, p).Points})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Assists", .value = mStats(t, p).Assists})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@ORebs", .value = mStats(t, p).ORebs})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@DRebs", .value = mStats(t, p).DRebs})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Steals", .value = mStats(t, p).Steals})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@Blocks", .value = mStats(t, p).Blocks})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = mStats(t, p).Turnovers})

                    Else

                        ' A player with no seconds still gets a row, with every counting column at
                        ' zero, so his later games take the update path instead.
                        daTMStats.Add(New insertParameterSQLite With {.name = "@G", .value = 0})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@Minutes", .value = 0})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FGA", .value = 0})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FGM", .value = 0})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FTA", .value = 0})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FTM", .value = 0})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FG3PA", .value = 0})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@FG3PM", .value = 0})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Points", .value = 0})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Assists", .value = 0})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@ORebs", .value = 0})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@DRebs", .value = 0})

                        daTMStats.Add(New insertParameterSQLite With {.name = "@Steals", .value = 0})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@Blocks", .value = 0})
                        daTMStats.Add(New insertParameterSQLite With {.name = "@Turnovers", .value = 0})

                    End If
                    ' Nineteen columns, matched by name to the nineteen parameters built in this
                    ' branch.
                    sql = "INSERT INTO Stats (PlayerID, PlayerName, Team, GS, G, Minutes, FGA, FGM, FTA, FTM, FG3PA, FG3PM, Points, Assists, ORebs, DRebs, Steals, Blocks, Turnovers) VALUES (@PlayerID, @PlayerName, @Team, @GS, @G, @Minutes, @FGA, @FGM, @FTA, @FTM, @FG3PA, @FG3PM, @Points, @Assists, @ORebs, @DRebs, @Steals, @Blocks, @Turnovers)"
                End If

                ' This one call runs either the UPDATE or the INSERT. Which one depends only on
                ' the exists flag set by the scan above.
                g_miscDB.preparedInsert(sql, daTMStats, Nothing)

            Next

        Next

        ' Runs once, after every player on both teams has been written. It passes g_miscDB and a
        ' path built from the application directory and TMFile.
        BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/tournaments/" & TMFile)


    End Sub

    ''' <summary>
    ''' For each player on both rosters, AttitudeT may drop over a playing-time grievance and
    ''' AttitudeC may move with the result. A final pass then clamps both values into 1 to 100.
    ''' </summary>
    Private Sub UpdatePlayerIntangibles()

        ' Reset to zero for each player before the result check, so a value never carries over
        ' from the previous player.
        Dim postGameVictoryAttitude As Integer
        Dim daGood As Boolean
        Dim tn As Integer
        Dim x As Integer
        Dim pid As Integer
        ' Seconds the player is expected to play, set from his PlayingTime band. It also serves as
        ' the threshold for the win and loss changes further down.
        Dim maxTime As Integer

        Dim dap As New List(Of insertParameterSQLite)
        Dim sql As String

        For tn = 0 To 1

            For pid = 1 To mTeam(tn).NumPlayers

                ' Every dotted member below acts on the PlayerList entry for this slot's player,
                ' so the changes are stored in PlayerList.
                With PlayerList(mPlayers(tn, pid).PlayerID)
                    'Attitude gain/loss for being / NOT being a gametime player

                    If .Credits >= 200 Then

                        ' The bands are checked from the top, so only each lower bound matters; a
                        ' PlayingTime of 70 gives 1200 seconds. Everything from here to the end of
                        ' the With block runs only when the player's Credits is 200 or more.
                        If .PlayingTime >= 80 Then
                            maxTime = 1800
                        ElseIf .PlayingTime >= 60 And .PlayingTime < 80 Then
                            maxTime = 1200
                        ElseIf .PlayingTime >= 40 And .PlayingTime < 60 Then
                            maxTime = 600
                        ElseIf .PlayingTime >= 20 And .PlayingTime < 40 Then
                            maxTime = 300
                        Else
                            maxTime = 0
                        End If

                        ' An injured player's target is zero. A SecondsPlayed count cannot fall
                        ' below zero, so he cannot trigger the grievance below.
                        If .InjuryID > 0 Then maxTime = 0

                        ' daGood is set only when this player's side lost and he played fewer
                        ' seconds than his target. A tie sets neither side's flag, because both
                        ' score comparisons are strict.
                        daGood = False
                        If tn = 0 Then
                            ' The home side, index 0, has lost when ScoreHome is below ScoreAway.
                            If mWorking.ScoreHome < mWorking.ScoreAway Then
                                If mStats(tn, pid).SecondsPlayed < maxTime Then daGood = True
                            End If
                        Else
                            If mWorking.ScoreAway < mWorking.ScoreHome Then
                                If mStats(tn, pid).SecondsPlayed < maxTime Then daGood = True
                            End If
                        End If

                        If daGood Then
                            ' Skips the player who holds slot 1 of his team's sub matrix at his
                            ' own position; every other player compares himself to that one.
                            ' Example: a player with an 1800-second target who logged 900 seconds
                            ' in a loss and is not in slot 1 goes on to the next test.
                            If mPlayers(tn, pid).PlayerID <> TeamList(mTeam(tn).TeamID).GetSubMatrix(mPlayers(tn, pid).Position, 1) Then

                                ' Equal Destiny values take the harsher path with no random roll.
                                ' Otherwise a roll decides whether anything happens.
                                If .Destiny = PlayerList(TeamList(mTeam(tn).TeamID).GetSubMatrix(mPlayers(tn, pid).Position, 1)).Destiny Then

                                    ' Worked example: an AttitudeT of 80 becomes Int(74.4) - 10 =
                                    ' 64. Values can reach zero or below here; the final loop
                                    ' clamps them.
                                    .AttitudeT = Int(.AttitudeT * 0.93) - 10 'PLAYING TIME ATTITUDE LOSS

                                    ' The slot-1 player's own AttitudeT also drops by seven
                                    ' percent, for example from 80 to 74. This changes a
                                    ' PlayerList entry other than the With target, which is one
                                    ' reason clamping waits for a separate pass.
                                    PlayerList(TeamList(mTeam(tn).TeamID).GetSubMatrix(mPlayers(tn, pid).Position, 1)).AttitudeT = Int(PlayerList(TeamList(mTeam(tn).TeamID).GetSubMatrix(mPlayers(tn, pid).Position, 1)).AttitudeT * 0.93)

                                    ' The toast and email are produced only when the team is
                                    ' human-owned and its first coach is human. Other teams take
                                    ' the attitude loss without any message.
                                    If TeamList(mTeam(tn).TeamID).HumanOwned And CoachList(TeamList(mTeam(tn).TeamID).GetCoachID(1)).IsHuman Then

                                        ' The toast appears only when UserLoaded is this team's
                                        ' first coach. The email below is written either way.
                                        If UserLoaded = TeamList(mTeam(tn).TeamID).GetCoachID(1) Then
                                            Dim msg2 As String = "You have a team incident email that needs handling in your inbox!"
                                            g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & msg2 & "')")
                                        End If

                                        ' A fresh parameter list for each email, signed with the
                                        ' team's second coach's last name and addressed to the
                                        ' first coach. ActionNeeded 1 with ActionTaken and Read at
                                        ' 0 leaves it as an open item, and Type incident3 is used
                                        ' by both incident paths.
                                        dap = New List(Of insertParameterSQLite)
                                        dap.Add(New insertParameterSQLite With {.name = "@From", .value = "Coach " & CoachList(TeamList(mTeam(tn).TeamID).GetCoachID(2)).GetLastName})
                                        dap.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Post Game Incident Report"})
                                        dap.Add(New insertParameterSQLite With {.name = "@Message", .value = "I think you need to know about something that happened after you left the locker room. Apparently " & PlayerList(mPlayers(tn, pid).PlayerID).GetFirstName & " " & PlayerList(mPlayers(tn, pid).PlayerID).GetLastName & " started yelling at " & PlayerList(TeamList(mTeam(tn).TeamID).GetSubMatrix(mPlayers(tn, pid).Position, 1)).GetFirstName & " " & PlayerList(TeamList(mTeam(tn).TeamID).GetSubMatrix(mPlayers(tn, pid).Position, 1)).GetLastName & ". He accused him of costing us this game and claimed he could do a far better job if given the chance. I'll leave it up to you to handle this one but be careful, this probably won't be the only instance like this.<br><br>" & PlayerList(mPlayers(tn, pid).PlayerID).GetFirstName & " " & PlayerList(mPlayers(tn, pid).PlayerID).GetLastName & "'s attitude towards his teammates has dropped because of this incident."})
                                        dap.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                        dap.Add(New insertParameterSQLite With {.name = "@CoachID", .value = TeamList(mTeam(tn).TeamID).GetCoachID(1)})
                                        dap.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 1})
                                        dap.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                        dap.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                        dap.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                        dap.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(mTeam(tn).TeamID).GetCoachID(1)).TeamID})
                                        dap.Add(New insertParameterSQLite With {.name = "@Type", .value = "incident3"})
                                        ' From is bracketed in the column list because FROM is an
                                        ' SQL keyword.
                                        sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                        ' Written to the database chosen from g_ownerDB by the
                                        ' first coach's CoachID, not to g_miscDB.
                                        g_ownerDB(CoachList(TeamList(mTeam(tn).TeamID).GetCoachID(1)).CoachID).preparedInsert(sql, dap, Nothing)
                                        ' The email sound plays only when the first coach is the
                                        ' one currently loaded in League.
                                        If CoachList(TeamList(mTeam(tn).TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                            PlayNonLoopSound("app\sound\email.wav")
                                        End If

                                    End If

                                Else

                                    ' x is the two players' combined Personality. A higher total
                                    ' makes the grievance less likely.
                                    x = .Personality + PlayerList(TeamList(mTeam(tn).TeamID).GetSubMatrix(mPlayers(tn, pid).Position, 1)).Personality
                                    ' The roll must beat x + 100. With personalities of 30 and 40,
                                    ' only a roll above 170 fires, and a combined Personality of
                                    ' 100 or more needs a roll above 200.
                                    If RandomRange(1, 200) > x + 100 Then

                                        ' This path costs only the seven percent, with no flat ten
                                        ' and no change to the slot-1 player, so 80 becomes 74.
                                        .AttitudeT = Int(.AttitudeT * 0.93)

                                        ' Same notification, email and sound as the equal-Destiny
                                        ' path; only the message text differs.
                                        If TeamList(mTeam(tn).TeamID).HumanOwned And CoachList(TeamList(mTeam(tn).TeamID).GetCoachID(1)).IsHuman Then

                                            If UserLoaded = TeamList(mTeam(tn).TeamID).GetCoachID(1) Then
                                                Dim msg2 As String = "You have a team incident email that needs handling in your inbox!"
                                                g_webUI.executeJavaScript("_e.include.incidentnotifyToast('" & msg2 & "')")
                                            End If

                                            dap = New List(Of insertParameterSQLite)
                                            dap.Add(New insertParameterSQLite With {.name = "@From", .value = "Coach " & CoachList(TeamList(mTeam(tn).TeamID).GetCoachID(2)).GetLastName})
                                            dap.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Post Game Incident Report"})
                                            dap.Add(New insertParameterSQLite With {.name = "@Message", .value = "I think you need to know about something that happened after you left the locker room. A couple of the guys came to me and said that " & PlayerList(mPlayers(tn, pid).PlayerID).GetFirstName & " " & PlayerList(mPlayers(tn, pid).PlayerID).GetLastName & " was mouthing off about " & PlayerList(TeamList(mTeam(tn).TeamID).GetSubMatrix(mPlayers(tn, pid).Position, 1)).GetFirstName & " " & PlayerList(TeamList(mTeam(tn).TeamID).GetSubMatrix(mPlayers(tn, pid).Position, 1)).GetLastName & ". He was saying the usual stuff about how you don't like him and we would be so much better if you played him instead. I'll leave it up to you to handle this one but be careful, this probably won't be the only instance like this.<br><br>" & PlayerList(mPlayers(tn, pid).PlayerID).GetFirstName & " " & PlayerList(mPlayers(tn, pid).PlayerID).GetLastName & "'s attitude towards his teammates has dropped because of this incident."})

                                            dap.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                                            dap.Add(New insertParameterSQLite With {.name = "@CoachID", .value = TeamList(mTeam(tn).TeamID).GetCoachID(1)})
                                            dap.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 1})
                                            dap.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                                            dap.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                                            dap.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                                            dap.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList(TeamList(mTeam(tn).TeamID).GetCoachID(1)).TeamID})
                                            dap.Add(New insertParameterSQLite With {.name = "@Type", .value = "incident3"})
                                            sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                                            g_ownerDB(CoachList(TeamList(mTeam(tn).TeamID).GetCoachID(1)).CoachID).preparedInsert(sql, dap, Nothing)
                                            If CoachList(TeamList(mTeam(tn).TeamID).GetCoachID(1)).CoachID = League.CoachLoaded Then
                                                PlayNonLoopSound("app\sound\email.wav")
                                            End If

                                        End If

                                    End If

                                End If
                            End If
                        End If

                        'Attitude gain/loss for winning / losing game
                        postGameVictoryAttitude = 0
                        ' Injured players get no result-based change. postGameVictoryAttitude
                        ' stays at zero, so the addition below leaves AttitudeC as it is.
                        If .InjuryID = 0 Then

                            ' On the winning side, a player who met his target gains one more than
                            ' RandomRange(0, 1), but only while AttitudeC is below 100; one who
                            ' fell short gets RandomRange(0, 1) - 1. On the other side, which
                            ' includes ties because the test is strict, falling short gives
                            ' RandomRange(0, 1) - 2 and meeting the target gives RandomRange(0, 1)
                            ' - 1, both only while AttitudeC is above zero.
                            If tn = 0 Then
                                If mWorking.ScoreHome > mWorking.ScoreAway Then
                                    If mStats(tn, pid).SecondsPlayed >= maxTime And .AttitudeC < 100 Then
                                        postGameVictoryAttitude = RandomRange(0, 1) + 1
                                    ElseIf mStats(tn, pid).SecondsPlayed < maxTime Then
                                        postGameVictoryAttitude = RandomRange(0, 1) - 1
                                    End If
                                Else
                                    If mStats(tn, pid).SecondsPlayed < maxTime And .AttitudeC > 0 Then
                                        postGameVictoryAttitude = RandomRange(0, 1) - 2
                                    ElseIf mStats(tn, pid).SecondsPlayed >= maxTime And .AttitudeC > 0 Then
                                        postGameVictoryAttitude = RandomRange(0, 1) - 1
                                    End If
                                End If
                            Else
                                ' Mirror of the home-side branch for the away side, comparing
                                ' ScoreAway against ScoreHome.
                                If mWorking.ScoreAway > mWorking.ScoreHome Then
                                    If mStats(tn, pid).SecondsPlayed >= maxTime And .AttitudeC < 100 Then
                                        postGameVictoryAttitude = RandomRange(0, 1) + 1
                                    ElseIf mStats(tn, pid).SecondsPlayed < maxTime Then
                                        postGameVictoryAttitude = RandomRange(0, 1) - 1
                                    End If
                                Else
                                    If mStats(tn, pid).SecondsPlayed < maxTime And .AttitudeC > 0 Then
                                        postGameVictoryAttitude = RandomRange(0, 1) - 2
                                    ElseIf mStats(tn, pid).SecondsPlayed >= maxTime And .AttitudeC > 0 Then
                                        postGameVictoryAttitude = RandomRange(0, 1) - 1
                                    End If
                                End If
                            End If

                        End If

                        ' One roll is shared by every Personality band below. It is drawn even
                        ' when the change is not negative.
                        x = RandomRange(1, 100)

                        ' Negative changes are resisted by Personality. A player at 80 or above
                        ' loses attitude only when x is at least 70, and one below 20 loses it
                        ' when x is at least 20, so a higher Personality needs a higher roll
                        ' before the loss applies. A negative Personality matches no band and
                        ' never loses attitude here.
                        If postGameVictoryAttitude < 0 Then
                            If .Personality >= 80 And x >= 70 Then
                                .AttitudeC = .AttitudeC + postGameVictoryAttitude
                            ElseIf .Personality >= 60 And .Personality < 80 And x >= 60 Then
                                .AttitudeC = .AttitudeC + postGameVictoryAttitude
                            ElseIf .Personality >= 40 And .Personality < 60 And x >= 45 Then
                                .AttitudeC = .AttitudeC + postGameVictoryAttitude
                            ElseIf .Personality >= 20 And .Personality < 40 And x >= 30 Then
                                .AttitudeC = .AttitudeC + postGameVictoryAttitude
                            ElseIf .Personality >= 0 And .Personality < 20 And x >= 20 Then
                                .AttitudeC = .AttitudeC + postGameVictoryAttitude
                            End If
                        Else
                            ' Zero or positive changes always apply, with no roll.
                            .AttitudeC = .AttitudeC + postGameVictoryAttitude
                        End If

                    End If

                End With

            Next

        Next

        ' Second pass over both rosters, run only after every change above. It clamps AttitudeT
        ' and AttitudeC into 1 to 100, covering players the Credits test skipped and any value the
        ' cuts pushed to zero or below.
        For tn = 0 To 1

            For pid = 1 To mTeam(tn).NumPlayers
                If PlayerList(mPlayers(tn, pid).PlayerID).AttitudeT > 100 Then
                    PlayerList(mPlayers(tn, pid).PlayerID).AttitudeT = 100
                ElseIf PlayerList(mPlayers(tn, pid).PlayerID).AttitudeT <= 0 Then
                    PlayerList(mPlayers(tn, pid).PlayerID).AttitudeT = 1
                End If

                If PlayerList(mPlayers(tn, pid).PlayerID).AttitudeC > 100 Then
                    PlayerList(mPlayers(tn, pid).PlayerID).AttitudeC = 100
                ElseIf PlayerList(mPlayers(tn, pid).PlayerID).AttitudeC <= 0 Then
                    PlayerList(mPlayers(tn, pid).PlayerID).AttitudeC = 1
                End If
            Next

        Next

    End Sub

End Class
