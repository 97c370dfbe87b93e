' Closes out a finished simulated game and writes its results into the league's shared lists.
' EndGame first copies the players still on the floor back into the roster arrays, then picks a
' player of the game and fills the linescore, player highs, box-score leaders, the schedule entry,
' per-game stat records, injuries, and team and coach records. It then adds the game's totals to
' regular-season or tournament stat lines, chosen by GameType. mWorking.EndGameCalled guards the
' whole body, so a repeat call changes nothing, while GameType 100 takes a short route and returns
' early.
Option Explicit On
Imports System.IO.File
Imports System.Drawing.Text
Imports ElectricUI.Au.DataAccess

Partial Public Class CSimEngine
    ''' <summary>
    ''' Works only on class and league state, with no parameters or return value. The records treat
    ''' team index 0 as the side scored by ScoreHome and index 1 as the side scored by ScoreAway.
    ''' Roster slots run from 1 to NumPlayers, so slot 0 of mPlayers and mStats is never a real
    ''' player. The steps run in a fixed order because later blocks read mStats, PlayerOfGameID and
    ''' the schedule entry filled by earlier ones.
    ''' </summary>
    Private Sub EndGame()
        Dim i As Integer
        Dim j As Integer
        Dim BestPlayer As Integer
        Dim BestPIR As Integer
        Dim x As Integer
        ' Slots 0 and 1 get the roster index of each team's best player by the weighted formula
        ' below, and slot 2 gets the winning team's index (0 or 1). The pair
        ' mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))) therefore always names
        ' the winning side's best player.
        Dim PlayerOfGameID(2) As Integer 'bestpir, bestplayer, bestteam
        Dim Tourney As Integer
        Dim StatList As New List(Of insertParameterSQLite)
        ' Counts how many of the five main categories reached 10 for one player. It is reset to 0
        ' before each player inside every stat-accumulation branch.
        Dim iDoubleFigures As Integer
        Dim iTeam As Integer
        Dim iVisitor As Integer
        ' HomeID and VisitorID are copied here and used only by the tournament UpdateDB calls and
        ' the championship counters. The other team records use mTeam(0).TeamID and
        ' mTeam(1).TeamID instead.
        iTeam = HomeID
        iVisitor = VisitorID
        ' EndGameCalled is set to True only at the very end of the normal path, so a second call
        ' after a completed run skips every update and no stat is counted twice.
        If Not mWorking.EndGameCalled Then
            'Are we doing the PBP?
            If GameType > 0 And GameType < 100 Then
                ' This block runs only for GameType 1 through 99. Type 0 and tournament type 100
                ' skip lineup stats, the HTML log and the score copy here.
                UpdateLineupStats()

                ' The play-by-play text is saved only when the league has MakeGameLogs switched
                ' on. A league with it off still gets every other update.
                If (ModGlobals.League.MakeGameLogs) Then
                    ' The file name joins the converted game date, team index 1's abbreviation and
                    ' team index 0's abbreviation with underscores, then adds ".html". Two games
                    ' between the same pair on one date would produce the same name.
                    Dim v As String = ModGlobals.ConvertLogDate(ModGlobals.League.GameDate) & "_" & mTeam(1).TeamAbbrev & "_" & mTeam(0).TeamAbbrev & ".html"
                    ' The gamelogs folder sits under the current save's folder beside the
                    ' application. It is created on first use so that FileOpen has a place to
                    ' write.
                    If (Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & ModGlobals.League.GetSaveName() & "\gamelogs")) Then
                        System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\app\disk\saves\" & ModGlobals.League.GetSaveName() & "\gamelogs")
                    End If
                    ' Uses the legacy file number 5 in Output mode. An existing log with the same
                    ' name is replaced, and file number 5 must not already be open elsewhere when
                    ' this runs.
                    FileOpen(5, My.Application.Info.DirectoryPath & "\app\disk\saves\" & ModGlobals.League.GetSaveName() & "\gamelogs\" & v, OpenMode.Output)
                    PrintLine(5, "<html>")
                    PrintLine(5, "<body>")
                    ' sGamePBP is written as-is between the body tags, so any HTML markup it holds
                    ' renders in the log.
                    PrintLine(5, sGamePBP)
                    PrintLine(5, "</body>")
                    PrintLine(5, "</html>")
                    FileClose(5)
                End If

                ' Copies the final scores into the globals for the simulated (PBP) game types.
                ' GameType 100 copies them separately in its own branch.
                g_AwayScore = mWorking.ScoreAway
                g_HomeScore = mWorking.ScoreHome
                PSDoevents()
            End If

            mWorking.IsDeadball = True
            ' The five players on the floor at the end live in mInGame and mInGameStats, not in
            ' the roster arrays. Copying them back by matching PlayerID makes mPlayers and mStats
            ' complete before any totals, leaders or records are taken from them. Without this
            ' step, whatever those players did since they last checked in would be lost.
            For i = 0 To 1
                For j = 1 To mTeam(i).NumPlayers
                    ' Each roster slot is tested against all five floor slots. A bench player
                    ' matches none and keeps his roster copy. A starter left on the floor matches
                    ' exactly one slot, assuming PlayerIDs are unique within a team.
                    If mPlayers(i, j).PlayerID = mInGame(i, 1).PlayerID Then
                        mPlayers(i, j) = mInGame(i, 1)
                        mStats(i, j) = mInGameStats(i, 1)
                    End If
                    If mPlayers(i, j).PlayerID = mInGame(i, 2).PlayerID Then
                        mPlayers(i, j) = mInGame(i, 2)
                        mStats(i, j) = mInGameStats(i, 2)
                    End If
                    If mPlayers(i, j).PlayerID = mInGame(i, 3).PlayerID Then
                        mPlayers(i, j) = mInGame(i, 3)
                        mStats(i, j) = mInGameStats(i, 3)
                    End If
                    If mPlayers(i, j).PlayerID = mInGame(i, 4).PlayerID Then
                        mPlayers(i, j) = mInGame(i, 4)
                        mStats(i, j) = mInGameStats(i, 4)
                    End If
                    If mPlayers(i, j).PlayerID = mInGame(i, 5).PlayerID Then
                        mPlayers(i, j) = mInGame(i, 5)
                        mStats(i, j) = mInGameStats(i, 5)
                    End If
                Next j
            Next i
            If GameType = 100 Then
                'tournament
                g_AwayScore = mWorking.ScoreAway
                g_HomeScore = mWorking.ScoreHome
                ' GameType 100 hands off to UpdateTournament and AddTMStats once the players on the
                ' floor are merged, and returns. It skips records, schedule, logs, injuries, the
                ' game story and the EndGameCalled flag.
                UpdateTournament()
                AddTMStats()
                ' g_iProgress = 1 is set on both the tournament exit and the normal exit at the
                ' end, so a caller watching it sees completion either way.
                g_iProgress = 1
                Exit Sub
            End If
            ' Picks each team's best player for player of the game using points×2 + offensive and
            ' defensive rebounds + assists + steals×2 + blocks×2. x holds the best score so far
            ' for the current team and is reset to 0 per team.
            For i = 0 To 1
                x = 0
                For j = 1 To mTeam(i).NumPlayers
                    BestPIR = 0
                    ' Worked example: 20 points, 8 rebounds, 3 assists, 1 steal and no blocks
                    ' gives 40 + 8 + 3 + 2 + 0 = 53.
                    BestPIR = (mStats(i, j).Points * 2) + mStats(i, j).ORebs + mStats(i, j).DRebs + mStats(i, j).Assists + (mStats(i, j).Steals * 2) + (mStats(i, j).Blocks * 2)
                    ' The comparison is strictly greater, so when two players tie, the lower
                    ' roster index keeps the pick. A player with a score of 0 can never be chosen.
                    If BestPIR > x Then
                        BestPlayer = j
                        x = BestPIR
                    End If
                Next j
                ' BestPlayer is not reset between the two teams. If no one on team index 1 scores
                ' above 0, slot 1 keeps team 0's pick.
                PlayerOfGameID(i) = BestPlayer
            Next i

            'PG.. who won?
            If mWorking.ScoreHome > mWorking.ScoreAway Then
                ' A tied score falls to the Else branch, so team index 1 is treated as the winner
                ' in that case, here and in every later win and loss update.
                PlayerOfGameID(2) = 0 'home team won
            Else
                PlayerOfGameID(2) = 1 'visitor team won
            End If

            'FINALIZE LINESCORE
            If mWorking.Half <= 2 Then
                ' For halves 1 and 2, the running score goes into slot 5 or 10 of the linescore
                ' arrays. Slots 5 and 10 are later read as the first-half and second-half totals.
                mWorking.HomeScore(mWorking.Half * 5) = mWorking.ScoreHome
                mWorking.VisitorScore(mWorking.Half * 5) = mWorking.ScoreAway
            ElseIf mWorking.Half <= 7 Then
                ' Extra periods map Half 3 through 7 to slots 11 through 15. For example, Half 3
                ' (the first overtime) is stored in slot 11 and Half 5 in slot 13.
                mWorking.HomeScore(mWorking.Half - 2 + 10) = mWorking.ScoreHome
                mWorking.VisitorScore(mWorking.Half - 2 + 10) = mWorking.ScoreAway
            Else
                ' Any period past Half 7 overwrites slot 15, so slot 15 always ends up holding the
                ' final score.
                mWorking.HomeScore(15) = mWorking.ScoreHome
                mWorking.VisitorScore(15) = mWorking.ScoreAway
            End If

            'PLAYER RECORDS
            If GameType > 0 Then
                ' Raises each player's single-game highs in PlayerList when this game beats the
                ' stored value. Equal values leave the high unchanged. Rebounds are compared as
                ' offensive plus defensive.
                For i = 0 To 1
                    For j = 1 To mTeam(i).NumPlayers
                        If mStats(i, j).Points > PlayerList(mPlayers(i, j).PlayerID).HighPoints Then
                            PlayerList(mPlayers(i, j).PlayerID).HighPoints = mStats(i, j).Points
                        End If
                        If mStats(i, j).ORebs + mStats(i, j).DRebs > PlayerList(mPlayers(i, j).PlayerID).HighRebounds Then
                            PlayerList(mPlayers(i, j).PlayerID).HighRebounds = mStats(i, j).ORebs + mStats(i, j).DRebs
                        End If
                        If mStats(i, j).Assists > PlayerList(mPlayers(i, j).PlayerID).HighAssists Then
                            PlayerList(mPlayers(i, j).PlayerID).HighAssists = mStats(i, j).Assists
                        End If
                        If mStats(i, j).Steals > PlayerList(mPlayers(i, j).PlayerID).HighSteals Then
                            PlayerList(mPlayers(i, j).PlayerID).HighSteals = mStats(i, j).Steals
                        End If
                        If mStats(i, j).Blocks > PlayerList(mPlayers(i, j).PlayerID).HighBlocks Then
                            PlayerList(mPlayers(i, j).PlayerID).HighBlocks = mStats(i, j).Blocks
                        End If
                    Next j
                Next i
                ' Builds the six top performers for the box-score summary, three per team, with a
                ' different weighting from player of the game: points + assists + rebounds +
                ' blocks×3 + steals×3. Despite their names, the visitor... variables hold team
                ' index 0 slots and the home... variables hold team index 1 slots.
                Dim bestpiv As Integer = 0
                Dim visitorh1bestpoints As Integer = 0
                Dim visitorh2bestpoints As Integer = 0
                Dim visitorh1bestassists As Integer = 0
                Dim homeh1bestpoints As Integer = 0
                Dim homeh2bestpoints As Integer = 0
                Dim homeh1bestassists As Integer = 0
                For i = 1 To mTeam(0).NumPlayers
                    ' The first pass takes team index 0's highest weighted score. The score is
                    ' computed twice per winning row, once to compare and once to store, and both
                    ' use the same formula.
                    If (mStats(0, i).Points) + (mStats(0, i).Assists) + (mStats(0, i).DRebs) + (mStats(0, i).ORebs) + (mStats(0, i).Blocks * 3) + (mStats(0, i).Steals * 3) > bestpiv Then
                        bestpiv = (mStats(0, i).Points) + (mStats(0, i).Assists) + (mStats(0, i).DRebs) + (mStats(0, i).ORebs) + (mStats(0, i).Blocks * 3) + (mStats(0, i).Steals * 3)
                        visitorh1bestpoints = i
                    End If
                Next i
                bestpiv = 0
                ' The second pass repeats the scan but skips the first pick, which gives the
                ' second-best. A player scoring above bestpiv who is the first pick is ignored
                ' without changing bestpiv.
                For i = 1 To mTeam(0).NumPlayers
                    If (mStats(0, i).Points) + (mStats(0, i).Assists) + (mStats(0, i).DRebs) + (mStats(0, i).ORebs) + (mStats(0, i).Blocks * 3) + (mStats(0, i).Steals * 3) > bestpiv Then
                        If Not (i = visitorh1bestpoints) Then
                            bestpiv = (mStats(0, i).Points) + (mStats(0, i).Assists) + (mStats(0, i).DRebs) + (mStats(0, i).ORebs) + (mStats(0, i).Blocks * 3) + (mStats(0, i).Steals * 3)
                            visitorh2bestpoints = i
                        End If
                    End If
                Next i
                bestpiv = 0
                ' The third pass excludes both earlier picks. If no remaining player scores above
                ' 0, the index keeps its starting value of 0.
                For i = 1 To mTeam(0).NumPlayers
                    If (mStats(0, i).Points) + (mStats(0, i).Assists) + (mStats(0, i).DRebs) + (mStats(0, i).ORebs) + (mStats(0, i).Blocks * 3) + (mStats(0, i).Steals * 3) > bestpiv Then
                        If Not (i = visitorh1bestpoints) And Not (i = visitorh2bestpoints) Then
                            bestpiv = (mStats(0, i).Points) + (mStats(0, i).Assists) + (mStats(0, i).DRebs) + (mStats(0, i).ORebs) + (mStats(0, i).Blocks * 3) + (mStats(0, i).Steals * 3)
                            visitorh1bestassists = i
                        End If
                    End If
                Next i
                bestpiv = 0
                ' These three passes repeat the same ranking for team index 1 into the home...
                ' variables.
                For i = 1 To mTeam(1).NumPlayers
                    If (mStats(1, i).Points) + (mStats(1, i).Assists) + (mStats(1, i).DRebs) + (mStats(1, i).ORebs) + (mStats(1, i).Blocks * 3) + (mStats(1, i).Steals * 3) > bestpiv Then
                        bestpiv = (mStats(1, i).Points) + (mStats(1, i).Assists) + (mStats(1, i).DRebs) + (mStats(1, i).ORebs) + (mStats(1, i).Blocks * 3) + (mStats(1, i).Steals * 3)
                        homeh1bestpoints = i
                    End If
                Next i
                bestpiv = 0
                For i = 1 To mTeam(1).NumPlayers
                    If (mStats(1, i).Points) + (mStats(1, i).Assists) + (mStats(1, i).DRebs) + (mStats(1, i).ORebs) + (mStats(1, i).Blocks * 3) + (mStats(1, i).Steals * 3) > bestpiv Then
                        If Not (i = homeh1bestpoints) Then
                            bestpiv = (mStats(1, i).Points) + (mStats(1, i).Assists) + (mStats(1, i).DRebs) + (mStats(1, i).ORebs) + (mStats(1, i).Blocks * 3) + (mStats(1, i).Steals * 3)
                            homeh2bestpoints = i
                        End If
                    End If
                Next i
                bestpiv = 0
                For i = 1 To mTeam(1).NumPlayers
                    If (mStats(1, i).Points) + (mStats(1, i).Assists) + (mStats(1, i).DRebs) + (mStats(1, i).ORebs) + (mStats(1, i).Blocks * 3) + (mStats(1, i).Steals * 3) > bestpiv Then
                        If Not (i = homeh1bestpoints) And Not (i = homeh2bestpoints) Then
                            bestpiv = (mStats(1, i).Points) + (mStats(1, i).Assists) + (mStats(1, i).DRebs) + (mStats(1, i).ORebs) + (mStats(1, i).Blocks * 3) + (mStats(1, i).Steals * 3)
                            homeh1bestassists = i
                        End If
                    End If
                Next i
                ' Slots 1 to 3 of g_TopPlayers and g_TopLines come from team index 1 and slots 4
                ' to 6 from team index 0. Each line always starts with points; the other stats are
                ' appended only above a threshold.
                g_TopPlayers(1) = mPlayers(1, homeh1bestpoints).PlayerID
                g_TopLines(1) = mStats(1, homeh1bestpoints).Points & " Pts"
                ' Thresholds: assists and rebounds are added above 4, and blocks and steals above
                ' 1. For example, 18 points, 6 assists, 3 rebounds and 2 blocks produce "18 Pts, 6
                ' Ast, 2 Blk".
                If mStats(1, homeh1bestpoints).Assists > 4 Then g_TopLines(1) = g_TopLines(1) & ", " & mStats(1, homeh1bestpoints).Assists & " Ast"
                If mStats(1, homeh1bestpoints).ORebs + mStats(1, homeh1bestpoints).DRebs > 4 Then g_TopLines(1) = g_TopLines(1) & ", " & mStats(1, homeh1bestpoints).ORebs + mStats(1, homeh1bestpoints).DRebs & " Reb"
                If mStats(1, homeh1bestpoints).Blocks > 1 Then g_TopLines(1) = g_TopLines(1) & ", " & mStats(1, homeh1bestpoints).Blocks & " Blk"
                If mStats(1, homeh1bestpoints).Steals > 1 Then g_TopLines(1) = g_TopLines(1) & ", " & mStats(1, homeh1bestpoints).Steals & " Stl"
                g_TopPlayers(2) = mPlayers(1, homeh2bestpoints).PlayerID
                g_TopLines(2) = mStats(1, homeh2bestpoints).Points & " Pts"
                If mStats(1, homeh2bestpoints).Assists > 4 Then g_TopLines(2) = g_TopLines(2) & ", " & mStats(1, homeh2bestpoints).Assists & " Ast"
                If mStats(1, homeh2bestpoints).ORebs + mStats(1, homeh2bestpoints).DRebs > 4 Then g_TopLines(2) = g_TopLines(2) & ", " & mStats(1, homeh2bestpoints).ORebs + mStats(1, homeh2bestpoints).DRebs & " Reb"
                If mStats(1, homeh2bestpoints).Blocks > 1 Then g_TopLines(2) = g_TopLines(2) & ", " & mStats(1, homeh2bestpoints).Blocks & " Blk"
                If mStats(1, homeh2bestpoints).Steals > 1 Then g_TopLines(2) = g_TopLines(2) & ", " & mStats(1, homeh2bestpoints).Steals & " Stl"
                g_TopPlayers(3) = mPlayers(1, homeh1bestassists).PlayerID
                g_TopLines(3) = mStats(1, homeh1bestassists).Points & " Pts"
                If mStats(1, homeh1bestassists).Assists > 4 Then g_TopLines(3) = g_TopLines(3) & ", " & mStats(1, homeh1bestassists).Assists & " Ast"
                If mStats(1, homeh1bestassists).ORebs + mStats(1, homeh1bestassists).DRebs > 4 Then g_TopLines(3) = g_TopLines(3) & ", " & mStats(1, homeh1bestassists).ORebs + mStats(1, homeh1bestassists).DRebs & " Reb"
                If mStats(1, homeh1bestassists).Blocks > 1 Then g_TopLines(3) = g_TopLines(3) & ", " & mStats(1, homeh1bestassists).Blocks & " Blk"
                If mStats(1, homeh1bestassists).Steals > 1 Then g_TopLines(3) = g_TopLines(3) & ", " & mStats(1, homeh1bestassists).Steals & " Stl"
                g_TopPlayers(4) = mPlayers(0, visitorh1bestpoints).PlayerID
                g_TopLines(4) = mStats(0, visitorh1bestpoints).Points & " Pts"
                If mStats(0, visitorh1bestpoints).Assists > 4 Then g_TopLines(4) = g_TopLines(4) & ", " & mStats(0, visitorh1bestpoints).Assists & " Ast"
                If mStats(0, visitorh1bestpoints).ORebs + mStats(0, visitorh1bestpoints).DRebs > 4 Then g_TopLines(4) = g_TopLines(4) & ", " & mStats(0, visitorh1bestpoints).ORebs + mStats(0, visitorh1bestpoints).DRebs & " Reb"
                If mStats(0, visitorh1bestpoints).Blocks > 1 Then g_TopLines(4) = g_TopLines(4) & ", " & mStats(0, visitorh1bestpoints).Blocks & " Blk"
                If mStats(0, visitorh1bestpoints).Steals > 1 Then g_TopLines(4) = g_TopLines(4) & ", " & mStats(0, visitorh1bestpoints).Steals & " Stl"
                g_TopPlayers(5) = mPlayers(0, visitorh2bestpoints).PlayerID
                g_TopLines(5) = mStats(0, visitorh2bestpoints).Points & " Pts"
                If mStats(0, visitorh2bestpoints).Assists > 4 Then g_TopLines(5) = g_TopLines(5) & ", " & mStats(0, visitorh2bestpoints).Assists & " Ast"
                If mStats(0, visitorh2bestpoints).ORebs + mStats(0, visitorh2bestpoints).DRebs > 4 Then g_TopLines(5) = g_TopLines(5) & ", " & mStats(0, visitorh2bestpoints).ORebs + mStats(0, visitorh2bestpoints).DRebs & " Reb"
                If mStats(0, visitorh2bestpoints).Blocks > 1 Then g_TopLines(5) = g_TopLines(5) & ", " & mStats(0, visitorh2bestpoints).Blocks & " Blk"
                If mStats(0, visitorh2bestpoints).Steals > 1 Then g_TopLines(5) = g_TopLines(5) & ", " & mStats(0, visitorh2bestpoints).Steals & " Stl"
                g_TopPlayers(6) = mPlayers(0, visitorh1bestassists).PlayerID
                g_TopLines(6) = mStats(0, visitorh1bestassists).Points & " Pts"
                If mStats(0, visitorh1bestassists).Assists > 4 Then g_TopLines(6) = g_TopLines(6) & ", " & mStats(0, visitorh1bestassists).Assists & " Ast"
                If mStats(0, visitorh1bestassists).ORebs + mStats(0, visitorh1bestassists).DRebs > 4 Then g_TopLines(6) = g_TopLines(6) & ", " & mStats(0, visitorh1bestassists).ORebs + mStats(0, visitorh1bestassists).DRebs & " Reb"
                If mStats(0, visitorh1bestassists).Blocks > 1 Then g_TopLines(6) = g_TopLines(6) & ", " & mStats(0, visitorh1bestassists).Blocks & " Blk"
                If mStats(0, visitorh1bestassists).Steals > 1 Then g_TopLines(6) = g_TopLines(6) & ", " & mStats(0, visitorh1bestassists).Steals & " Stl"

                ' ScheduleList is indexed by GameDate − 196. This same offset date is stored into
                ' each game record below, so the two stay aligned.
                Dim iGamesToday As Integer = ScheduleList(ModGlobals.League.GameDate - 196).Count
                For i = 1 To iGamesToday
                    ' The matching entry must have team index 0 as Home and team index 1 as
                    ' Visitor. A schedule row with the sides reversed is not found, and its scores
                    ' and leaders stay unset.
                    If ScheduleList(ModGlobals.League.GameDate - 196)(i).Home = mTeam(0).TeamID And ScheduleList(ModGlobals.League.GameDate - 196)(i).Visitor = mTeam(1).TeamID Then
                        ' Tourney stays 0 unless the league is in tournament mode and a matching
                        ' schedule row exists. With 0, none of the tournament UpdateDB branches
                        ' further down fire.
                        If Tournament Then Tourney = ScheduleList(ModGlobals.League.GameDate - 196)(i).TournamentNumber
                        ' The leader variables are reset and reused with new meanings. For each
                        ' team, the ...h1bestpoints variable becomes the points leader,
                        ' ...h1bestassists the assists leader and ...h2bestpoints the rebounds
                        ' leader.
                        bestpiv = 0
                        visitorh1bestpoints = 0
                        visitorh2bestpoints = 0
                        visitorh1bestassists = 0
                        homeh1bestpoints = 0
                        homeh2bestpoints = 0
                        homeh1bestassists = 0
                        For x = 1 To mTeam(0).NumPlayers
                            ' Each leader scan uses a strict greater-than starting from 0. Ties
                            ' keep the lower roster slot, and a team where nobody recorded the
                            ' stat leaves the index at 0.
                            If mStats(0, x).Points > bestpiv Then
                                bestpiv = mStats(0, x).Points
                                visitorh1bestpoints = x
                            End If
                        Next x
                        bestpiv = 0
                        For x = 1 To mTeam(0).NumPlayers
                            If mStats(0, x).Assists > bestpiv Then
                                bestpiv = mStats(0, x).Assists
                                visitorh1bestassists = x
                            End If
                        Next x
                        bestpiv = 0
                        For x = 1 To mTeam(0).NumPlayers
                            ' Rebounds are compared as offensive plus defensive, and the same sum
                            ' is stored in the HighRebounds fields below.
                            If mStats(0, x).ORebs + mStats(0, x).DRebs > bestpiv Then
                                bestpiv = mStats(0, x).ORebs + mStats(0, x).DRebs
                                visitorh2bestpoints = x
                            End If
                        Next x
                        bestpiv = 0
                        For x = 1 To mTeam(1).NumPlayers
                            If mStats(1, x).Points > bestpiv Then
                                bestpiv = mStats(1, x).Points
                                homeh1bestpoints = x
                            End If
                        Next x
                        bestpiv = 0
                        For x = 1 To mTeam(1).NumPlayers
                            If mStats(1, x).Assists > bestpiv Then
                                bestpiv = mStats(1, x).Assists
                                homeh1bestassists = x
                            End If
                        Next x
                        bestpiv = 0
                        For x = 1 To mTeam(1).NumPlayers
                            If mStats(1, x).ORebs + mStats(1, x).DRebs > bestpiv Then
                                bestpiv = mStats(1, x).ORebs + mStats(1, x).DRebs
                                homeh2bestpoints = x
                            End If
                        Next x

                        ' Writes the final score and both team ranks into the matched schedule
                        ' entry.
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeScore = mWorking.ScoreHome
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorScore = mWorking.ScoreAway
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeRank = mTeam(0).Rank
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorRank = mTeam(1).Rank
                        ' Stores the winning side's best player, taken from PlayerOfGameID, as
                        ' this game's player of the game.
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).POTG = mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))).PlayerID
                        ' Team index 1's leaders are written into the Visitor... fields and team
                        ' index 0's leaders into the Home... fields.
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorHighPointsPlayer = mPlayers(1, homeh1bestpoints).PlayerID
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorHighPoints = mStats(1, homeh1bestpoints).Points
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorHighReboundsPlayer = mPlayers(1, homeh2bestpoints).PlayerID
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorHighRebounds = mStats(1, homeh2bestpoints).ORebs + mStats(1, homeh2bestpoints).DRebs
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorHighAssistsPlayer = mPlayers(1, homeh1bestassists).PlayerID
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorHighAssists = mStats(1, homeh1bestassists).Assists
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeHighPointsPlayer = mPlayers(0, visitorh1bestpoints).PlayerID
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeHighPoints = mStats(0, visitorh1bestpoints).Points
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeHighReboundsPlayer = mPlayers(0, visitorh2bestpoints).PlayerID
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeHighRebounds = mStats(0, visitorh2bestpoints).ORebs + mStats(0, visitorh2bestpoints).DRebs
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeHighAssistsPlayer = mPlayers(0, visitorh1bestassists).PlayerID
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeHighAssists = mStats(0, visitorh1bestassists).Assists

                        ' Slots 5 and 10 hold the first-half and second-half scores from the
                        ' linescore finalisation above.
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorH1 = mWorking.VisitorScore(5)
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorH2 = mWorking.VisitorScore(10)
                        ' When slot 11 is 0, no overtime score was recorded, and VisitorOT is left
                        ' untouched.
                        If mWorking.VisitorScore(11) = 0 Then
                        Else
                            ' Scans the overtime slots for the first empty one and takes the slot
                            ' before it as the overtime score. For example, with slots 11 and 12
                            ' filled and slot 13 at 0, slot 12 is used. If all of slots 11 to 15
                            ' are non-zero, nothing is written.
                            For j = 11 To 15
                                If mWorking.VisitorScore(j) = 0 Then
                                    ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorOT = mWorking.VisitorScore(j - 1)
                                    Exit For
                                End If
                            Next j
                        End If

                        ' The home side repeats the same half and overtime extraction from the
                        ' HomeScore array.
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeH1 = mWorking.HomeScore(5)
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeH2 = mWorking.HomeScore(10)
                        If mWorking.HomeScore(11) = 0 Then
                        Else
                            For j = 11 To 15
                                If mWorking.HomeScore(j) = 0 Then
                                    ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeOT = mWorking.HomeScore(j - 1)
                                    Exit For
                                End If
                            Next j
                        End If
                        ' Copies linescore slots 1 to 9 into the schedule entry's incremental
                        ' score slots 1 to 9.
                        For j = 1 To 9
                            ScheduleList(ModGlobals.League.GameDate - 196)(i).SetHomeInc(mWorking.HomeScore(j), j)
                            ScheduleList(ModGlobals.League.GameDate - 196)(i).SetVisitorInc(mWorking.VisitorScore(j), j)
                        Next j
                        ' Slot 10 of the incremental scores is set to the final score rather than
                        ' linescore slot 10.
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).SetHomeInc(mWorking.ScoreHome, 10)
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).SetVisitorInc(mWorking.ScoreAway, 10)
                        ' Lead changes and ties come from the running game state.
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).LeadChanges = mWorking.LeadChanges
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).Ties = mWorking.Ties

                        'MADEPAINT, MADEFAST, MADESECOND, FASTBPPOINTS, BIGGESTLEAD
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomePointsInPaint = mTeam(0).PointsInPaint
                        ' The team-level scoring splits and biggest lead come from mTeam, with
                        ' index 0 filling the Home fields and index 1 the Visitor fields.
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeSecondChancePoints = mTeam(0).SecondChancePoints
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeFastBreakPoints = mTeam(0).FastBreakPoints
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).HomeBiggestLead = mTeam(0).BiggestLead
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorPointsInPaint = mTeam(1).PointsInPaint
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorSecondChancePoints = mTeam(1).SecondChancePoints
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorFastBreakPoints = mTeam(1).FastBreakPoints
                        ScheduleList(ModGlobals.League.GameDate - 196)(i).VisitorBiggestLead = mTeam(1).BiggestLead
                        ' Setting i to the list count makes the For loop end after this pass, so
                        ' only the first matching schedule row is updated.
                        i = ScheduleList(ModGlobals.League.GameDate - 196).Count
                    End If
                Next i

                'player records- high pts, reb, ast, stl, blk, game date
                Dim gRec As New clsGameStat
                ' Builds one clsGameStat per roster player for both teams, including players with
                ' no minutes, and appends it to that player's game-stat list in PlayerList.
                For i = 0 To 1
                    For j = 1 To mTeam(i).NumPlayers
                        ' A new object is created for every player because the list holds a
                        ' reference. Reusing one instance would make every stored entry show the
                        ' last player's values.
                        gRec = New clsGameStat
                        gRec.PlayerID = mPlayers(i, j).PlayerID
                        ' GameDate uses the same −196 offset as the ScheduleList index. The game
                        ' ID comes from ModGlobals.GamePlayedID, which MakeGameStory also receives
                        ' at the end.
                        gRec.GameDate = ModGlobals.League.GameDate - 196
                        gRec.SetGameID(ModGlobals.GamePlayedID)
                        gRec.SetTeam(mTeam(i).SchoolName)
                        gRec.TeamID = mTeam(i).TeamID
                        ' Team index 0's opponent is team index 1 and vice versa. HomeID and
                        ' VisitorID are the same for both teams' records.
                        If i = 0 Then
                            gRec.SetOpponent(mTeam(1).SchoolName)
                            gRec.OpponentID = mTeam(1).TeamID
                        Else
                            gRec.SetOpponent(mTeam(0).SchoolName)
                            gRec.OpponentID = mTeam(0).TeamID
                        End If
                        gRec.HomeID = mTeam(0).TeamID
                        gRec.VisitorID = mTeam(1).TeamID
                        ' Minutes are whole minutes rounded down, with any playing time of 60
                        ' seconds or less counting as 1. For example, 125 seconds gives 2, 60
                        ' seconds gives 1 and 0 seconds gives 0.
                        If mStats(i, j).SecondsPlayed > 60 Then
                            gRec.Minutes = Int(mStats(i, j).SecondsPlayed / 60)
                        ElseIf mStats(i, j).SecondsPlayed > 0 Then
                            gRec.Minutes = 1
                        Else
                            gRec.Minutes = 0
                        End If
                        gRec.FGA = mStats(i, j).FGA
                        gRec.FGM = mStats(i, j).FGM
                        gRec.FTA = mStats(i, j).FTA
                        gRec.FTM = mStats(i, j).FTM
                        gRec.FG3PA = mStats(i, j).FGA3
                        gRec.FG3PM = mStats(i, j).FGM3
                        gRec.Points = mStats(i, j).Points
                        gRec.ORebs = mStats(i, j).ORebs
                        gRec.DRebs = mStats(i, j).DRebs
                        gRec.Assists = mStats(i, j).Assists
                        gRec.Steals = mStats(i, j).Steals
                        gRec.Blocks = mStats(i, j).Blocks
                        gRec.Turnovers = mStats(i, j).Turnovers
                        gRec.Fouls = mStats(i, j).Fouls
                        ' PlusMinus takes the OnFloor figure from the game stats.
                        gRec.PlusMinus = mStats(i, j).OnFloor
                        gRec.Position = mPlayers(i, j).Position
                        ' Starter and Rookie are only ever set to True here. Otherwise they keep
                        ' whatever a new clsGameStat starts with.
                        If mStats(i, j).GamesStarted = 1 Then gRec.Starter = True
                        If mPlayers(i, j).Experience = 0 Then gRec.Rookie = True
                        gRec.StartingPosition = mStats(i, j).StartingPosition
                        PlayerList(mPlayers(i, j).PlayerID).clsGameStatsList.Add(gRec)

                    Next j
                Next i

                ' Injury rolls happen only in this block, after the game-stat records, for every
                ' roster player on both teams.
                For i = 0 To 1                                  'home/away
                    For j = 1 To mTeam(i).NumPlayers            'player
                        ' A player whose endurance rating has reached 0 with an InjuryID below 51
                        ' goes to AssignInjury directly. Anyone else can only get the post-game
                        ' roll.
                        If mPlayers(i, j).Rating_Endurance = 0 And mPlayers(i, j).InjuryID < 51 Then
                            'roll injury
                            AssignInjury(i, j)
                        Else
                            If PlayerList(mPlayers(i, j).PlayerID).TimeInjured = 0 Then  '//WORKAROUND: Prevents the player for getting injured two times.
                                ' PostGameInjury decides whether an injury happens, and
                                ' AssignPostGameInjury applies it. A player already carrying
                                ' TimeInjured never reaches either call.
                                If PostGameInjury(i, j) Then    '//Roll for a post-game injury.
                                    AssignPostGameInjury(i, j)
                                End If
                            End If
                        End If
                    Next j
                Next i

                'TEAM RECORDS
                CheckForRecords()

                'COACH RECORD
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    ' Coach records use the coach returned by GetCoachID(1) for each team. One
                    ' coach gets a win and the other a loss, with a tie crediting team index 1.
                    CoachList(TeamList(mTeam(0).TeamID).GetCoachID(1)).CoachWins = CoachList(TeamList(mTeam(0).TeamID).GetCoachID(1)).CoachWins + 1
                    CoachList(TeamList(mTeam(1).TeamID).GetCoachID(1)).CoachLosses = CoachList(TeamList(mTeam(1).TeamID).GetCoachID(1)).CoachLosses + 1
                Else
                    CoachList(TeamList(mTeam(1).TeamID).GetCoachID(1)).CoachWins = CoachList(TeamList(mTeam(1).TeamID).GetCoachID(1)).CoachWins + 1
                    CoachList(TeamList(mTeam(0).TeamID).GetCoachID(1)).CoachLosses = CoachList(TeamList(mTeam(0).TeamID).GetCoachID(1)).CoachLosses + 1
                End If

                ' Team stat totals are updated last inside the records block, after player
                ' records, injuries and coach records.
                UpdateTeamStats()
            End If
            'REGULAR SEASON
            If GameType = 1 Or GameType = 4 Then

                ' The player of the game count goes to the winning side's best player from
                ' PlayerOfGameID. Each competition branch below increments it the same way.
                PlayerList(mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))).PlayerID).PlayerOfGame = PlayerList(mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))).PlayerID).PlayerOfGame + 1
                Dim myear As Integer = ModGlobals.League.SeasonID
                ' Player intangibles are updated before the season totals, and only for GameType 1
                ' and 4.
                UpdatePlayerIntangibles()
                For i = 0 To 1
                    For j = 1 To mTeam(i).NumPlayers
                        ' For GameType 1 and 4, the game's numbers are added into each player's
                        ' CurrentStatsList entry, so each call must happen only once per game,
                        ' which the EndGameCalled guard ensures.
                        With CurrentStatsList(mPlayers(i, j).PlayerID)
                            'Player
                            iDoubleFigures = 0
                            ' GamesPlayedIn is set to 1 only for players with playing time. The
                            ' same minutes rule as the game record applies, and WeekG and MonthG
                            ' count games played in this branch only.
                            If mStats(i, j).SecondsPlayed > 0 Then
                                mStats(i, j).GamesPlayedIn = 1
                                If mStats(i, j).SecondsPlayed > 60 Then
                                    .Minutes = .Minutes + Int(mStats(i, j).SecondsPlayed / 60)
                                Else
                                    .Minutes = .Minutes + 1
                                End If
                                PlayerList(mPlayers(i, j).PlayerID).WeekG = PlayerList(mPlayers(i, j).PlayerID).WeekG + 1
                                PlayerList(mPlayers(i, j).PlayerID).MonthG = PlayerList(mPlayers(i, j).PlayerID).MonthG + 1
                            End If
                            ' G grows by GamesPlayedIn, so a player without minutes adds whatever
                            ' value GamesPlayedIn already held. Starts add GamesStarted from the
                            ' game stats.
                            .G = .G + mStats(i, j).GamesPlayedIn
                            .GS = .GS + mStats(i, j).GamesStarted
                            .FGA = .FGA + mStats(i, j).FGA
                            .FGM = .FGM + mStats(i, j).FGM
                            ' Shooting percentages are recomputed from the running totals, not
                            ' from this game alone, and set to 0 while there are no attempts. For
                            ' example, 45 makes on 100 attempts give 0.45.
                            If .FGA > 0 Then
                                .FGPct = .FGM / .FGA
                            Else
                                .FGPct = 0
                            End If
                            .FTA = .FTA + mStats(i, j).FTA
                            .FTM = .FTM + mStats(i, j).FTM
                            If .FTA > 0 Then
                                .FTPct = .FTM / .FTA
                            Else
                                .FTPct = 0
                            End If
                            .FG3PA = .FG3PA + mStats(i, j).FGA3
                            .FG3PM = .FG3PM + mStats(i, j).FGM3
                            If .FG3PA > 0 Then
                                .FG3PPct = .FG3PM / .FG3PA
                            Else
                                .FG3PPct = 0
                            End If
                            .Points = .Points + mStats(i, j).Points
                            .Assists = .Assists + mStats(i, j).Assists
                            .ORebs = .ORebs + mStats(i, j).ORebs
                            .DRebs = .DRebs + mStats(i, j).DRebs
                            .Steals = .Steals + mStats(i, j).Steals
                            .Blocks = .Blocks + mStats(i, j).Blocks
                            .Turnovers = .Turnovers + mStats(i, j).Turnovers
                            .Fouls = .Fouls + mStats(i, j).Fouls
                            ' Per-game averages are recomputed only once G is above 0, so a player
                            ' who has never appeared keeps his previous averages instead of
                            ' dividing by zero.
                            If .G > 0 Then
                                .MPG = .Minutes / .G
                                .PPG = .Points / .G
                                .APG = .Assists / .G
                                .ORPG = .ORebs / .G
                                .dRPG = .DRebs / .G
                                .RPG = (.ORebs + .DRebs) / .G
                                .SPG = .Steals / .G
                                .BPG = .Blocks / .G
                                .TOPG = .Turnovers / .G
                            End If
                            ' A disqualification is counted only when the game's fouls are exactly
                            ' 5.
                            If mStats(i, j).Fouls = 5 Then .DQ = .DQ + 1

                            'DOUBLE/TRIPLE DOUBLE
                            If mStats(i, j).Points >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).ORebs + mStats(i, j).DRebs >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Assists >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Steals >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Blocks >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            ' iDoubleFigures counts the categories with 10 or more among points, rebounds,
                            ' assists, steals and blocks. Two makes a double-double. Three or more
                            ' makes a triple-double and also counts as a double-double. Both the
                            ' per-competition entry and the career PlayerList entry are updated.
                            ' Example: 12 points, 11 rebounds and 4 assists give iDoubleFigures = 2.
                            If iDoubleFigures = 2 Then
                                .DoubleDoubles = .DoubleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles = PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles + 1
                            ElseIf iDoubleFigures >= 3 Then
                                .DoubleDoubles = .DoubleDoubles + 1
                                .TripleDoubles = .TripleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles = PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).TripleDoubles = PlayerList(mPlayers(i, j).PlayerID).TripleDoubles + 1
                            End If

                            'SHOT LOCATION
                            For x = 1 To 16
                                ' Adds the shot-location attempts and makes for the 16 zones into
                                ' the running totals through the getter and setter pairs.
                                .SetFGLocA(.GetFGLocA(x) + mStats(i, j).FGLocA(x), x)
                                .SetFGLocM(.GetFGLocM(x) + mStats(i, j).FGLocM(x), x)
                            Next x

                            ' The remaining counters, including the defensive figures, are plain
                            ' running sums of the game values.
                            .Touches = .Touches + mStats(i, j).Touches
                            .OnFloor = .OnFloor + mStats(i, j).OnFloor
                            .OffFloor = .OffFloor + mStats(i, j).OffFloor
                            .DrivesFaced = .DrivesFaced + mStats(i, j).DrivesFaced
                            .DrivesStopped = .DrivesStopped + mStats(i, j).DrivesStopped
                            .ShotsFaced = .ShotsFaced + mStats(i, j).ShotsFaced
                            .PointsAllowed = .PointsAllowed + mStats(i, j).PointsAllowed
                            .TOForced = .TOForced + mStats(i, j).TOForced
                            .Charges = .Charges + mStats(i, j).Charges
                            .Techs = .Techs + mStats(i, j).Techs

                            ' WeekScore and MonthScore add the same weighted formula used to pick
                            ' the player of the game: points×2 + assists + rebounds + steals×2 +
                            ' blocks×2.
                            PlayerList(mPlayers(i, j).PlayerID).WeekScore = PlayerList(mPlayers(i, j).PlayerID).WeekScore + (mStats(i, j).Points * 2) + (mStats(i, j).Assists) + (mStats(i, j).ORebs) + (mStats(i, j).DRebs) + (mStats(i, j).Steals * 2) + (mStats(i, j).Blocks * 2)
                            PlayerList(mPlayers(i, j).PlayerID).MonthScore = PlayerList(mPlayers(i, j).PlayerID).MonthScore + (mStats(i, j).Points * 2) + (mStats(i, j).Assists) + (mStats(i, j).ORebs) + (mStats(i, j).DRebs) + (mStats(i, j).Steals * 2) + (mStats(i, j).Blocks * 2)
                        End With
                    Next j
                Next i

                ' Regular-season results update overall wins and losses, the home and away splits,
                ' and the head-to-head table keyed by the opponent's TeamID.
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList(mTeam(0).TeamID).Wins = TeamList(mTeam(0).TeamID).Wins + 1
                    TeamList(mTeam(1).TeamID).Losses = TeamList(mTeam(1).TeamID).Losses + 1
                    ' Home and away splits are kept only in this branch. The tournament branches
                    ' update overall and head-to-head records only.
                    TeamList(mTeam(0).TeamID).HomeWins = TeamList(mTeam(0).TeamID).HomeWins + 1
                    TeamList(mTeam(1).TeamID).AwayLosses = TeamList(mTeam(1).TeamID).AwayLosses + 1
                    ' SetvsTeamW takes the new count first and the opponent's TeamID second. The
                    ' current count is read with GetvsTeamW and incremented by 1.
                    TeamList(mTeam(0).TeamID).SetvsTeamW(TeamList(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                    TeamList(mTeam(1).TeamID).SetvsTeamL(TeamList(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID) + 1, mTeam(0).TeamID)

                Else
                    TeamList(mTeam(1).TeamID).Wins = TeamList(mTeam(1).TeamID).Wins + 1
                    TeamList(mTeam(0).TeamID).Losses = TeamList(mTeam(0).TeamID).Losses + 1
                    TeamList(mTeam(1).TeamID).AwayWins = TeamList(mTeam(1).TeamID).AwayWins + 1
                    TeamList(mTeam(0).TeamID).HomeLosses = TeamList(mTeam(0).TeamID).HomeLosses + 1
                    TeamList(mTeam(1).TeamID).SetvsTeamW(TeamList(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                    TeamList(mTeam(0).TeamID).SetvsTeamL(TeamList(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                End If
                ' WinPct is stored as wins per thousand, rounded. For example, 7 wins and 3 losses
                ' give Round(0.7 × 1000) = 700. The divisor is at least 1 because a win or loss
                ' was just added to each team.
                TeamList(mTeam(0).TeamID).WinPct = Math.Round((TeamList(mTeam(0).TeamID).Wins / (TeamList(mTeam(0).TeamID).Wins + TeamList(mTeam(0).TeamID).Losses)) * 1000)
                TeamList(mTeam(1).TeamID).WinPct = Math.Round((TeamList(mTeam(1).TeamID).Wins / (TeamList(mTeam(1).TeamID).Wins + TeamList(mTeam(1).TeamID).Losses)) * 1000)

                'CONFERENCE RECORD
                If TeamList(mTeam(0).TeamID).ConferenceID = TeamList(mTeam(1).TeamID).ConferenceID And ((ModGlobals.League.GameDate > 239) And (ModGlobals.League.GameDate < 309) And Not ConferenceList(TeamList(mTeam(0).TeamID).ConferenceID).GetConfAbbrev = "Ind") Then
                    ' Conference wins and losses count only when both teams share a ConferenceID,
                    ' GameDate lies from 240 through 308, and the conference abbreviation is not
                    ' "Ind". A tie again credits team index 1.
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        TeamList(mTeam(0).TeamID).ConfWins = TeamList(mTeam(0).TeamID).ConfWins + 1
                        TeamList(mTeam(1).TeamID).ConfLosses = TeamList(mTeam(1).TeamID).ConfLosses + 1
                    Else
                        TeamList(mTeam(1).TeamID).ConfWins = TeamList(mTeam(1).TeamID).ConfWins + 1
                        TeamList(mTeam(0).TeamID).ConfLosses = TeamList(mTeam(0).TeamID).ConfLosses + 1
                    End If
                End If

                ' Tournament results are reported only when the schedule's TournamentNumber and
                ' the current GameDate both match one of the listed pairs. Any other combination
                ' reports nothing.
                If Tournament Then
                    If Tourney = 1 And ModGlobals.League.GameDate = 203 Then 'game 1
                        ' UpdateDB always receives the winner first, then the loser, the
                        ' tournament game number, and the winner's and loser's scores. The home
                        ' and visitor IDs here come from HomeID and VisitorID.
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 1, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 1, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 2 And ModGlobals.League.GameDate = 204 Then 'game 2
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 2, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 2, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 3 And ModGlobals.League.GameDate = 204 Then 'game 3
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 3, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 3, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 4 And ModGlobals.League.GameDate = 207 Then 'game 4
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 4, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 4, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 5 And ModGlobals.League.GameDate = 211 Then 'game 5
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 5, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 5, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 6 And ModGlobals.League.GameDate = 225 Then 'game 6
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 6, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 6, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 7 And ModGlobals.League.GameDate = 232 Then 'game 7
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 7, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 7, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 8 And ModGlobals.League.GameDate = 239 Then 'game 8
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 8, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 8, mWorking.ScoreAway, mWorking.ScoreHome)


                    ElseIf Tourney = 9 And ModGlobals.League.GameDate = 204 Then 'game 9
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 9, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 9, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 10 And ModGlobals.League.GameDate = 207 Then 'game 10
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 10, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 10, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 11 And ModGlobals.League.GameDate = 211 Then 'game 11 
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 11, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 11, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 12 And ModGlobals.League.GameDate = 225 Then 'game 12
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 12, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 12, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 13 And ModGlobals.League.GameDate = 232 Then 'game 13
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 13, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 13, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 14 And ModGlobals.League.GameDate = 239 Then 'game 14
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 14, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 14, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 15 And ModGlobals.League.GameDate = 207 Then 'game 15
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 15, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 15, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 16 And ModGlobals.League.GameDate = 211 Then 'game 16
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 16, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 16, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 17 And ModGlobals.League.GameDate = 225 Then 'game 17
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 17, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 17, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 18 And ModGlobals.League.GameDate = 232 Then 'game 18
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 18, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 18, mWorking.ScoreAway, mWorking.ScoreHome)
                    ElseIf Tourney = 19 And ModGlobals.League.GameDate = 239 Then 'game 19
                        If mWorking.ScoreHome > mWorking.ScoreAway Then UpdateDB(iTeam, iVisitor, 19, mWorking.ScoreHome, mWorking.ScoreAway) Else UpdateDB(iVisitor, iTeam, 19, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                End If

                'CUP and TOURNEY
            ElseIf GameType = 2 Or GameType = 5 Then
                ' GameType 2 and 5 add the game into TourneyStatsList instead of the season lines,
                ' with the same player of the game increment.
                PlayerList(mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))).PlayerID).PlayerOfGame = PlayerList(mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))).PlayerID).PlayerOfGame + 1
                Dim myear As Integer = ModGlobals.League.SeasonID
                For i = 0 To 1
                    For j = 1 To mTeam(i).NumPlayers
                        ' Each tournament branch writes into the same TourneyStatsList entry and
                        ' stamps its own TournamentID on every write: 1 here, 2, 3 and 4 in the
                        ' branches below. A player's entry ends up tagged with the last
                        ' competition written.
                        With TourneyStatsList(mPlayers(i, j).PlayerID)
                            'Player
                            .TournamentID = 1
                            iDoubleFigures = 0
                            ' The minutes, games, shooting, per-game, disqualification and
                            ' double-double rules match the regular-season branch. The branch does
                            ' not touch WeekG, MonthG, WeekScore or MonthScore.
                            If mStats(i, j).SecondsPlayed > 0 Then
                                mStats(i, j).GamesPlayedIn = 1
                                If mStats(i, j).SecondsPlayed > 60 Then
                                    .Minutes = .Minutes + Int(mStats(i, j).SecondsPlayed / 60)
                                Else
                                    .Minutes = .Minutes + 1
                                End If
                            End If
                            .G = .G + mStats(i, j).GamesPlayedIn
                            .GS = .GS + mStats(i, j).GamesStarted
                            .FGA = .FGA + mStats(i, j).FGA
                            .FGM = .FGM + mStats(i, j).FGM
                            If .FGA > 0 Then
                                .FGPct = .FGM / .FGA
                            Else
                                .FGPct = 0
                            End If
                            .FTA = .FTA + mStats(i, j).FTA
                            .FTM = .FTM + mStats(i, j).FTM
                            If .FTA > 0 Then
                                .FTPct = .FTM / .FTA
                            Else
                                .FTPct = 0
                            End If
                            .FG3PA = .FG3PA + mStats(i, j).FGA3
                            .FG3PM = .FG3PM + mStats(i, j).FGM3
                            If .FG3PA > 0 Then
                                .FG3PPct = .FG3PM / .FG3PA
                            Else
                                .FG3PPct = 0
                            End If
                            .Points = .Points + mStats(i, j).Points
                            .Assists = .Assists + mStats(i, j).Assists
                            .ORebs = .ORebs + mStats(i, j).ORebs
                            .DRebs = .DRebs + mStats(i, j).DRebs
                            .Steals = .Steals + mStats(i, j).Steals
                            .Blocks = .Blocks + mStats(i, j).Blocks
                            .Turnovers = .Turnovers + mStats(i, j).Turnovers
                            .Fouls = .Fouls + mStats(i, j).Fouls
                            If .G > 0 Then
                                .MPG = .Minutes / .G
                                .PPG = .Points / .G
                                .APG = .Assists / .G
                                .ORPG = .ORebs / .G
                                .dRPG = .DRebs / .G
                                .RPG = (.ORebs + .DRebs) / .G
                                .SPG = .Steals / .G
                                .BPG = .Blocks / .G
                                .TOPG = .Turnovers / .G
                            End If
                            If mStats(i, j).Fouls = 5 Then .DQ = .DQ + 1

                            'DOUBLE/TRIPLE DOUBLE
                            If mStats(i, j).Points >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).ORebs + mStats(i, j).DRebs >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Assists >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Steals >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Blocks >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            ' Double- and triple-doubles in tournament play still raise the career
                            ' counts in PlayerList as well as the tournament entry.
                            If iDoubleFigures = 2 Then
                                .DoubleDoubles = .DoubleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles = PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles + 1
                            ElseIf iDoubleFigures >= 3 Then
                                .DoubleDoubles = .DoubleDoubles + 1
                                .TripleDoubles = .TripleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles = PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).TripleDoubles = PlayerList(mPlayers(i, j).PlayerID).TripleDoubles + 1
                            End If

                            'SHOT LOCATION
                            For x = 1 To 16
                                .SetFGLocA(.GetFGLocA(x) + mStats(i, j).FGLocA(x), x)
                                .SetFGLocM(.GetFGLocM(x) + mStats(i, j).FGLocM(x), x)
                            Next x

                            .Touches = .Touches + mStats(i, j).Touches
                            .OnFloor = .OnFloor + mStats(i, j).OnFloor
                            .OffFloor = .OffFloor + mStats(i, j).OffFloor
                            .DrivesFaced = .DrivesFaced + mStats(i, j).DrivesFaced
                            .DrivesStopped = .DrivesStopped + mStats(i, j).DrivesStopped
                            .ShotsFaced = .ShotsFaced + mStats(i, j).ShotsFaced
                            .PointsAllowed = .PointsAllowed + mStats(i, j).PointsAllowed
                            .TOForced = .TOForced + mStats(i, j).TOForced
                            .Charges = .Charges + mStats(i, j).Charges
                            .Techs = .Techs + mStats(i, j).Techs
                        End With
                    Next j
                Next i

                ' Tournament wins and losses go into the same overall and head-to-head totals as
                ' the regular season, so WinPct covers both.
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList(mTeam(0).TeamID).Wins = TeamList(mTeam(0).TeamID).Wins + 1
                    TeamList(mTeam(1).TeamID).Losses = TeamList(mTeam(1).TeamID).Losses + 1
                    TeamList(mTeam(0).TeamID).SetvsTeamW(TeamList(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                    TeamList(mTeam(1).TeamID).SetvsTeamL(TeamList(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID) + 1, mTeam(0).TeamID)

                Else
                    TeamList(mTeam(1).TeamID).Wins = TeamList(mTeam(1).TeamID).Wins + 1
                    TeamList(mTeam(0).TeamID).Losses = TeamList(mTeam(0).TeamID).Losses + 1
                    TeamList(mTeam(1).TeamID).SetvsTeamW(TeamList(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                    TeamList(mTeam(0).TeamID).SetvsTeamL(TeamList(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                End If
                TeamList(mTeam(0).TeamID).WinPct = Math.Round((TeamList(mTeam(0).TeamID).Wins / (TeamList(mTeam(0).TeamID).Wins + TeamList(mTeam(0).TeamID).Losses)) * 1000)
                TeamList(mTeam(1).TeamID).WinPct = Math.Round((TeamList(mTeam(1).TeamID).Wins / (TeamList(mTeam(1).TeamID).Wins + TeamList(mTeam(1).TeamID).Losses)) * 1000)

                ' GameDate 338 marks this competition's deciding game. The winner's team and its
                ' coach from GetCoachID(1) gain a championship, and UpdateDB gets code 90.
                If ModGlobals.League.GameDate = 338 Then
                    'league championship
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        TeamList(iTeam).TeamChampionships += 1
                        CoachList(TeamList(iTeam).GetCoachID(1)).Championships += 1
                        ' UpdateDB is called with HomeID first when the home side wins and with
                        ' VisitorID first otherwise, matching the tournament calls above.
                        UpdateDB(iTeam, iVisitor, 90, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        TeamList(iVisitor).TeamChampionships = TeamList(iVisitor).TeamChampionships + 1
                        CoachList(TeamList(iVisitor).GetCoachID(1)).Championships += 1
                        UpdateDB(iVisitor, iTeam, 90, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                End If

                'JR NIT
            ElseIf GameType = 31 Or GameType = 61 Then
                ' GameType 31 and 61 use the same accumulation with TournamentID 2.
                PlayerList(mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))).PlayerID).PlayerOfGame = PlayerList(mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))).PlayerID).PlayerOfGame + 1
                Dim myear As Integer = ModGlobals.League.SeasonID
                For i = 0 To 1
                    For j = 1 To mTeam(i).NumPlayers
                        With TourneyStatsList(mPlayers(i, j).PlayerID)
                            'Player
                            .TournamentID = 2 'MATCH With CONST STATS
                            iDoubleFigures = 0
                            If mStats(i, j).SecondsPlayed > 0 Then
                                mStats(i, j).GamesPlayedIn = 1
                                If mStats(i, j).SecondsPlayed > 60 Then
                                    .Minutes = .Minutes + Int(mStats(i, j).SecondsPlayed / 60)
                                Else
                                    .Minutes = .Minutes + 1
                                End If
                            End If
                            .G = .G + mStats(i, j).GamesPlayedIn
                            .GS = .GS + mStats(i, j).GamesStarted
                            .FGA = .FGA + mStats(i, j).FGA
                            .FGM = .FGM + mStats(i, j).FGM
                            If .FGA > 0 Then
                                .FGPct = .FGM / .FGA
                            Else
                                .FGPct = 0
                            End If
                            .FTA = .FTA + mStats(i, j).FTA
                            .FTM = .FTM + mStats(i, j).FTM
                            If .FTA > 0 Then
                                .FTPct = .FTM / .FTA
                            Else
                                .FTPct = 0
                            End If
                            .FG3PA = .FG3PA + mStats(i, j).FGA3
                            .FG3PM = .FG3PM + mStats(i, j).FGM3
                            If .FG3PA > 0 Then
                                .FG3PPct = .FG3PM / .FG3PA
                            Else
                                .FG3PPct = 0
                            End If
                            .Points = .Points + mStats(i, j).Points
                            .Assists = .Assists + mStats(i, j).Assists
                            .ORebs = .ORebs + mStats(i, j).ORebs
                            .DRebs = .DRebs + mStats(i, j).DRebs
                            .Steals = .Steals + mStats(i, j).Steals
                            .Blocks = .Blocks + mStats(i, j).Blocks
                            .Turnovers = .Turnovers + mStats(i, j).Turnovers
                            .Fouls = .Fouls + mStats(i, j).Fouls
                            If .G > 0 Then
                                .MPG = .Minutes / .G
                                .PPG = .Points / .G
                                .APG = .Assists / .G
                                .ORPG = .ORebs / .G
                                .dRPG = .DRebs / .G
                                .RPG = (.ORebs + .DRebs) / .G
                                .SPG = .Steals / .G
                                .BPG = .Blocks / .G
                                .TOPG = .Turnovers / .G
                            End If
                            If mStats(i, j).Fouls = 5 Then .DQ = .DQ + 1

                            'DOUBLE/TRIPLE DOUBLE
                            If mStats(i, j).Points >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).ORebs + mStats(i, j).DRebs >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Assists >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Steals >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Blocks >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If iDoubleFigures = 2 Then
                                .DoubleDoubles = .DoubleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles = PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles + 1
                            ElseIf iDoubleFigures >= 3 Then
                                .DoubleDoubles = .DoubleDoubles + 1
                                .TripleDoubles = .TripleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles = PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).TripleDoubles = PlayerList(mPlayers(i, j).PlayerID).TripleDoubles + 1
                            End If

                            'SHOT LOCATION
                            For x = 1 To 16

                                .SetFGLocA(.GetFGLocA(x) + mStats(i, j).FGLocA(x), x)
                                .SetFGLocM(.GetFGLocM(x) + mStats(i, j).FGLocM(x), x)
                            Next x

                            .Touches = .Touches + mStats(i, j).Touches
                            .OnFloor = .OnFloor + mStats(i, j).OnFloor
                            .OffFloor = .OffFloor + mStats(i, j).OffFloor
                            .DrivesFaced = .DrivesFaced + mStats(i, j).DrivesFaced
                            .DrivesStopped = .DrivesStopped + mStats(i, j).DrivesStopped
                            .ShotsFaced = .ShotsFaced + mStats(i, j).ShotsFaced
                            .PointsAllowed = .PointsAllowed + mStats(i, j).PointsAllowed
                            .TOForced = .TOForced + mStats(i, j).TOForced
                            .Charges = .Charges + mStats(i, j).Charges
                            .Techs = .Techs + mStats(i, j).Techs
                        End With
                    Next j
                Next i

                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList(mTeam(0).TeamID).Wins = TeamList(mTeam(0).TeamID).Wins + 1
                    TeamList(mTeam(1).TeamID).Losses = TeamList(mTeam(1).TeamID).Losses + 1
                    TeamList(mTeam(0).TeamID).SetvsTeamW(TeamList(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                    TeamList(mTeam(1).TeamID).SetvsTeamL(TeamList(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID) + 1, mTeam(0).TeamID)

                Else
                    TeamList(mTeam(1).TeamID).Wins = TeamList(mTeam(1).TeamID).Wins + 1
                    TeamList(mTeam(0).TeamID).Losses = TeamList(mTeam(0).TeamID).Losses + 1
                    TeamList(mTeam(1).TeamID).SetvsTeamW(TeamList(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                    TeamList(mTeam(0).TeamID).SetvsTeamL(TeamList(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                End If
                TeamList(mTeam(0).TeamID).WinPct = Math.Round((TeamList(mTeam(0).TeamID).Wins / (TeamList(mTeam(0).TeamID).Wins + TeamList(mTeam(0).TeamID).Losses)) * 1000)
                TeamList(mTeam(1).TeamID).WinPct = Math.Round((TeamList(mTeam(1).TeamID).Wins / (TeamList(mTeam(1).TeamID).Wins + TeamList(mTeam(1).TeamID).Losses)) * 1000)

                ' This competition's title game is GameDate 334. The winner gains
                ' TeamSecondTournChamps and its coach SecondTournChamps, reported to UpdateDB as
                ' code 91.
                If ModGlobals.League.GameDate = 334 Then
                    'jr nit
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        TeamList(iTeam).TeamSecondTournChamps += 1
                        CoachList(TeamList(iTeam).GetCoachID(1)).SecondTournChamps += 1
                        UpdateDB(iTeam, iVisitor, 91, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        TeamList(iVisitor).TeamSecondTournChamps = TeamList(iVisitor).TeamSecondTournChamps + 1
                        CoachList(TeamList(iVisitor).GetCoachID(1)).SecondTournChamps += 1
                        UpdateDB(iVisitor, iTeam, 91, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                End If


                'WNIT
            ElseIf GameType = 32 Or GameType = 62 Then
                PlayerList(mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))).PlayerID).PlayerOfGame = PlayerList(mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))).PlayerID).PlayerOfGame + 1
                Dim myear As Integer = ModGlobals.League.SeasonID
                For i = 0 To 1
                    For j = 1 To mTeam(i).NumPlayers
                        ' GameType 32 and 62 use the same accumulation with TournamentID 3.
                        With TourneyStatsList(mPlayers(i, j).PlayerID)
                            'Player
                            .TournamentID = 3
                            iDoubleFigures = 0
                            If mStats(i, j).SecondsPlayed > 0 Then
                                mStats(i, j).GamesPlayedIn = 1
                                If mStats(i, j).SecondsPlayed > 60 Then
                                    .Minutes = .Minutes + Int(mStats(i, j).SecondsPlayed / 60)
                                Else
                                    .Minutes = .Minutes + 1
                                End If
                            End If
                            .G = .G + mStats(i, j).GamesPlayedIn
                            .GS = .GS + mStats(i, j).GamesStarted
                            .FGA = .FGA + mStats(i, j).FGA
                            .FGM = .FGM + mStats(i, j).FGM
                            If .FGA > 0 Then
                                .FGPct = .FGM / .FGA
                            Else
                                .FGPct = 0
                            End If
                            .FTA = .FTA + mStats(i, j).FTA
                            .FTM = .FTM + mStats(i, j).FTM
                            If .FTA > 0 Then
                                .FTPct = .FTM / .FTA
                            Else
                                .FTPct = 0
                            End If
                            .FG3PA = .FG3PA + mStats(i, j).FGA3
                            .FG3PM = .FG3PM + mStats(i, j).FGM3
                            If .FG3PA > 0 Then
                                .FG3PPct = .FG3PM / .FG3PA
                            Else
                                .FG3PPct = 0
                            End If
                            .Points = .Points + mStats(i, j).Points
                            .Assists = .Assists + mStats(i, j).Assists
                            .ORebs = .ORebs + mStats(i, j).ORebs
                            .DRebs = .DRebs + mStats(i, j).DRebs
                            .Steals = .Steals + mStats(i, j).Steals
                            .Blocks = .Blocks + mStats(i, j).Blocks
                            .Turnovers = .Turnovers + mStats(i, j).Turnovers
                            .Fouls = .Fouls + mStats(i, j).Fouls
                            If .G > 0 Then
                                .MPG = .Minutes / .G
                                .PPG = .Points / .G
                                .APG = .Assists / .G
                                .ORPG = .ORebs / .G
                                .dRPG = .DRebs / .G
                                .RPG = (.ORebs + .DRebs) / .G
                                .SPG = .Steals / .G
                                .BPG = .Blocks / .G
                                .TOPG = .Turnovers / .G
                            End If
                            If mStats(i, j).Fouls = 5 Then .DQ = .DQ + 1

                            'DOUBLE/TRIPLE DOUBLE
                            If mStats(i, j).Points >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).ORebs + mStats(i, j).DRebs >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Assists >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Steals >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Blocks >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If iDoubleFigures = 2 Then
                                .DoubleDoubles = .DoubleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles = PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles + 1
                            ElseIf iDoubleFigures >= 3 Then
                                .DoubleDoubles = .DoubleDoubles + 1
                                .TripleDoubles = .TripleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles = PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).TripleDoubles = PlayerList(mPlayers(i, j).PlayerID).TripleDoubles + 1
                            End If

                            'SHOT LOCATION
                            For x = 1 To 16
                                .SetFGLocA(.GetFGLocA(x) + mStats(i, j).FGLocA(x), x)
                                .SetFGLocM(.GetFGLocM(x) + mStats(i, j).FGLocM(x), x)
                            Next x

                            .Touches = .Touches + mStats(i, j).Touches
                            .OnFloor = .OnFloor + mStats(i, j).OnFloor
                            .OffFloor = .OffFloor + mStats(i, j).OffFloor
                            .DrivesFaced = .DrivesFaced + mStats(i, j).DrivesFaced
                            .DrivesStopped = .DrivesStopped + mStats(i, j).DrivesStopped
                            .ShotsFaced = .ShotsFaced + mStats(i, j).ShotsFaced
                            .PointsAllowed = .PointsAllowed + mStats(i, j).PointsAllowed
                            .TOForced = .TOForced + mStats(i, j).TOForced
                            .Charges = .Charges + mStats(i, j).Charges
                            .Techs = .Techs + mStats(i, j).Techs
                        End With
                    Next j
                Next i

                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList(mTeam(0).TeamID).Wins = TeamList(mTeam(0).TeamID).Wins + 1
                    TeamList(mTeam(1).TeamID).Losses = TeamList(mTeam(1).TeamID).Losses + 1
                    TeamList(mTeam(0).TeamID).SetvsTeamW(TeamList(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                    TeamList(mTeam(1).TeamID).SetvsTeamL(TeamList(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID) + 1, mTeam(0).TeamID)

                Else
                    TeamList(mTeam(1).TeamID).Wins = TeamList(mTeam(1).TeamID).Wins + 1
                    TeamList(mTeam(0).TeamID).Losses = TeamList(mTeam(0).TeamID).Losses + 1
                    TeamList(mTeam(1).TeamID).SetvsTeamW(TeamList(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                    TeamList(mTeam(0).TeamID).SetvsTeamL(TeamList(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                End If
                TeamList(mTeam(0).TeamID).WinPct = Math.Round((TeamList(mTeam(0).TeamID).Wins / (TeamList(mTeam(0).TeamID).Wins + TeamList(mTeam(0).TeamID).Losses)) * 1000)
                TeamList(mTeam(1).TeamID).WinPct = Math.Round((TeamList(mTeam(1).TeamID).Wins / (TeamList(mTeam(1).TeamID).Wins + TeamList(mTeam(1).TeamID).Losses)) * 1000)

                ' The title game is GameDate 333, crediting the third-tournament counters for the
                ' team and coach and reporting code 92.
                If ModGlobals.League.GameDate = 333 Then
                    'wnit
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        TeamList(iTeam).TeamThirdTournChamps += 1
                        CoachList(TeamList(iTeam).GetCoachID(1)).ThirdTournChamps += 1
                        UpdateDB(iTeam, iVisitor, 92, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        TeamList(iVisitor).TeamThirdTournChamps = TeamList(iVisitor).TeamThirdTournChamps + 1
                        CoachList(TeamList(iVisitor).GetCoachID(1)).ThirdTournChamps += 1
                        UpdateDB(iVisitor, iTeam, 92, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                End If
            ElseIf GameType = 33 Or GameType = 63 Then
                'cit
                PlayerList(mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))).PlayerID).PlayerOfGame = PlayerList(mPlayers(PlayerOfGameID(2), PlayerOfGameID(PlayerOfGameID(2))).PlayerID).PlayerOfGame + 1
                Dim myear As Integer = ModGlobals.League.SeasonID
                For i = 0 To 1
                    For j = 1 To mTeam(i).NumPlayers
                        ' GameType 33 and 63 use the same accumulation with TournamentID 4.
                        With TourneyStatsList(mPlayers(i, j).PlayerID)
                            'Player
                            .TournamentID = 4
                            iDoubleFigures = 0
                            If mStats(i, j).SecondsPlayed > 0 Then
                                mStats(i, j).GamesPlayedIn = 1
                                If mStats(i, j).SecondsPlayed > 60 Then
                                    .Minutes = .Minutes + Int(mStats(i, j).SecondsPlayed / 60)
                                Else
                                    .Minutes = .Minutes + 1
                                End If
                            End If
                            .G = .G + mStats(i, j).GamesPlayedIn
                            .GS = .GS + mStats(i, j).GamesStarted
                            .FGA = .FGA + mStats(i, j).FGA
                            .FGM = .FGM + mStats(i, j).FGM
                            If .FGA > 0 Then
                                .FGPct = .FGM / .FGA
                            Else
                                .FGPct = 0
                            End If
                            .FTA = .FTA + mStats(i, j).FTA
                            .FTM = .FTM + mStats(i, j).FTM
                            If .FTA > 0 Then
                                .FTPct = .FTM / .FTA
                            Else
                                .FTPct = 0
                            End If
                            .FG3PA = .FG3PA + mStats(i, j).FGA3
                            .FG3PM = .FG3PM + mStats(i, j).FGM3
                            If .FG3PA > 0 Then
                                .FG3PPct = .FG3PM / .FG3PA
                            Else
                                .FG3PPct = 0
                            End If
                            .Points = .Points + mStats(i, j).Points
                            .Assists = .Assists + mStats(i, j).Assists
                            .ORebs = .ORebs + mStats(i, j).ORebs
                            .DRebs = .DRebs + mStats(i, j).DRebs
                            .Steals = .Steals + mStats(i, j).Steals
                            .Blocks = .Blocks + mStats(i, j).Blocks
                            .Turnovers = .Turnovers + mStats(i, j).Turnovers
                            .Fouls = .Fouls + mStats(i, j).Fouls
                            If .G > 0 Then
                                .MPG = .Minutes / .G
                                .PPG = .Points / .G
                                .APG = .Assists / .G
                                .ORPG = .ORebs / .G
                                .dRPG = .DRebs / .G
                                .RPG = (.ORebs + .DRebs) / .G
                                .SPG = .Steals / .G
                                .BPG = .Blocks / .G
                                .TOPG = .Turnovers / .G
                            End If

                            If mStats(i, j).Fouls = 5 Then .DQ = .DQ + 1

                            'DOUBLE/TRIPLE DOUBLE
                            If mStats(i, j).Points >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).ORebs + mStats(i, j).DRebs >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Assists >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Steals >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If mStats(i, j).Blocks >= 10 Then iDoubleFigures = iDoubleFigures + 1
                            If iDoubleFigures = 2 Then
                                .DoubleDoubles = .DoubleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles = PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles + 1
                            ElseIf iDoubleFigures >= 3 Then
                                .DoubleDoubles = .DoubleDoubles + 1
                                .TripleDoubles = .TripleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles = PlayerList(mPlayers(i, j).PlayerID).DoubleDoubles + 1
                                PlayerList(mPlayers(i, j).PlayerID).TripleDoubles = PlayerList(mPlayers(i, j).PlayerID).TripleDoubles + 1
                            End If

                            'SHOT LOCATION
                            For x = 1 To 16
                                .SetFGLocA(.GetFGLocA(x) + mStats(i, j).FGLocA(x), x)
                                .SetFGLocM(.GetFGLocM(x) + mStats(i, j).FGLocM(x), x)
                            Next x

                            .Touches = .Touches + mStats(i, j).Touches
                            .OnFloor = .OnFloor + mStats(i, j).OnFloor
                            .OffFloor = .OffFloor + mStats(i, j).OffFloor
                            .DrivesFaced = .DrivesFaced + mStats(i, j).DrivesFaced
                            .DrivesStopped = .DrivesStopped + mStats(i, j).DrivesStopped
                            .ShotsFaced = .ShotsFaced + mStats(i, j).ShotsFaced
                            .PointsAllowed = .PointsAllowed + mStats(i, j).PointsAllowed
                            .TOForced = .TOForced + mStats(i, j).TOForced
                            .Charges = .Charges + mStats(i, j).Charges
                            .Techs = .Techs + mStats(i, j).Techs
                        End With
                    Next j
                Next i

                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList(mTeam(0).TeamID).Wins = TeamList(mTeam(0).TeamID).Wins + 1
                    TeamList(mTeam(1).TeamID).Losses = TeamList(mTeam(1).TeamID).Losses + 1
                    TeamList(mTeam(0).TeamID).SetvsTeamW(TeamList(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                    TeamList(mTeam(1).TeamID).SetvsTeamL(TeamList(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID) + 1, mTeam(0).TeamID)

                Else
                    TeamList(mTeam(1).TeamID).Wins = TeamList(mTeam(1).TeamID).Wins + 1
                    TeamList(mTeam(0).TeamID).Losses = TeamList(mTeam(0).TeamID).Losses + 1
                    TeamList(mTeam(1).TeamID).SetvsTeamW(TeamList(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                    TeamList(mTeam(0).TeamID).SetvsTeamL(TeamList(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                End If
                TeamList(mTeam(0).TeamID).WinPct = Math.Round((TeamList(mTeam(0).TeamID).Wins / (TeamList(mTeam(0).TeamID).Wins + TeamList(mTeam(0).TeamID).Losses)) * 1000)
                TeamList(mTeam(1).TeamID).WinPct = Math.Round((TeamList(mTeam(1).TeamID).Wins / (TeamList(mTeam(1).TeamID).Wins + TeamList(mTeam(1).TeamID).Losses)) * 1000)

                ' The title check uses GameDate 334, crediting the fourth-tournament counters and
                ' reporting code 93.
                If ModGlobals.League.GameDate = 334 Then
                    'cit
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        TeamList(iTeam).TeamFourthTournChamps += 1
                        CoachList(TeamList(iTeam).GetCoachID(1)).FourthTournChamps += 1
                        UpdateDB(iTeam, iVisitor, 93, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        TeamList(iVisitor).TeamFourthTournChamps = TeamList(iVisitor).TeamFourthTournChamps + 1
                        CoachList(TeamList(iVisitor).GetCoachID(1)).FourthTournChamps += 1
                        UpdateDB(iVisitor, iTeam, 93, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                End If
            End If
            ' Set only after all updates so that a later call is ignored. A GameType outside the
            ' listed values still reaches this point after the records block without adding any
            ' season or tournament stats.
            mWorking.EndGameCalled = True
            ' The game story is built after every list has been updated, from the league date and
            ' the same GamePlayedID given to the game records.
            MakeGameStory(League.GameDate, GamePlayedID)
            g_iProgress = 1
        End If
    End Sub

End Class
