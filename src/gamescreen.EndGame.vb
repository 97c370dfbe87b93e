Imports System.Drawing.Graphics
Imports ElectricUI
Imports Steamworks
Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Wraps up a finished game: saves the log, picks player of the game and top performers, fills
    ''' the schedule entry and box scores, and updates injuries, records, coach, player and team
    ''' totals for the game type.
    ''' </summary>
    Private Sub EndGame()

        ' Loop counters i and j are shared by every loop in this method. The schedule search below
        ' also assigns i directly to end its loop early, so any loop added inside that search must
        ' use a counter of its own.
        Dim i As Integer
        Dim j As Integer
        ' OTeam and OPlayer identify the player of the game as a side (0 for home, 1 for visitor,
        ' matching how mTeam is used throughout) and a roster slot. They start at 0 as Integer
        ' locals and change only inside the two player-of-the-game scans.
        Dim OTeam As Integer
        Dim OPlayer As Integer
        ' iTeam selects the side: 0 for the home team and 1 for the visitor. Every win/loss split
        ' below relies on the same mapping when it compares ScoreHome against ScoreAway and
        ' credits mTeam(0) or mTeam(1).
        Dim iTeam As Integer
        ' MaxValue holds the best player-of-the-game value seen so far. The winning side is
        ' compared against it directly and the losing side against double it, so it must not be
        ' reset between the two scans.
        Dim MaxValue As Integer
        ' MaxPoints is reused as the running best for each later scan: first the top performers,
        ' then the schedule's category leaders. Each scan resets it to 0, so a player is picked
        ' only with a value above 0.
        Dim MaxPoints As Integer
        ' TourneyNum starts at 0 and is set only by the schedule search. The tournament result
        ' chain further down compares it against the numbers 1 to 14.
        Dim TourneyNum As Integer
        ' POP is a PlayerID, not a roster slot, so it serves directly as a PlayerList key and is
        ' stored as is in the schedule entry.
        Dim POP As Integer
        Dim CurVal As Integer
        ' DublDubs counts how many of five categories one player reached 10 in. Each stats branch
        ' resets it before counting for each player.
        Dim DublDubs As Integer
        ' tTopPlayer through tTopPlayer6 hold roster slots, not PlayerIDs. In the first pass,
        ' tTopPlayer, tTopPlayer3 and tTopPlayer4 are the home team's first, second and third
        ' performers, and tTopPlayer2, tTopPlayer5 and tTopPlayer6 are the visitor's. The schedule
        ' search then reuses the same six names for each side's points, assists and rebounds
        ' leaders.
        Dim tTopPlayer As Object
        Dim tTopPlayer2 As Object
        Dim tTopPlayer3 As Object
        ' tTopPlayer4 is an Integer while its five siblings are Object, but all six hold the same
        ' kind of roster slot and serve the same way as array indexes.
        Dim tTopPlayer4 As Integer
        Dim tTopPlayer5 As Object
        Dim tTopPlayer6 As Object
        ' The object created here is replaced with a new one for each player before it is filled,
        ' so each entry added to a player's game list is a separate object.
        Dim xStat As New clsGameStat
        ' GameHomeID and GameVisitorID are copied from HomeID and VisitorID once, on entry. The
        ' tournament results and championship counts below use these two. The team totals, splits
        ' and coach records use mTeam(0).TeamID and mTeam(1).TeamID instead.
        Dim GameHomeID As Integer = HomeID
        Dim GameVisitorID As Integer = VisitorID


        ' Everything below runs only while EndGameCalled is False. The flag is set only near the
        ' end, after a game type from 1 to 99 has finished all its steps. Type 100 and any type
        ' below 1 or above 99 leave early without setting it, so calling again repeats that work.
        If mWorking.EndGameCalled = False Then

            ' UpdateLineupStats is called before the game type is checked. It therefore runs for
            ' every type, including 100 and values outside 1 to 99, and again on any repeat call
            ' made while the flag is still False.
            UpdateLineupStats()


            ' Types 1 to 99 are played games and continue. Type 100 only updates the tournament
            ' and team stats and returns. Any other value returns at once, before the dead-ball
            ' flag and any stats are touched.
            If GamePlayType > 0 And GamePlayType < 100 Then

                ' When MakeGameLogs is off, no file is written and the gamelogs folder is not
                ' created.
                If League.MakeGameLogs = True Then
                    ' The log name is the converted date, then the visitor's abbreviation
                    ' (mTeam(1)), then the home abbreviation (mTeam(0)). A second game between the
                    ' same pair on the same date writes to the same name.
                    Dim GameLogName As String = ConvertLogDate(League.GameDate) & "_" & mTeam(1).TeamAbbrev & "_" & mTeam(0).TeamAbbrev & ".html"
                    ' The gamelogs folder sits under the save's own folder and is created on first
                    ' use. Without it, FileOpen would fail.
                    If System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\" & "saves\" & League.GetSaveName & "\gamelogs") = False Then
                        ' CreateDirectory also creates any missing parent folders on the path, so
                        ' the save folder itself does not need to exist beforehand for this call
                        ' to succeed.
                        System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\app\disk\" & "saves\" & League.GetSaveName & "\gamelogs")
                    End If
                    ' File number 5 is opened for Output, which replaces any existing file of that
                    ' name. The play-by-play text is written between the body tags as is, so it
                    ' must already be HTML.
                    FileOpen(5, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\gamelogs\" & GameLogName, OpenMode.Output)
                    ' The folder path is built again here from the same parts, so a change to the
                    ' folder layout has to be made in three places: the Exists check,
                    ' CreateDirectory and this FileOpen. FileOpen raises an error if file number 5
                    ' is already open at this point.
                    PrintLine(5, "<html>")
                    PrintLine(5, "<body>")
                    ' sGamePBP is written in one call, and PrintLine adds a line end after it.
                    PrintLine(5, sGamePBP)
                    PrintLine(5, "</body>")
                    PrintLine(5, "</html>")
                    ' FileClose releases file number 5 so that the next game's log can open it
                    ' again.
                    FileClose(5)
                End If
                ' Gives the UI a chance to update after the log file is written.
                PSDoevents()

            ElseIf GamePlayType = 100 Then
                ' Type 100 skips the log, awards and box scores entirely.
                UpdateTournament()
                ' AddTMStats runs after UpdateTournament. Returning here skips the dead-ball flag,
                ' the roster copy-back and all the awards and totals below, and EndGameCalled
                ' stays False.
                AddTMStats()
                Exit Sub
            Else
                ' This return comes before the roster copy-back, so mPlayers and mStats are left
                ' exactly as they were during play.
                Exit Sub
            End If

            ' Marking a dead ball stops any further play from starting once the final stats are
            ' being gathered.
            mWorking.IsDeadball = True

            ' The five players on the floor hold the latest ratings and stats, so they are copied
            ' back over their roster entries by PlayerID. Everything after this reads mPlayers and
            ' mStats only, so this copy must come first.
            For iTeam = 0 To 1
                ' Roster slots are scanned from 1 to NumPlayers and on-floor slots from 1 to 5, so
                ' neither loop visits slot 0. Players are matched by PlayerID because a player's
                ' on-floor slot and roster slot are different numbers.
                For i = 1 To mTeam(iTeam).NumPlayers
                    For j = 1 To 5
                        If mPlayers(iTeam, i).PlayerID = mInGame(iTeam, j).PlayerID Then
                            ' The roster entry and its stats are both overwritten from the
                            ' on-floor pair, so the two stay in step for that player. Bench
                            ' players keep the entries they already had in mPlayers and mStats.
                            mPlayers(iTeam, i) = mInGame(iTeam, j)
                            mStats(iTeam, i) = mInGameStats(iTeam, j)
                        End If
                    Next j
                Next i
            Next iTeam

            ' Because MaxValue starts at 0 and the tests below use a strict >, a player whose
            ' value is 0 is never picked.
            MaxValue = 0
            ' The winning side is scanned first so that its best value becomes the bar the other
            ' side must double. Anything but a home lead is treated as a visitor win, here and in
            ' every later win/loss split.
            If mWorking.ScoreHome > mWorking.ScoreAway Then
                ' The home team won, so side 0 is scanned first as the winner.
                iTeam = 0
                For i = 1 To mTeam(iTeam).NumPlayers
                    CurVal = 0
                    ' This is the player of the game value: points x2 + offensive and defensive
                    ' rebounds + assists + steals x2 + blocks x2. For example, 20 pts, 8 reb, 3
                    ' ast, 2 stl and 1 blk give 40 + 8 + 3 + 4 + 2 = 57. The strict > means a tie
                    ' keeps the earlier roster slot.
                    CurVal = (mStats(iTeam, i).Points * 2) + mStats(iTeam, i).ORebs + mStats(iTeam, i).DRebs _
                    + mStats(iTeam, i).Assists + (mStats(iTeam, i).Steals * 2) + (mStats(iTeam, i).Blocks * 2)
                    If CurVal > MaxValue Then
                        ' OTeam, OPlayer and MaxValue are always written together, so after every
                        ' change all three describe the same player.
                        OTeam = iTeam
                        OPlayer = i
                        MaxValue = CurVal
                    End If
                Next i
                ' Side 1, the visitor, is scanned second as the losing side.
                iTeam = 1
                For i = 1 To mTeam(iTeam).NumPlayers
                    CurVal = 0
                    ' The loser's value uses the same weighting as the winner's. Only the
                    ' comparison below differs.
                    CurVal = (mStats(iTeam, i).Points * 2) + mStats(iTeam, i).ORebs + mStats(iTeam, i).DRebs _
                     + mStats(iTeam, i).Assists + (mStats(iTeam, i).Steals * 2) + (mStats(iTeam, i).Blocks * 2)
                    ' The losing team's player only takes player of the game by more than doubling
                    ' the winner's best value. If the winner's best is 57, the loser needs 115 or
                    ' more. A value exactly double keeps the winner's player.
                    If CurVal > (MaxValue * 2) Then
                        ' When a losing player takes the award, MaxValue becomes that player's own
                        ' value, so a later teammate must double it in turn. If the winner's best
                        ' is 57 and one loser reaches 120, the next loser needs more than 240.
                        OTeam = iTeam
                        OPlayer = i
                        MaxValue = CurVal
                    End If
                Next i
            Else
                ' This branch covers a visitor win and also an equal score. On a tie, the visitor
                ' is scanned as the winner and the home team has to double.
                iTeam = 1
                For i = 1 To mTeam(iTeam).NumPlayers
                    CurVal = 0
                    CurVal = (mStats(iTeam, i).Points * 2) + mStats(iTeam, i).ORebs + mStats(iTeam, i).DRebs _
                    + mStats(iTeam, i).Assists + (mStats(iTeam, i).Steals * 2) + (mStats(iTeam, i).Blocks * 2)
                    ' With the visitor as winner, the test is the same plain strict > as in the
                    ' home-win branch.
                    If CurVal > MaxValue Then
                        OTeam = iTeam
                        OPlayer = i
                        MaxValue = CurVal
                    End If
                Next i
                ' Side 0, the home team, now has to beat double the visitor's best.
                iTeam = 0
                For i = 1 To mTeam(iTeam).NumPlayers
                    CurVal = 0
                    CurVal = (mStats(iTeam, i).Points * 2) + mStats(iTeam, i).ORebs + mStats(iTeam, i).DRebs _
                     + mStats(iTeam, i).Assists + (mStats(iTeam, i).Steals * 2) + (mStats(iTeam, i).Blocks * 2)
                    ' This is the same doubling rule as in the home-win branch, with the sides
                    ' swapped.
                    If CurVal > (MaxValue * 2) Then
                        OTeam = iTeam
                        OPlayer = i
                        MaxValue = CurVal
                    End If
                Next i
            End If

            ' OTeam and OPlayer are only assigned when some value beats MaxValue. If no player on
            ' either side scores above 0, both stay 0 and POP is read from mPlayers(0, 0).
            POP = mPlayers(OTeam, OPlayer).PlayerID

            ' Running scores are kept in fixed slots: half 1 goes to slot 5 and half 2 to slot 10.
            ' Periods 3 to 7 go to slot Half + 8, so period 3 goes to 11 and period 7 to 15.
            ' Anything later overwrites slot 15. The OT lookups and box score copy below depend on
            ' this layout.
            If mWorking.Half <= 2 Then
                ' Only the slot for the period in which the game ended is written here. The other
                ' slots keep whatever values they already hold when the game ends.
                mWorking.HomeScore(mWorking.Half * 5) = mWorking.ScoreHome
                mWorking.VisitorScore(mWorking.Half * 5) = mWorking.ScoreAway
            ElseIf mWorking.Half <= 7 Then
                mWorking.HomeScore(mWorking.Half - 2 + 10) = mWorking.ScoreHome
                mWorking.VisitorScore(mWorking.Half - 2 + 10) = mWorking.ScoreAway
            Else
                mWorking.HomeScore(15) = mWorking.ScoreHome
                mWorking.VisitorScore(15) = mWorking.ScoreAway
            End If

            ' Both exits above leave for any type outside 1 to 99, so this test always passes when
            ' it is reached. Everything up to UpdateTeamStats therefore runs for every played
            ' type, including types such as 3 that have no stats branch below.
            If GamePlayType > 0 Then

                ' Career single-game highs are raised only when this game beats them. A tie leaves
                ' the stored value unchanged.
                For iTeam = 0 To 1
                    For i = 1 To mTeam(iTeam).NumPlayers
                        ' Each record field is read and written through PlayerList by PlayerID.
                        ' Rebounds are compared as offensive plus defensive, so a career high of
                        ' 12 is raised by 7 + 6 = 13 but not by 6 + 6 = 12.
                        If mStats(iTeam, i).Points > PlayerList.Item(mPlayers(iTeam, i).PlayerID).HighPoints Then PlayerList.Item(mPlayers(iTeam, i).PlayerID).HighPoints = mStats(iTeam, i).Points
                        If mStats(iTeam, i).DRebs + mStats(iTeam, i).ORebs > PlayerList.Item(mPlayers(iTeam, i).PlayerID).HighRebounds Then PlayerList.Item(mPlayers(iTeam, i).PlayerID).HighRebounds = mStats(iTeam, i).DRebs + mStats(iTeam, i).ORebs
                        ' Assists, steals and blocks on this and the next lines use the same
                        ' strict > rule, each against its own stored high.
                        If mStats(iTeam, i).Assists > PlayerList.Item(mPlayers(iTeam, i).PlayerID).HighAssists Then PlayerList.Item(mPlayers(iTeam, i).PlayerID).HighAssists = mStats(iTeam, i).Assists
                        If mStats(iTeam, i).Steals > PlayerList.Item(mPlayers(iTeam, i).PlayerID).HighSteals Then PlayerList.Item(mPlayers(iTeam, i).PlayerID).HighSteals = mStats(iTeam, i).Steals
                        If mStats(iTeam, i).Blocks > PlayerList.Item(mPlayers(iTeam, i).PlayerID).HighBlocks Then PlayerList.Item(mPlayers(iTeam, i).PlayerID).HighBlocks = mStats(iTeam, i).Blocks
                    Next i
                Next iTeam

                ' All six slot variables are cleared, so a slot that its scan leaves unfilled
                ' reads 0.
                MaxPoints = 0
                tTopPlayer = 0
                tTopPlayer3 = 0
                tTopPlayer4 = 0
                tTopPlayer2 = 0
                tTopPlayer5 = 0
                tTopPlayer6 = 0

                ' Home
                For i = 1 To mTeam(0).NumPlayers
                    ' Top performer value weights defense more heavily than the player of the game
                    ' value: points + assists + rebounds + blocks x3 + steals x3. For example, 18
                    ' pts, 6 ast, 7 reb, 1 blk and 2 stl give 18 + 6 + 7 + 3 + 6 = 40.
                    If (mStats(0, i).Points + mStats(0, i).Assists + mStats(0, i).DRebs + mStats(0, i).ORebs + mStats(0, i).Blocks * 3 + mStats(0, i).Steals * 3) > MaxPoints Then
                        ' The same sum is computed again to store the new best. Any change to the
                        ' weighting has to be made both in the test and in this assignment, and in
                        ' all six scans.
                        MaxPoints = (mStats(0, i).Points + mStats(0, i).Assists + mStats(0, i).DRebs + mStats(0, i).ORebs + mStats(0, i).Blocks * 3 + mStats(0, i).Steals * 3)
                        ' The strict > keeps the earlier roster slot on a tie, so of two players
                        ' valued 40, the one in the lower slot becomes the first pick.
                        tTopPlayer = i
                    End If
                Next i

                ' The second and third picks skip the slots already chosen. When fewer players
                ' have a positive value, the unfilled pick stays 0, and slot 0 is read when the
                ' lines are built.
                MaxPoints = 0
                ' The second pass runs over the full roster again with the first pick excluded.
                ' For values 40, 55 and 30 in slots 1, 2 and 3, the first pass picks slot 2, this
                ' pass picks slot 1, and the third pass picks slot 3.
                For i = 1 To mTeam(0).NumPlayers
                    If (mStats(0, i).Points + mStats(0, i).Assists + mStats(0, i).DRebs + mStats(0, i).ORebs + mStats(0, i).Blocks * 3 + mStats(0, i).Steals * 3) > MaxPoints Then
                        ' The exclusion check sits inside the value check, so the excluded first
                        ' pick never raises MaxPoints and cannot block a lower player from being
                        ' chosen.
                        If i <> tTopPlayer Then
                            MaxPoints = (mStats(0, i).Points + mStats(0, i).Assists + mStats(0, i).DRebs + mStats(0, i).ORebs + mStats(0, i).Blocks * 3 + mStats(0, i).Steals * 3)
                            tTopPlayer3 = i
                        End If
                    End If
                Next i

                MaxPoints = 0
                For i = 1 To mTeam(0).NumPlayers
                    If (mStats(0, i).Points + mStats(0, i).Assists + mStats(0, i).DRebs + mStats(0, i).ORebs + mStats(0, i).Blocks * 3 + mStats(0, i).Steals * 3) > MaxPoints Then
                        ' If no second pick was found, tTopPlayer3 is 0. No roster slot from 1
                        ' upward matches 0, so only the first pick is excluded in that case.
                        If i <> tTopPlayer And i <> tTopPlayer3 Then
                            MaxPoints = (mStats(0, i).Points + mStats(0, i).Assists + mStats(0, i).DRebs + mStats(0, i).ORebs + mStats(0, i).Blocks * 3 + mStats(0, i).Steals * 3)
                            tTopPlayer4 = i
                        End If
                    End If
                Next i

                ' Visitor
                MaxPoints = 0
                ' The visitor's three scans mirror the home team's and store their slots in
                ' tTopPlayer2, tTopPlayer5 and tTopPlayer6, in that order.
                For i = 1 To mTeam(1).NumPlayers
                    ' This reads mStats(1, i), the visitor's stats, with the same weighting as the
                    ' home scans.
                    If (mStats(1, i).Points + mStats(1, i).Assists + mStats(1, i).DRebs + mStats(1, i).ORebs + mStats(1, i).Blocks * 3 + mStats(1, i).Steals * 3) > MaxPoints Then
                        MaxPoints = (mStats(1, i).Points + mStats(1, i).Assists + mStats(1, i).DRebs + mStats(1, i).ORebs + mStats(1, i).Blocks * 3 + mStats(1, i).Steals * 3)
                        tTopPlayer2 = i
                    End If
                Next i

                MaxPoints = 0
                ' The second visitor pass excludes only the visitor's first pick, as the home
                ' second pass does.
                For i = 1 To mTeam(1).NumPlayers
                    If (mStats(1, i).Points + mStats(1, i).Assists + mStats(1, i).DRebs + mStats(1, i).ORebs + mStats(1, i).Blocks * 3 + mStats(1, i).Steals * 3) > MaxPoints Then
                        If i <> tTopPlayer2 Then
                            MaxPoints = (mStats(1, i).Points + mStats(1, i).Assists + mStats(1, i).DRebs + mStats(1, i).ORebs + mStats(1, i).Blocks * 3 + mStats(1, i).Steals * 3)
                            tTopPlayer5 = i
                        End If
                    End If
                Next i

                MaxPoints = 0
                For i = 1 To mTeam(1).NumPlayers
                    If (mStats(1, i).Points + mStats(1, i).Assists + mStats(1, i).DRebs + mStats(1, i).ORebs + mStats(1, i).Blocks * 3 + mStats(1, i).Steals * 3) > MaxPoints Then
                        ' The third visitor pass excludes both earlier visitor picks.
                        If i <> tTopPlayer2 And i <> tTopPlayer5 Then
                            MaxPoints = (mStats(1, i).Points + mStats(1, i).Assists + mStats(1, i).DRebs + mStats(1, i).ORebs + mStats(1, i).Blocks * 3 + mStats(1, i).Steals * 3)
                            tTopPlayer6 = i
                        End If
                    End If
                Next i

                ' Slots 1 to 3 hold the visitor's top three and slots 4 to 6 the home team's. Each
                ' line always starts with points. Assists and rebounds are added only above 4, and
                ' blocks and steals only above 1. For example, 18 pts, 6 ast, 7 reb, 1 blk, 2 stl
                ' gives "18 Pts, 6 Ast, 7 Reb, 2 Stl".
                g_TopPlayers(1) = mPlayers(1, tTopPlayer2).PlayerID
                ' The & operator turns the number into text, so a player with no points still gets
                ' the line "0 Pts".
                g_TopLines(1) = mStats(1, tTopPlayer2).Points & " Pts"

                ' Above 4 means 5 or more, so a player with 4 assists has none shown.
                If mStats(1, tTopPlayer2).Assists > 4 Then
                    g_TopLines(1) = g_TopLines(1) & ", " & mStats(1, tTopPlayer2).Assists & " Ast"
                End If
                ' Rebounds use the combined total and are shown only at 5 or more. Blocks and
                ' steals on the next two lines appear only at 2 or more.
                If mStats(1, tTopPlayer2).ORebs + mStats(1, tTopPlayer2).DRebs > 4 Then g_TopLines(1) = g_TopLines(1) & ", " & mStats(1, tTopPlayer2).ORebs + mStats(1, tTopPlayer2).DRebs & " Reb"
                If mStats(1, tTopPlayer2).Blocks > 1 Then g_TopLines(1) = g_TopLines(1) & ", " & mStats(1, tTopPlayer2).Blocks & " Blk"
                If mStats(1, tTopPlayer2).Steals > 1 Then g_TopLines(1) = g_TopLines(1) & ", " & mStats(1, tTopPlayer2).Steals & " Stl"

                ' Slot 2 is the visitor's second pick, from tTopPlayer5, and is built by the same
                ' thresholds as slot 1.
                g_TopPlayers(2) = mPlayers(1, tTopPlayer5).PlayerID
                g_TopLines(2) = mStats(1, tTopPlayer5).Points & " Pts"
                If mStats(1, tTopPlayer5).Assists > 4 Then g_TopLines(2) = g_TopLines(2) & ", " & mStats(1, tTopPlayer5).Assists & " Ast"
                If mStats(1, tTopPlayer5).ORebs + mStats(1, tTopPlayer5).DRebs > 4 Then g_TopLines(2) = g_TopLines(2) & ", " & mStats(1, tTopPlayer5).ORebs + mStats(1, tTopPlayer5).DRebs & " Reb"
                If mStats(1, tTopPlayer5).Blocks > 1 Then g_TopLines(2) = g_TopLines(2) & ", " & mStats(1, tTopPlayer5).Blocks & " Blk"
                If mStats(1, tTopPlayer5).Steals > 1 Then g_TopLines(2) = g_TopLines(2) & ", " & mStats(1, tTopPlayer5).Steals & " Stl"

                ' Slot 3 is the visitor's third pick, from tTopPlayer6.
                g_TopPlayers(3) = mPlayers(1, tTopPlayer6).PlayerID
                g_TopLines(3) = mStats(1, tTopPlayer6).Points & " Pts"
                If mStats(1, tTopPlayer6).Assists > 4 Then g_TopLines(3) = g_TopLines(3) & ", " & mStats(1, tTopPlayer6).Assists & " Ast"
                If mStats(1, tTopPlayer6).ORebs + mStats(1, tTopPlayer6).DRebs > 4 Then g_TopLines(3) = g_TopLines(3) & ", " & mStats(1, tTopPlayer6).ORebs + mStats(1, tTopPlayer6).DRebs & " Reb"
                If mStats(1, tTopPlayer6).Blocks > 1 Then g_TopLines(3) = g_TopLines(3) & ", " & mStats(1, tTopPlayer6).Blocks & " Blk"
                If mStats(1, tTopPlayer6).Steals > 1 Then g_TopLines(3) = g_TopLines(3) & ", " & mStats(1, tTopPlayer6).Steals & " Stl"

                ' Slot 4 begins the home team's picks with its first choice, tTopPlayer.
                g_TopPlayers(4) = mPlayers(0, tTopPlayer).PlayerID
                g_TopLines(4) = mStats(0, tTopPlayer).Points & " Pts"
                If mStats(0, tTopPlayer).Assists > 4 Then g_TopLines(4) = g_TopLines(4) & ", " & mStats(0, tTopPlayer).Assists & " Ast"
                If mStats(0, tTopPlayer).ORebs + mStats(0, tTopPlayer).DRebs > 4 Then g_TopLines(4) = g_TopLines(4) & ", " & mStats(0, tTopPlayer).ORebs + mStats(0, tTopPlayer).DRebs & " Reb"
                If mStats(0, tTopPlayer).Blocks > 1 Then g_TopLines(4) = g_TopLines(4) & ", " & mStats(0, tTopPlayer).Blocks & " Blk"
                If mStats(0, tTopPlayer).Steals > 1 Then g_TopLines(4) = g_TopLines(4) & ", " & mStats(0, tTopPlayer).Steals & " Stl"

                ' Slot 5 is the home team's second pick, from tTopPlayer3.
                g_TopPlayers(5) = mPlayers(0, tTopPlayer3).PlayerID
                g_TopLines(5) = mStats(0, tTopPlayer3).Points & " Pts"
                If mStats(0, tTopPlayer3).Assists > 4 Then g_TopLines(5) = g_TopLines(5) & ", " & mStats(0, tTopPlayer3).Assists & " Ast"
                If mStats(0, tTopPlayer3).ORebs + mStats(0, tTopPlayer3).DRebs > 4 Then g_TopLines(5) = g_TopLines(5) & ", " & mStats(0, tTopPlayer3).ORebs + mStats(0, tTopPlayer3).DRebs & " Reb"
                If mStats(0, tTopPlayer3).Blocks > 1 Then g_TopLines(5) = g_TopLines(5) & ", " & mStats(0, tTopPlayer3).Blocks & " Blk"
                If mStats(0, tTopPlayer3).Steals > 1 Then g_TopLines(5) = g_TopLines(5) & ", " & mStats(0, tTopPlayer3).Steals & " Stl"

                ' Slot 6 is the home team's third pick, from tTopPlayer4. Because the slots are
                ' filled visitor first, anything that reads g_TopPlayers and g_TopLines by index
                ' depends on this order.
                g_TopPlayers(6) = mPlayers(0, tTopPlayer4).PlayerID
                g_TopLines(6) = mStats(0, tTopPlayer4).Points & " Pts"
                If mStats(0, tTopPlayer4).Assists > 4 Then g_TopLines(6) = g_TopLines(6) & ", " & mStats(0, tTopPlayer4).Assists & " Ast"
                If mStats(0, tTopPlayer4).ORebs + mStats(0, tTopPlayer4).DRebs > 4 Then g_TopLines(6) = g_TopLines(6) & ", " & mStats(0, tTopPlayer4).ORebs + mStats(0, tTopPlayer4).DRebs & " Reb"
                If mStats(0, tTopPlayer4).Blocks > 1 Then g_TopLines(6) = g_TopLines(6) & ", " & mStats(0, tTopPlayer4).Blocks & " Blk"
                If mStats(0, tTopPlayer4).Steals > 1 Then g_TopLines(6) = g_TopLines(6) & ", " & mStats(0, tTopPlayer4).Steals & " Stl"

                ' ScheduleList is indexed by GameDate minus 196, so a GameDate of 203 reads slot
                ' 7. xStat.GameDate below uses the same offset, so the two stay aligned only while
                ' both subtract the same number.
                For i = 1 To ScheduleList(League.GameDate - 196).Count
                    ' The match uses the mTeam IDs in this exact orientation: the entry's home
                    ' team must be mTeam(0) and its visitor mTeam(1). An entry that lists the same
                    ' two teams the other way round does not match.
                    If ScheduleList(League.GameDate - 196).Item(i).Home = mTeam(0).TeamID And ScheduleList(League.GameDate - 196).Item(i).Visitor = mTeam(1).TeamID Then
                        ' TourneyNum is set only when Tournament is True and a matching schedule
                        ' entry exists. Otherwise it stays 0 and none of the tournament result
                        ' branches further down fire.
                        If Tournament = True Then TourneyNum = ScheduleList(League.GameDate - 196).Item(i).TournamentNumber
                        ' From here the six slot variables take new meanings. tTopPlayer,
                        ' tTopPlayer3 and tTopPlayer4 become the home points, assists and rebounds
                        ' leaders, and tTopPlayer2, tTopPlayer5 and tTopPlayer6 become the
                        ' visitor's. The top-performer lines were built before this reset, so they
                        ' are not affected.
                        MaxPoints = 0
                        tTopPlayer = 0
                        tTopPlayer3 = 0
                        tTopPlayer4 = 0
                        tTopPlayer2 = 0
                        tTopPlayer5 = 0
                        tTopPlayer6 = 0

                        ' Home
                        For j = 1 To mTeam(0).NumPlayers
                            ' Category leaders for the schedule entry keep the first player on a
                            ' tie. When nobody has a positive total in a category, the index stays
                            ' 0.
                            If mStats(0, j).Points > MaxPoints Then
                                MaxPoints = mStats(0, j).Points
                                tTopPlayer = j
                            End If
                        Next j

                        ' The home assists leader goes into tTopPlayer3.
                        MaxPoints = 0
                        For j = 1 To mTeam(0).NumPlayers
                            If mStats(0, j).Assists > MaxPoints Then
                                MaxPoints = mStats(0, j).Assists
                                tTopPlayer3 = j
                            End If
                        Next j

                        ' The home rebounds leader, compared on offensive plus defensive, goes
                        ' into tTopPlayer4.
                        MaxPoints = 0
                        For j = 1 To mTeam(0).NumPlayers
                            If mStats(0, j).DRebs + mStats(0, j).ORebs > MaxPoints Then
                                MaxPoints = mStats(0, j).DRebs + mStats(0, j).ORebs
                                tTopPlayer4 = j
                            End If
                        Next j


                        ' The visitor points leader goes into tTopPlayer2.
                        MaxPoints = 0
                        For j = 1 To mTeam(1).NumPlayers
                            If mStats(1, j).Points > MaxPoints Then
                                MaxPoints = mStats(1, j).Points
                                tTopPlayer2 = j
                            End If
                        Next j

                        ' The visitor assists leader goes into tTopPlayer5.
                        MaxPoints = 0
                        For j = 1 To mTeam(1).NumPlayers
                            If mStats(1, j).Assists > MaxPoints Then
                                MaxPoints = mStats(1, j).Assists
                                tTopPlayer5 = j
                            End If
                        Next j


                        ' The visitor rebounds leader, again on the combined total, goes into
                        ' tTopPlayer6.
                        MaxPoints = 0
                        For j = 1 To mTeam(1).NumPlayers
                            If mStats(1, j).DRebs + mStats(1, j).ORebs > MaxPoints Then
                                MaxPoints = mStats(1, j).DRebs + mStats(1, j).ORebs
                                tTopPlayer6 = j
                            End If
                        Next j

                        ' The entry takes the final scores from mWorking and the ranks each team
                        ' holds in mTeam at the moment the game ends.
                        ScheduleList(League.GameDate - 196).Item(i).HomeScore = mWorking.ScoreHome
                        ScheduleList(League.GameDate - 196).Item(i).VisitorScore = mWorking.ScoreAway
                        ScheduleList(League.GameDate - 196).Item(i).HomeRank = mTeam(0).Rank
                        ScheduleList(League.GameDate - 196).Item(i).VisitorRank = mTeam(1).Rank
                        ' POTG stores the PlayerID found before this loop, not a roster slot.
                        ScheduleList(League.GameDate - 196).Item(i).POTG = POP

                        ' Each player ID and its value are read from the same slot, so a leader's
                        ' ID and number always agree. A leader slot of 0 stores whatever the
                        ' roster holds at slot 0 for both fields.
                        ScheduleList(League.GameDate - 196).Item(i).VisitorHighPointsPlayer = mPlayers(1, tTopPlayer2).PlayerID
                        ScheduleList(League.GameDate - 196).Item(i).VisitorHighPoints = mStats(1, tTopPlayer2).Points
                        ScheduleList(League.GameDate - 196).Item(i).VisitorHighReboundsPlayer = mPlayers(1, tTopPlayer6).PlayerID
                        ScheduleList(League.GameDate - 196).Item(i).VisitorHighRebounds = mStats(1, tTopPlayer6).ORebs + mStats(1, tTopPlayer6).DRebs
                        ScheduleList(League.GameDate - 196).Item(i).VisitorHighAssistsPlayer = mPlayers(1, tTopPlayer5).PlayerID
                        ScheduleList(League.GameDate - 196).Item(i).VisitorHighAssists = mStats(1, tTopPlayer5).Assists
                        ' The home leaders are stored after the visitor's, each from its own
                        ' reused slot variable.
                        ScheduleList(League.GameDate - 196).Item(i).HomeHighPointsPlayer = mPlayers(0, tTopPlayer).PlayerID
                        ScheduleList(League.GameDate - 196).Item(i).HomeHighPoints = mStats(0, tTopPlayer).Points
                        ScheduleList(League.GameDate - 196).Item(i).HomeHighReboundsPlayer = mPlayers(0, tTopPlayer4).PlayerID
                        ScheduleList(League.GameDate - 196).Item(i).HomeHighRebounds = mStats(0, tTopPlayer4).ORebs + mStats(0, tTopPlayer4).DRebs
                        ScheduleList(League.GameDate - 196).Item(i).HomeHighAssistsPlayer = mPlayers(0, tTopPlayer3).PlayerID
                        ScheduleList(League.GameDate - 196).Item(i).HomeHighAssists = mStats(0, tTopPlayer3).Assists

                        ' VisitorH1 and VisitorH2 take whatever slots 5 and 10 of the running
                        ' array hold. When the game ends in the second half, slot 10 has just been
                        ' set to the final visitor score above.
                        ScheduleList(League.GameDate - 196).Item(i).VisitorH1 = mWorking.VisitorScore(5)
                        ScheduleList(League.GameDate - 196).Item(i).VisitorH2 = mWorking.VisitorScore(10)

                        ' Slot 11 holds the score after the first extra period, so a nonzero value
                        ' there means the game went past two halves. The loop takes the slot
                        ' before the first empty one as the final extra-period score. If slots 11
                        ' and 12 are filled and 13 is 0, slot 12 is used.
                        If mWorking.VisitorScore(11) <> 0 Then
                            ' The search runs only up to slot 15. If all five slots from 11 to 15
                            ' are nonzero, no empty slot is found and this loop does not set
                            ' VisitorOT.
                            For j = 11 To 15
                                If mWorking.VisitorScore(j) = 0 Then
                                    ScheduleList(League.GameDate - 196).Item(i).VisitorOT = mWorking.VisitorScore(j - 1)
                                    Exit For
                                End If
                            Next j
                        End If

                        ' HomeH1 and HomeH2 read slots 5 and 10 of HomeScore, matching the visitor
                        ' fields.
                        ScheduleList(League.GameDate - 196).Item(i).HomeH1 = mWorking.HomeScore(5)
                        ScheduleList(League.GameDate - 196).Item(i).HomeH2 = mWorking.HomeScore(10)

                        ' The home side is checked separately, so HomeOT and VisitorOT each come
                        ' from the slot before the first empty one in their own array.
                        If mWorking.HomeScore(11) <> 0 Then
                            For j = 11 To 15
                                If mWorking.HomeScore(j) = 0 Then
                                    ScheduleList(League.GameDate - 196).Item(i).HomeOT = mWorking.HomeScore(j - 1)
                                    Exit For
                                End If
                            Next j
                        End If

                        ' store box scores
                        For j = 1 To 9
                            ' Slots 1 to 9 are copied from the running score arrays, and slot 10
                            ' always holds the final score.
                            ScheduleList(League.GameDate - 196).Item(i).SetHomeInc(mWorking.HomeScore(j), j)
                            ScheduleList(League.GameDate - 196).Item(i).SetVisitorInc(mWorking.VisitorScore(j), j)
                        Next j
                        ' This writes the final score itself rather than a slot of the running
                        ' arrays, so a game that went to extra periods still gets its final total
                        ' in slot 10.
                        ScheduleList(League.GameDate - 196).Item(i).SetHomeInc(mWorking.ScoreHome, 10)
                        ScheduleList(League.GameDate - 196).Item(i).SetVisitorInc(mWorking.ScoreAway, 10)

                        ' Lead changes and ties come from the working state counted during play
                        ' and are copied as they stand.
                        ScheduleList(League.GameDate - 196).Item(i).LeadChanges = mWorking.LeadChanges
                        ScheduleList(League.GameDate - 196).Item(i).Ties = mWorking.Ties


                        ' Team-level extras come from the per-game mTeam counters, not from the
                        ' season totals.
                        ScheduleList(League.GameDate - 196).Item(i).HomePointsInPaint = mTeam(0).PointsInPaint
                        ScheduleList(League.GameDate - 196).Item(i).HomeSecondChancePoints = mTeam(0).SecondChancePoints
                        ScheduleList(League.GameDate - 196).Item(i).HomeFastBreakPoints = mTeam(0).FastBreakPoints
                        ScheduleList(League.GameDate - 196).Item(i).HomeBiggestLead = mTeam(0).BiggestLead
                        ScheduleList(League.GameDate - 196).Item(i).VisitorPointsInPaint = mTeam(1).PointsInPaint
                        ScheduleList(League.GameDate - 196).Item(i).VisitorSecondChancePoints = mTeam(1).SecondChancePoints
                        ScheduleList(League.GameDate - 196).Item(i).VisitorFastBreakPoints = mTeam(1).FastBreakPoints
                        ScheduleList(League.GameDate - 196).Item(i).VisitorBiggestLead = mTeam(1).BiggestLead

                        ' Setting i to Count makes Next i step past the end, so only the first
                        ' schedule entry with this home/visitor pair is updated.
                        i = ScheduleList(League.GameDate - 196).Count
                    End If
                Next i

                ' One clsGameStat per rostered player, including players with no minutes, is added
                ' to that player's game list.
                For iTeam = 0 To 1
                    For i = 1 To mTeam(iTeam).NumPlayers
                        ' A fresh object for each player keeps one player's row from being changed
                        ' by the next player's values.
                        xStat = New clsGameStat
                        xStat.PlayerID = mPlayers(iTeam, i).PlayerID
                        ' GameDate is stored with the same 196 offset used for ScheduleList, so
                        ' game logs and schedule slots share one index.
                        xStat.GameDate = League.GameDate - 196

                        ' GamePlayedID is the same ID passed to MakeGameStory at the end, which
                        ' ties every row to this game.
                        xStat.SetGameID(GamePlayedID)
                        ' Team and opponent are set from the player's own side. Side 0 takes
                        ' mTeam(1) as opponent, and side 1 takes mTeam(0).
                        xStat.SetTeam(mTeam(iTeam).SchoolName)
                        xStat.TeamID = mTeam(iTeam).TeamID
                        If iTeam = 0 Then
                            ' The opponent name goes through SetOpponent, while OpponentID is
                            ' assigned as a plain property.
                            xStat.SetOpponent(mTeam(1).SchoolName)
                            xStat.OpponentID = mTeam(1).TeamID
                        Else
                            xStat.SetOpponent(mTeam(0).SchoolName)
                            xStat.OpponentID = mTeam(0).TeamID
                        End If


                        ' HomeID and VisitorID are the same on both teams' rows, so whether a row
                        ' is a home game follows from comparing its TeamID with HomeID.
                        xStat.HomeID = mTeam(0).TeamID
                        xStat.VisitorID = mTeam(1).TeamID

                        ' Box score minutes round down from seconds. Any time from 1 to 60 seconds
                        ' counts as 1 minute and 0 seconds as 0, so 95 s gives 1 and 125 s gives
                        ' 2.
                        If mStats(iTeam, i).SecondsPlayed > 60 Then
                            ' Int drops the fraction, so 119 seconds gives 1 and 2,399 seconds
                            ' gives 39.
                            xStat.Minutes = Int(mStats(iTeam, i).SecondsPlayed / 60)
                        ElseIf mStats(iTeam, i).SecondsPlayed > 0 Then
                            ' Any nonzero time of a minute or less shows as 1 minute, so 30
                            ' seconds becomes 1 rather than 0.
                            xStat.Minutes = 1
                        Else
                            xStat.Minutes = 0
                        End If
                        ' Counting stats are copied one to one. The game's FGA3 and FGM3 become
                        ' FG3PA and FG3PM on the row.
                        xStat.FGA = mStats(iTeam, i).FGA
                        xStat.FGM = mStats(iTeam, i).FGM
                        xStat.FTA = mStats(iTeam, i).FTA
                        xStat.FTM = mStats(iTeam, i).FTM
                        xStat.FG3PA = mStats(iTeam, i).FGA3
                        xStat.FG3PM = mStats(iTeam, i).FGM3
                        xStat.Points = mStats(iTeam, i).Points
                        xStat.ORebs = mStats(iTeam, i).ORebs
                        xStat.DRebs = mStats(iTeam, i).DRebs
                        xStat.Assists = mStats(iTeam, i).Assists
                        xStat.Steals = mStats(iTeam, i).Steals
                        xStat.Blocks = mStats(iTeam, i).Blocks
                        xStat.Turnovers = mStats(iTeam, i).Turnovers
                        xStat.Fouls = mStats(iTeam, i).Fouls
                        ' PlusMinus is filled from OnFloor.
                        xStat.PlusMinus = mStats(iTeam, i).OnFloor
                        xStat.Position = mPlayers(iTeam, i).Position
                        ' Starter is set only when GamesStarted is exactly 1, and Rookie only when
                        ' Experience is 0. Otherwise both keep whatever a new clsGameStat holds.
                        If mStats(iTeam, i).GamesStarted = 1 Then xStat.Starter = True
                        If mPlayers(iTeam, i).Experience = 0 Then xStat.Rookie = True
                        ' StartingPosition comes from this game's stats, while Position on the
                        ' line above comes from the player's record.
                        xStat.StartingPosition = mStats(iTeam, i).StartingPosition
                        ' The row is added to the player found in PlayerList by PlayerID, so each
                        ' row reaches its own player's list whatever that player's roster slot.
                        PlayerList.Item(mPlayers(iTeam, i).PlayerID).clsGameStatsList.Add(xStat)
                    Next i
                Next iTeam

                ' The game rows were already built above, so nothing done to a player in this
                ' injury pass changes them.
                For iTeam = 0 To 1
                    For i = 1 To mTeam(iTeam).NumPlayers


                        ' A player whose endurance has reached 0 gets an injury when InjuryID is
                        ' below 51. Otherwise, only players not already injured (TimeInjured = 0)
                        ' get the post-game injury roll, so a current injury is not stacked with a
                        ' new one.
                        If mPlayers(iTeam, i).Rating_Endurance = 0 And mPlayers(iTeam, i).InjuryID < 51 Then
                            ' AssignInjury takes the side and roster slot rather than a PlayerID.
                            ' A player with endurance 0 but an InjuryID of 51 or more falls
                            ' through to the ElseIf check instead.
                            AssignInjury(iTeam, i)

                        ElseIf PlayerList.Item(mPlayers(iTeam, i).PlayerID).TimeInjured = 0 Then
                            ' PostGameInjury decides whether an injury happens, and
                            ' AssignPostGameInjury is called only when it returns True.
                            If PostGameInjury(iTeam, i) = True Then
                                AssignPostGameInjury(iTeam, i)
                            End If
                        End If

                    Next i
                Next iTeam
                ' Records are checked after career highs, box scores and injuries are written, so
                ' the check sees this game's final numbers.
                CheckForRecords()

                ' Coach wins and losses are updated for every game type from 1 to 99, using coach
                ' slot 1 of each team. Team win/loss totals are updated separately in each game
                ' type branch.
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    ' Each team's coach is taken from slot 1 of GetCoachID on its TeamList entry.
                    ' As in every win split here, an equal score counts as a visitor win.
                    CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).CoachWins = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).CoachWins + 1
                    CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).CoachLosses = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).CoachLosses + 1
                Else
                    CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).CoachWins = CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).CoachWins + 1
                    CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).CoachLosses = CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).CoachLosses + 1
                End If


                ' UpdateTeamStats runs once for each played game, before the type-specific
                ' branches below add their results.
                UpdateTeamStats()

            End If

            ' Types 1 and 4 feed season stats in CurrentStatsList. Only this branch also updates
            ' weekly and monthly games and scores, home/away splits, conference records and the
            ' fixed-date tournament results.
            If GamePlayType = 1 Or GamePlayType = 4 Then
                ' PlayerOfGame rises only in the five stats branches listed here. A played type
                ' outside them, such as 3, still gets its box score, records and coach result, but
                ' no award count and no team win or loss.
                PlayerList.Item(POP).PlayerOfGame = PlayerList.Item(POP).PlayerOfGame + 1

                ' UpdatePlayerIntangibles is called only for types 1 and 4, and before the season
                ' totals are added.
                UpdatePlayerIntangibles()

                For iTeam = 0 To 1
                    For i = 1 To mTeam(iTeam).NumPlayers
                        ' Every total for this player is read from and written to this one
                        ' CurrentStatsList entry, found by PlayerID.
                        Dim CurrStats As clsStat = CurrentStatsList.Item(mPlayers(iTeam, i).PlayerID)
                        ' The category count starts again at 0 for each player.
                        DublDubs = 0


                        ' GamesPlayedIn is forced to 1 only for players who were on the floor. G
                        ' then adds it, so a player with no seconds adds whatever GamesPlayedIn
                        ' already held. Minutes use the same rounding as the box score.
                        If mStats(iTeam, i).SecondsPlayed > 0 Then
                            mStats(iTeam, i).GamesPlayedIn = 1
                            If mStats(iTeam, i).SecondsPlayed > 60 Then
                                CurrStats.Minutes = CurrStats.Minutes + Int(mStats(iTeam, i).SecondsPlayed / 60)
                            Else
                                ' Sixty seconds or less adds 1 minute, so 45 seconds adds 1.
                                CurrStats.Minutes = CurrStats.Minutes + 1
                            End If
                            ' WeekG and MonthG count only games with time on the floor. A player
                            ' who sat out the whole game adds nothing to them.
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).WeekG = PlayerList.Item(mPlayers(iTeam, i).PlayerID).WeekG + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).MonthG = PlayerList.Item(mPlayers(iTeam, i).PlayerID).MonthG + 1
                        End If

                        ' GS adds GamesStarted as it stands, whether or not the player logged any
                        ' seconds.
                        CurrStats.G = CurrStats.G + mStats(iTeam, i).GamesPlayedIn
                        CurrStats.GS = CurrStats.GS + mStats(iTeam, i).GamesStarted
                        CurrStats.FGA = CurrStats.FGA + mStats(iTeam, i).FGA
                        CurrStats.FGM = CurrStats.FGM + mStats(iTeam, i).FGM
                        ' Shooting percentages are recomputed from cumulative made/attempted and
                        ' set to 0 when there are no attempts. 45 of 100 gives 0.45.
                        If CurrStats.FGA > 0 Then
                            ' The percentage is stored as a fraction from 0 to 1, unlike WinPct
                            ' below, which is kept per thousand.
                            CurrStats.FGPct = CurrStats.FGM / CurrStats.FGA
                        Else
                            CurrStats.FGPct = 0
                        End If

                        CurrStats.FTA = CurrStats.FTA + mStats(iTeam, i).FTA
                        CurrStats.FTM = CurrStats.FTM + mStats(iTeam, i).FTM
                        If CurrStats.FTA > 0 Then
                            ' Free throws follow the same rule: 7 made of 10 gives 0.7, and no
                            ' attempts gives 0.
                            CurrStats.FTPct = CurrStats.FTM / CurrStats.FTA
                        Else
                            CurrStats.FTPct = 0
                        End If

                        CurrStats.FG3PA = CurrStats.FG3PA + mStats(iTeam, i).FGA3
                        CurrStats.FG3PM = CurrStats.FG3PM + mStats(iTeam, i).FGM3
                        If CurrStats.FG3PA > 0 Then
                            ' Three-pointers follow the same rule, using the FG3PA and FG3PM
                            ' totals just updated.
                            CurrStats.FG3PPct = CurrStats.FG3PM / CurrStats.FG3PA
                        Else
                            CurrStats.FG3PPct = 0
                        End If
                        ' These totals are added before the averages below, so each average
                        ' includes this game.
                        CurrStats.Points = CurrStats.Points + mStats(iTeam, i).Points
                        CurrStats.Assists = CurrStats.Assists + mStats(iTeam, i).Assists
                        CurrStats.ORebs = CurrStats.ORebs + mStats(iTeam, i).ORebs
                        CurrStats.DRebs = CurrStats.DRebs + mStats(iTeam, i).DRebs
                        CurrStats.Steals = CurrStats.Steals + mStats(iTeam, i).Steals
                        CurrStats.Blocks = CurrStats.Blocks + mStats(iTeam, i).Blocks
                        CurrStats.Turnovers = CurrStats.Turnovers + mStats(iTeam, i).Turnovers
                        CurrStats.Fouls = CurrStats.Fouls + mStats(iTeam, i).Fouls

                        ' Per-game averages are recomputed from the running totals after this game
                        ' is added, and only once G is above 0, which avoids dividing by zero.
                        If CurrStats.G > 0 Then
                            ' For example, 300 minutes over 10 games gives an MPG of 30.
                            CurrStats.MPG = CurrStats.Minutes / CurrStats.G
                            CurrStats.PPG = CurrStats.Points / CurrStats.G
                            CurrStats.APG = CurrStats.Assists / CurrStats.G
                            CurrStats.ORPG = CurrStats.ORebs / CurrStats.G
                            CurrStats.dRPG = CurrStats.DRebs / CurrStats.G
                            ' RPG uses combined rebounds, so it equals ORPG plus dRPG.
                            CurrStats.RPG = (CurrStats.ORebs + CurrStats.DRebs) / CurrStats.G
                            CurrStats.SPG = CurrStats.Steals / CurrStats.G
                            CurrStats.BPG = CurrStats.Blocks / CurrStats.G
                            CurrStats.TOPG = CurrStats.Turnovers / CurrStats.G
                        End If

                        ' A disqualification is counted only at exactly 5 fouls.
                        If mStats(iTeam, i).Fouls = 5 Then
                            CurrStats.DQ = CurrStats.DQ + 1
                        End If


                        ' Each category at 10 or more counts once. Exactly two makes a
                        ' double-double. Three or more counts as both a double-double and a
                        ' triple-double, so 12 pts, 10 reb, 11 ast adds one to each. The player's
                        ' career totals in PlayerList rise alongside the season or tournament
                        ' totals.
                        If mStats(iTeam, i).Points >= 10 Then DublDubs = DublDubs + 1
                        ' Rebounds count as a single category on the combined total, so 6
                        ' offensive and 4 defensive reach 10.
                        If mStats(iTeam, i).DRebs + mStats(iTeam, i).ORebs >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Assists >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Steals >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Blocks >= 10 Then DublDubs = DublDubs + 1

                        ' The two branches are exclusive, so a triple-double adds one
                        ' double-double, not two. Steals and blocks count as categories too, so 10
                        ' points with 10 steals makes a double-double.
                        If DublDubs = 2 Then
                            CurrStats.DoubleDoubles = CurrStats.DoubleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles + 1
                        ElseIf DublDubs >= 3 Then
                            CurrStats.DoubleDoubles = CurrStats.DoubleDoubles + 1
                            CurrStats.TripleDoubles = CurrStats.TripleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).TripleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).TripleDoubles + 1
                        End If
                        ' Shot location attempts and makes are kept in 16 zones, each added to its
                        ' running total.
                        For j = 1 To 16
                            ' Each zone is read with GetFGLocA or GetFGLocM and written back with
                            ' the matching setter, which takes the value first and the zone
                            ' second.
                            CurrStats.SetFGLocA(CurrStats.GetFGLocA(j) + mStats(iTeam, i).FGLocA(j), j)
                            CurrStats.SetFGLocM(CurrStats.GetFGLocM(j) + mStats(iTeam, i).FGLocM(j), j)
                        Next j

                        ' Touches and the on-floor and off-floor counts are summed without any
                        ' per-game average.
                        CurrStats.Touches = CurrStats.Touches + mStats(iTeam, i).Touches
                        CurrStats.OnFloor = CurrStats.OnFloor + mStats(iTeam, i).OnFloor
                        CurrStats.OffFloor = CurrStats.OffFloor + mStats(iTeam, i).OffFloor

                        ' The defensive counts below are plain running totals. No rate such as
                        ' stops per drive is stored here.
                        CurrStats.DrivesFaced = CurrStats.DrivesFaced + mStats(iTeam, i).DrivesFaced
                        CurrStats.DrivesStopped = CurrStats.DrivesStopped + mStats(iTeam, i).DrivesStopped

                        CurrStats.ShotsFaced = CurrStats.ShotsFaced + mStats(iTeam, i).ShotsFaced
                        CurrStats.PointsAllowed = CurrStats.PointsAllowed + mStats(iTeam, i).PointsAllowed
                        CurrStats.TOForced = CurrStats.TOForced + mStats(iTeam, i).TOForced

                        ' Charges and technicals are summed the same way.
                        CurrStats.Charges = CurrStats.Charges + mStats(iTeam, i).Charges
                        CurrStats.Techs = CurrStats.Techs + mStats(iTeam, i).Techs

                        ' The weekly and monthly scores use the same weighting as player of the
                        ' game: points x2 + assists + rebounds + steals x2 + blocks x2.
                        PlayerList.Item(mPlayers(iTeam, i).PlayerID).WeekScore = PlayerList.Item(mPlayers(iTeam, i).PlayerID).WeekScore + ((mStats(iTeam, i).Points * 2) + mStats(iTeam, i).Assists + mStats(iTeam, i).ORebs + mStats(iTeam, i).DRebs _
                   + (mStats(iTeam, i).Steals * 2) + (mStats(iTeam, i).Blocks * 2))

                        ' The monthly score gets the same per-game amount as the weekly one. A
                        ' player with 20 pts, 8 reb, 3 ast, 2 stl and 1 blk adds 57 to both.
                        PlayerList.Item(mPlayers(iTeam, i).PlayerID).MonthScore = PlayerList.Item(mPlayers(iTeam, i).PlayerID).MonthScore + ((mStats(iTeam, i).Points * 2) + mStats(iTeam, i).Assists + mStats(iTeam, i).ORebs + mStats(iTeam, i).DRebs _
         + (mStats(iTeam, i).Steals * 2) + (mStats(iTeam, i).Blocks * 2))
                        ' Clearing the local reference does not remove the entry from
                        ' CurrentStatsList. The next player's entry is fetched again at the top of
                        ' the loop.
                        CurrStats = Nothing
                    Next i
                Next iTeam

                ' Home and away splits are kept here alongside total wins and losses. The
                ' head-to-head counts are stored per opponent team ID.
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    ' Only this branch records home and away splits. The tournament branches below
                    ' update only Wins, Losses and the head-to-head counts.
                    TeamList.Item(mTeam(0).TeamID).Wins = TeamList.Item(mTeam(0).TeamID).Wins + 1
                    TeamList.Item(mTeam(1).TeamID).Losses = TeamList.Item(mTeam(1).TeamID).Losses + 1
                    TeamList.Item(mTeam(0).TeamID).HomeWins = TeamList.Item(mTeam(0).TeamID).HomeWins + 1
                    TeamList.Item(mTeam(1).TeamID).AwayLosses = TeamList.Item(mTeam(1).TeamID).AwayLosses + 1
                    ' SetvsTeamW takes the new count first and the opponent's TeamID second.
                    ' GetvsTeamW reads the current count against that opponent, so this line adds
                    ' one win against mTeam(1).
                    TeamList.Item(mTeam(0).TeamID).SetvsTeamW(TeamList.Item(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                    TeamList.Item(mTeam(1).TeamID).SetvsTeamL(TeamList.Item(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                Else
                    TeamList.Item(mTeam(1).TeamID).Wins = TeamList.Item(mTeam(1).TeamID).Wins + 1
                    ' A visitor win is recorded as AwayWins for the visitor and HomeLosses for the
                    ' home team.
                    TeamList.Item(mTeam(0).TeamID).Losses = TeamList.Item(mTeam(0).TeamID).Losses + 1
                    TeamList.Item(mTeam(1).TeamID).AwayWins = TeamList.Item(mTeam(1).TeamID).AwayWins + 1
                    TeamList.Item(mTeam(0).TeamID).HomeLosses = TeamList.Item(mTeam(0).TeamID).HomeLosses + 1
                    ' The head-to-head counts are swapped to match, giving the visitor a win
                    ' against mTeam(0).
                    TeamList.Item(mTeam(1).TeamID).SetvsTeamW(TeamList.Item(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                    TeamList.Item(mTeam(0).TeamID).SetvsTeamL(TeamList.Item(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                End If
                ' WinPct is stored as wins per thousand, so 15-5 gives 750. Both teams have just
                ' received a win or a loss, so Wins + Losses is at least 1 here.
                TeamList.Item(mTeam(0).TeamID).WinPct = (TeamList.Item(mTeam(0).TeamID).Wins / (TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses)) * 1000
                TeamList.Item(mTeam(1).TeamID).WinPct = (TeamList.Item(mTeam(1).TeamID).Wins / (TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses)) * 1000

                ' Conference results count only when both teams share a ConferenceID, the date is
                ' strictly between 239 and 309, and the conference abbreviation is not "Ind".
                If TeamList.Item(mTeam(0).TeamID).ConferenceID = TeamList.Item(mTeam(1).TeamID).ConferenceID And (League.GameDate > 239 And League.GameDate < 309) And ConferenceList.Item(TeamList.Item(mTeam(0).TeamID).ConferenceID).GetConfAbbrev <> "Ind" Then
                    ' Inside the conference test, the same home-lead rule decides which team gets
                    ' the conference win.
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        TeamList.Item(mTeam(0).TeamID).ConfWins = TeamList.Item(mTeam(0).TeamID).ConfWins + 1
                        TeamList.Item(mTeam(1).TeamID).ConfLosses = TeamList.Item(mTeam(1).TeamID).ConfLosses + 1
                    Else
                        ' An equal score gives the conference win to the visitor.
                        TeamList.Item(mTeam(1).TeamID).ConfWins = TeamList.Item(mTeam(1).TeamID).ConfWins + 1
                        TeamList.Item(mTeam(0).TeamID).ConfLosses = TeamList.Item(mTeam(0).TeamID).ConfLosses + 1
                    End If
                End If
                If Tournament = True Then
                    ' Each tournament number is recorded only on its own fixed date, paired one to
                    ' one in this chain. A game with a matching TourneyNum on any other date
                    ' records nothing. The winner's team ID and score are always passed first, and
                    ' the tournament number is passed through.
                    If TourneyNum = 1 And League.GameDate = 203 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            ' UpdateDB takes the winner's ID, the loser's ID, the tournament
                            ' number, the winner's score and the loser's score, in that order.
                            UpdateDB(GameHomeID, GameVisitorID, 1, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            ' A tie also takes this branch, so the visitor is passed as the
                            ' winner.
                            UpdateDB(GameVisitorID, GameHomeID, 1, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 2 And League.GameDate = 204 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            ' Tournaments 2, 3 and 9 all share date 204. Each still needs its own
                            ' TourneyNum, so a single game fires at most one branch.
                            UpdateDB(GameHomeID, GameVisitorID, 2, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 2, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 3 And League.GameDate = 204 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            UpdateDB(GameHomeID, GameVisitorID, 3, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 3, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 4 And League.GameDate = 207 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            ' Tournaments 4 and 10 share date 207.
                            UpdateDB(GameHomeID, GameVisitorID, 4, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 4, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 5 And League.GameDate = 211 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            ' Tournaments 5 and 11 share date 211.
                            UpdateDB(GameHomeID, GameVisitorID, 5, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 5, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 6 And League.GameDate = 225 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            ' Tournaments 6 and 12 share date 225.
                            UpdateDB(GameHomeID, GameVisitorID, 6, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 6, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 7 And League.GameDate = 232 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            ' Tournaments 7 and 13 share date 232.
                            UpdateDB(GameHomeID, GameVisitorID, 7, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 7, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 8 And League.GameDate = 239 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            ' Tournaments 8 and 14 fall on date 239. The conference test above
                            ' needs a date strictly above 239, so these games never count as
                            ' conference results.
                            UpdateDB(GameHomeID, GameVisitorID, 8, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 8, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 9 And League.GameDate = 204 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            UpdateDB(GameHomeID, GameVisitorID, 9, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 9, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 10 And League.GameDate = 207 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            UpdateDB(GameHomeID, GameVisitorID, 10, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 10, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 11 And League.GameDate = 211 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            UpdateDB(GameHomeID, GameVisitorID, 11, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 11, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 12 And League.GameDate = 225 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            UpdateDB(GameHomeID, GameVisitorID, 12, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 12, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 13 And League.GameDate = 232 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            UpdateDB(GameHomeID, GameVisitorID, 13, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 13, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If
                    ElseIf TourneyNum = 14 And League.GameDate = 239 Then
                        If mWorking.ScoreHome > mWorking.ScoreAway Then
                            UpdateDB(GameHomeID, GameVisitorID, 14, mWorking.ScoreHome, mWorking.ScoreAway)
                        Else
                            UpdateDB(GameVisitorID, GameHomeID, 14, mWorking.ScoreAway, mWorking.ScoreHome)
                        End If

                    End If
                End If

            ElseIf GamePlayType = 2 Or GamePlayType = 5 Then
                ' Types 2 and 5 add to TourneyStatsList with TournamentID 1. Weekly and monthly
                ' totals and home/away splits are not updated for these games.
                PlayerList.Item(POP).PlayerOfGame = PlayerList.Item(POP).PlayerOfGame + 1

                ' Both sides and every roster slot are processed, and this game is added to each
                ' player's tournament entry rather than the season one.
                For iTeam = 0 To 1
                    For i = 1 To mTeam(iTeam).NumPlayers
                        ' The entry is found by PlayerID, so one entry per player collects the
                        ' games from every tournament branch.
                        Dim CurrStats As clsStat = TourneyStatsList.Item(mPlayers(iTeam, i).PlayerID)

                        ' TournamentID is overwritten on every game, so the stats row carries the
                        ' ID of the last tournament branch that touched it.
                        CurrStats.TournamentID = 1

                        DublDubs = 0


                        ' Minutes and GamesPlayedIn follow the season rules, but no WeekG or
                        ' MonthG count is kept here.
                        If mStats(iTeam, i).SecondsPlayed > 0 Then
                            mStats(iTeam, i).GamesPlayedIn = 1
                            If mStats(iTeam, i).SecondsPlayed > 60 Then
                                CurrStats.Minutes = CurrStats.Minutes + Int(mStats(iTeam, i).SecondsPlayed / 60)
                            Else
                                CurrStats.Minutes = CurrStats.Minutes + 1
                            End If
                        End If

                        ' G and GS are added only to the tournament entry. This branch does not
                        ' touch the player's CurrentStatsList entry.
                        CurrStats.G = CurrStats.G + mStats(iTeam, i).GamesPlayedIn
                        CurrStats.GS = CurrStats.GS + mStats(iTeam, i).GamesStarted
                        CurrStats.FGA = CurrStats.FGA + mStats(iTeam, i).FGA
                        CurrStats.FGM = CurrStats.FGM + mStats(iTeam, i).FGM
                        ' Shooting percentages are rebuilt from the tournament entry's own totals,
                        ' so they reflect only the games added to it.
                        If CurrStats.FGA > 0 Then
                            CurrStats.FGPct = CurrStats.FGM / CurrStats.FGA
                        Else
                            CurrStats.FGPct = 0
                        End If

                        CurrStats.FTA = CurrStats.FTA + mStats(iTeam, i).FTA
                        CurrStats.FTM = CurrStats.FTM + mStats(iTeam, i).FTM
                        If CurrStats.FTA > 0 Then
                            CurrStats.FTPct = CurrStats.FTM / CurrStats.FTA
                        Else
                            CurrStats.FTPct = 0
                        End If

                        CurrStats.FG3PA = CurrStats.FG3PA + mStats(iTeam, i).FGA3
                        CurrStats.FG3PM = CurrStats.FG3PM + mStats(iTeam, i).FGM3
                        If CurrStats.FG3PA > 0 Then
                            CurrStats.FG3PPct = CurrStats.FG3PM / CurrStats.FG3PA
                        Else
                            CurrStats.FG3PPct = 0
                        End If
                        CurrStats.Points = CurrStats.Points + mStats(iTeam, i).Points
                        CurrStats.Assists = CurrStats.Assists + mStats(iTeam, i).Assists
                        CurrStats.ORebs = CurrStats.ORebs + mStats(iTeam, i).ORebs
                        CurrStats.DRebs = CurrStats.DRebs + mStats(iTeam, i).DRebs
                        CurrStats.Steals = CurrStats.Steals + mStats(iTeam, i).Steals
                        CurrStats.Blocks = CurrStats.Blocks + mStats(iTeam, i).Blocks
                        CurrStats.Turnovers = CurrStats.Turnovers + mStats(iTeam, i).Turnovers
                        CurrStats.Fouls = CurrStats.Fouls + mStats(iTeam, i).Fouls

                        ' Averages divide by the tournament entry's G, not by the player's season
                        ' games.
                        If CurrStats.G > 0 Then
                            CurrStats.MPG = CurrStats.Minutes / CurrStats.G
                            CurrStats.PPG = CurrStats.Points / CurrStats.G
                            CurrStats.APG = CurrStats.Assists / CurrStats.G
                            CurrStats.ORPG = CurrStats.ORebs / CurrStats.G
                            CurrStats.dRPG = CurrStats.DRebs / CurrStats.G
                            CurrStats.RPG = (CurrStats.ORebs + CurrStats.DRebs) / CurrStats.G
                            CurrStats.SPG = CurrStats.Steals / CurrStats.G
                            CurrStats.BPG = CurrStats.Blocks / CurrStats.G
                            CurrStats.TOPG = CurrStats.Turnovers / CurrStats.G
                        End If

                        ' Disqualifications use the same exactly-5 rule as the season branch.
                        If mStats(iTeam, i).Fouls = 5 Then
                            CurrStats.DQ = CurrStats.DQ + 1
                        End If


                        If mStats(iTeam, i).Points >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).DRebs + mStats(iTeam, i).ORebs >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Assists >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Steals >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Blocks >= 10 Then DublDubs = DublDubs + 1

                        ' Tournament double-doubles rise both in this entry and in the player's
                        ' career counts in PlayerList, as in the season branch.
                        If DublDubs = 2 Then
                            CurrStats.DoubleDoubles = CurrStats.DoubleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles + 1
                        ElseIf DublDubs >= 3 Then
                            CurrStats.DoubleDoubles = CurrStats.DoubleDoubles + 1
                            CurrStats.TripleDoubles = CurrStats.TripleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).TripleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).TripleDoubles + 1
                        End If
                        ' Shot zones 1 to 16 are added into the tournament entry.
                        For j = 1 To 16
                            CurrStats.SetFGLocA(CurrStats.GetFGLocA(j) + mStats(iTeam, i).FGLocA(j), j)
                            CurrStats.SetFGLocM(CurrStats.GetFGLocM(j) + mStats(iTeam, i).FGLocM(j), j)
                        Next j

                        CurrStats.Touches = CurrStats.Touches + mStats(iTeam, i).Touches
                        CurrStats.OnFloor = CurrStats.OnFloor + mStats(iTeam, i).OnFloor
                        CurrStats.OffFloor = CurrStats.OffFloor + mStats(iTeam, i).OffFloor

                        CurrStats.DrivesFaced = CurrStats.DrivesFaced + mStats(iTeam, i).DrivesFaced
                        CurrStats.DrivesStopped = CurrStats.DrivesStopped + mStats(iTeam, i).DrivesStopped

                        CurrStats.ShotsFaced = CurrStats.ShotsFaced + mStats(iTeam, i).ShotsFaced
                        CurrStats.PointsAllowed = CurrStats.PointsAllowed + mStats(iTeam, i).PointsAllowed
                        CurrStats.TOForced = CurrStats.TOForced + mStats(iTeam, i).TOForced


                        CurrStats.Charges = CurrStats.Charges + mStats(iTeam, i).Charges
                        CurrStats.Techs = CurrStats.Techs + mStats(iTeam, i).Techs


                        ' Only the local reference is cleared here. The entry itself stays in
                        ' TourneyStatsList.
                        CurrStats = Nothing
                    Next i
                Next iTeam

                ' Tournament games add to Wins, Losses and head-to-head counts, but not to home or
                ' away splits or conference records.
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList.Item(mTeam(0).TeamID).Wins = TeamList.Item(mTeam(0).TeamID).Wins + 1
                    TeamList.Item(mTeam(1).TeamID).Losses = TeamList.Item(mTeam(1).TeamID).Losses + 1
                    TeamList.Item(mTeam(0).TeamID).SetvsTeamW(TeamList.Item(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                    TeamList.Item(mTeam(1).TeamID).SetvsTeamL(TeamList.Item(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                Else
                    TeamList.Item(mTeam(1).TeamID).Wins = TeamList.Item(mTeam(1).TeamID).Wins + 1
                    TeamList.Item(mTeam(0).TeamID).Losses = TeamList.Item(mTeam(0).TeamID).Losses + 1
                    TeamList.Item(mTeam(1).TeamID).SetvsTeamW(TeamList.Item(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                    TeamList.Item(mTeam(0).TeamID).SetvsTeamL(TeamList.Item(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                End If
                ' Wins and Losses are the same fields the season branch uses, so this WinPct
                ' includes tournament results.
                TeamList.Item(mTeam(0).TeamID).WinPct = (TeamList.Item(mTeam(0).TeamID).Wins / (TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses)) * 1000
                TeamList.Item(mTeam(1).TeamID).WinPct = (TeamList.Item(mTeam(1).TeamID).Wins / (TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses)) * 1000

                ' Only a game on date 338 crowns a champion. It adds team and coach championships
                ' and records the result under 90, winner first.
                If League.GameDate = 338 Then
                    ' A home lead takes the title, and an equal score gives it to the visitor, as
                    ' in every win split here.
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        ' The title is credited through GameHomeID and GameVisitorID, the IDs
                        ' captured on entry, and the coach is again taken from slot 1 of that
                        ' team.
                        TeamList.Item(GameHomeID).TeamChampionships = TeamList.Item(GameHomeID).TeamChampionships + 1
                        CoachList.Item(TeamList.Item(GameHomeID).GetCoachID(1)).Championships = CoachList.Item(TeamList.Item(GameHomeID).GetCoachID(1)).Championships + 1
                        ' Result code 90 is passed in the tournament-number position of UpdateDB.
                        UpdateDB(GameHomeID, GameVisitorID, 90, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        TeamList.Item(GameVisitorID).TeamChampionships = TeamList.Item(GameVisitorID).TeamChampionships + 1
                        CoachList.Item(TeamList.Item(GameVisitorID).GetCoachID(1)).Championships = CoachList.Item(TeamList.Item(GameVisitorID).GetCoachID(1)).Championships + 1
                        UpdateDB(GameVisitorID, GameHomeID, 90, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                End If
            ElseIf GamePlayType = 31 Or GamePlayType = 61 Then
                ' Types 31 and 61 add to TourneyStatsList with TournamentID 2.
                PlayerList.Item(POP).PlayerOfGame = PlayerList.Item(POP).PlayerOfGame + 1

                ' This branch repeats the steps of the 2 and 5 branch with TournamentID 2. A
                ' change to the stat rules has to be made in every branch separately.
                For iTeam = 0 To 1
                    For i = 1 To mTeam(iTeam).NumPlayers
                        Dim CurrStats As clsStat = TourneyStatsList.Item(mPlayers(iTeam, i).PlayerID)

                        CurrStats.TournamentID = 2

                        DublDubs = 0


                        ' The same time rules apply: any time on the floor counts as a game, and
                        ' minutes round down, with at least one minute credited.
                        If mStats(iTeam, i).SecondsPlayed > 0 Then
                            mStats(iTeam, i).GamesPlayedIn = 1
                            If mStats(iTeam, i).SecondsPlayed > 60 Then
                                CurrStats.Minutes = CurrStats.Minutes + Int(mStats(iTeam, i).SecondsPlayed / 60)
                            Else
                                CurrStats.Minutes = CurrStats.Minutes + 1
                            End If
                        End If

                        CurrStats.G = CurrStats.G + mStats(iTeam, i).GamesPlayedIn
                        CurrStats.GS = CurrStats.GS + mStats(iTeam, i).GamesStarted
                        CurrStats.FGA = CurrStats.FGA + mStats(iTeam, i).FGA
                        CurrStats.FGM = CurrStats.FGM + mStats(iTeam, i).FGM
                        If CurrStats.FGA > 0 Then
                            CurrStats.FGPct = CurrStats.FGM / CurrStats.FGA
                        Else
                            CurrStats.FGPct = 0
                        End If

                        CurrStats.FTA = CurrStats.FTA + mStats(iTeam, i).FTA
                        CurrStats.FTM = CurrStats.FTM + mStats(iTeam, i).FTM
                        If CurrStats.FTA > 0 Then
                            CurrStats.FTPct = CurrStats.FTM / CurrStats.FTA
                        Else
                            CurrStats.FTPct = 0
                        End If

                        CurrStats.FG3PA = CurrStats.FG3PA + mStats(iTeam, i).FGA3
                        CurrStats.FG3PM = CurrStats.FG3PM + mStats(iTeam, i).FGM3
                        If CurrStats.FG3PA > 0 Then
                            CurrStats.FG3PPct = CurrStats.FG3PM / CurrStats.FG3PA
                        Else
                            CurrStats.FG3PPct = 0
                        End If
                        CurrStats.Points = CurrStats.Points + mStats(iTeam, i).Points
                        CurrStats.Assists = CurrStats.Assists + mStats(iTeam, i).Assists
                        CurrStats.ORebs = CurrStats.ORebs + mStats(iTeam, i).ORebs
                        CurrStats.DRebs = CurrStats.DRebs + mStats(iTeam, i).DRebs
                        CurrStats.Steals = CurrStats.Steals + mStats(iTeam, i).Steals
                        CurrStats.Blocks = CurrStats.Blocks + mStats(iTeam, i).Blocks
                        CurrStats.Turnovers = CurrStats.Turnovers + mStats(iTeam, i).Turnovers
                        CurrStats.Fouls = CurrStats.Fouls + mStats(iTeam, i).Fouls

                        ' Averages use the tournament entry's combined G.
                        If CurrStats.G > 0 Then
                            CurrStats.MPG = CurrStats.Minutes / CurrStats.G
                            CurrStats.PPG = CurrStats.Points / CurrStats.G
                            CurrStats.APG = CurrStats.Assists / CurrStats.G
                            CurrStats.ORPG = CurrStats.ORebs / CurrStats.G
                            CurrStats.dRPG = CurrStats.DRebs / CurrStats.G
                            CurrStats.RPG = (CurrStats.ORebs + CurrStats.DRebs) / CurrStats.G
                            CurrStats.SPG = CurrStats.Steals / CurrStats.G
                            CurrStats.BPG = CurrStats.Blocks / CurrStats.G
                            CurrStats.TOPG = CurrStats.Turnovers / CurrStats.G
                        End If

                        If mStats(iTeam, i).Fouls = 5 Then
                            CurrStats.DQ = CurrStats.DQ + 1
                        End If


                        If mStats(iTeam, i).Points >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).DRebs + mStats(iTeam, i).ORebs >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Assists >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Steals >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Blocks >= 10 Then DublDubs = DublDubs + 1

                        ' Career double-doubles and triple-doubles in PlayerList also rise here.
                        If DublDubs = 2 Then
                            CurrStats.DoubleDoubles = CurrStats.DoubleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles + 1
                        ElseIf DublDubs >= 3 Then
                            CurrStats.DoubleDoubles = CurrStats.DoubleDoubles + 1
                            CurrStats.TripleDoubles = CurrStats.TripleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).TripleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).TripleDoubles + 1
                        End If
                        For j = 1 To 16
                            CurrStats.SetFGLocA(CurrStats.GetFGLocA(j) + mStats(iTeam, i).FGLocA(j), j)
                            CurrStats.SetFGLocM(CurrStats.GetFGLocM(j) + mStats(iTeam, i).FGLocM(j), j)
                        Next j

                        CurrStats.Touches = CurrStats.Touches + mStats(iTeam, i).Touches
                        CurrStats.OnFloor = CurrStats.OnFloor + mStats(iTeam, i).OnFloor
                        CurrStats.OffFloor = CurrStats.OffFloor + mStats(iTeam, i).OffFloor

                        CurrStats.DrivesFaced = CurrStats.DrivesFaced + mStats(iTeam, i).DrivesFaced
                        CurrStats.DrivesStopped = CurrStats.DrivesStopped + mStats(iTeam, i).DrivesStopped

                        CurrStats.ShotsFaced = CurrStats.ShotsFaced + mStats(iTeam, i).ShotsFaced
                        CurrStats.PointsAllowed = CurrStats.PointsAllowed + mStats(iTeam, i).PointsAllowed
                        CurrStats.TOForced = CurrStats.TOForced + mStats(iTeam, i).TOForced


                        CurrStats.Charges = CurrStats.Charges + mStats(iTeam, i).Charges
                        CurrStats.Techs = CurrStats.Techs + mStats(iTeam, i).Techs


                        CurrStats = Nothing
                    Next i
                Next iTeam

                ' Results again update only Wins, Losses and head-to-head counts.
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList.Item(mTeam(0).TeamID).Wins = TeamList.Item(mTeam(0).TeamID).Wins + 1
                    TeamList.Item(mTeam(1).TeamID).Losses = TeamList.Item(mTeam(1).TeamID).Losses + 1
                    TeamList.Item(mTeam(0).TeamID).SetvsTeamW(TeamList.Item(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                    TeamList.Item(mTeam(1).TeamID).SetvsTeamL(TeamList.Item(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                Else
                    TeamList.Item(mTeam(1).TeamID).Wins = TeamList.Item(mTeam(1).TeamID).Wins + 1
                    TeamList.Item(mTeam(0).TeamID).Losses = TeamList.Item(mTeam(0).TeamID).Losses + 1
                    TeamList.Item(mTeam(1).TeamID).SetvsTeamW(TeamList.Item(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                    TeamList.Item(mTeam(0).TeamID).SetvsTeamL(TeamList.Item(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                End If
                TeamList.Item(mTeam(0).TeamID).WinPct = (TeamList.Item(mTeam(0).TeamID).Wins / (TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses)) * 1000
                TeamList.Item(mTeam(1).TeamID).WinPct = (TeamList.Item(mTeam(1).TeamID).Wins / (TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses)) * 1000

                ' A game on date 334 records this title for the team and coach and sends the
                ' result under 91, winner first.
                If League.GameDate = 334 Then
                    ' Date 334 is also the title date for types 33 and 63. Each branch credits
                    ' only its own title field, because the branch is chosen by type.
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        ' TeamSecondTournChamps is credited for the team, and SecondTournChamps
                        ' for its coach in slot 1.
                        TeamList.Item(GameHomeID).TeamSecondTournChamps = TeamList.Item(GameHomeID).TeamSecondTournChamps + 1
                        CoachList.Item(TeamList.Item(GameHomeID).GetCoachID(1)).SecondTournChamps = CoachList.Item(TeamList.Item(GameHomeID).GetCoachID(1)).SecondTournChamps + 1
                        ' Result code 91 marks this title in UpdateDB, with the winner first.
                        UpdateDB(GameHomeID, GameVisitorID, 91, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        TeamList.Item(GameVisitorID).TeamSecondTournChamps = TeamList.Item(GameVisitorID).TeamSecondTournChamps + 1
                        CoachList.Item(TeamList.Item(GameVisitorID).GetCoachID(1)).SecondTournChamps = CoachList.Item(TeamList.Item(GameVisitorID).GetCoachID(1)).SecondTournChamps + 1
                        UpdateDB(GameVisitorID, GameHomeID, 91, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                End If

            ElseIf GamePlayType = 32 Or GamePlayType = 62 Then
                ' Types 32 and 62 add to TourneyStatsList with TournamentID 3.
                PlayerList.Item(POP).PlayerOfGame = PlayerList.Item(POP).PlayerOfGame + 1

                ' These steps match the other tournament branches, tagged with TournamentID 3.
                For iTeam = 0 To 1
                    For i = 1 To mTeam(iTeam).NumPlayers
                        Dim CurrStats As clsStat = TourneyStatsList.Item(mPlayers(iTeam, i).PlayerID)

                        CurrStats.TournamentID = 3

                        DublDubs = 0


                        If mStats(iTeam, i).SecondsPlayed > 0 Then
                            mStats(iTeam, i).GamesPlayedIn = 1
                            If mStats(iTeam, i).SecondsPlayed > 60 Then
                                CurrStats.Minutes = CurrStats.Minutes + Int(mStats(iTeam, i).SecondsPlayed / 60)
                            Else
                                CurrStats.Minutes = CurrStats.Minutes + 1
                            End If
                        End If

                        CurrStats.G = CurrStats.G + mStats(iTeam, i).GamesPlayedIn
                        CurrStats.GS = CurrStats.GS + mStats(iTeam, i).GamesStarted
                        CurrStats.FGA = CurrStats.FGA + mStats(iTeam, i).FGA
                        CurrStats.FGM = CurrStats.FGM + mStats(iTeam, i).FGM
                        If CurrStats.FGA > 0 Then
                            CurrStats.FGPct = CurrStats.FGM / CurrStats.FGA
                        Else
                            CurrStats.FGPct = 0
                        End If

                        CurrStats.FTA = CurrStats.FTA + mStats(iTeam, i).FTA
                        CurrStats.FTM = CurrStats.FTM + mStats(iTeam, i).FTM
                        If CurrStats.FTA > 0 Then
                            CurrStats.FTPct = CurrStats.FTM / CurrStats.FTA
                        Else
                            CurrStats.FTPct = 0
                        End If

                        CurrStats.FG3PA = CurrStats.FG3PA + mStats(iTeam, i).FGA3
                        CurrStats.FG3PM = CurrStats.FG3PM + mStats(iTeam, i).FGM3
                        If CurrStats.FG3PA > 0 Then
                            CurrStats.FG3PPct = CurrStats.FG3PM / CurrStats.FG3PA
                        Else
                            CurrStats.FG3PPct = 0
                        End If
                        CurrStats.Points = CurrStats.Points + mStats(iTeam, i).Points
                        CurrStats.Assists = CurrStats.Assists + mStats(iTeam, i).Assists
                        CurrStats.ORebs = CurrStats.ORebs + mStats(iTeam, i).ORebs
                        CurrStats.DRebs = CurrStats.DRebs + mStats(iTeam, i).DRebs
                        CurrStats.Steals = CurrStats.Steals + mStats(iTeam, i).Steals
                        CurrStats.Blocks = CurrStats.Blocks + mStats(iTeam, i).Blocks
                        CurrStats.Turnovers = CurrStats.Turnovers + mStats(iTeam, i).Turnovers
                        CurrStats.Fouls = CurrStats.Fouls + mStats(iTeam, i).Fouls

                        ' Averages divide by the tournament entry's combined G, as in the other
                        ' tournament branches.
                        If CurrStats.G > 0 Then
                            CurrStats.MPG = CurrStats.Minutes / CurrStats.G
                            CurrStats.PPG = CurrStats.Points / CurrStats.G
                            CurrStats.APG = CurrStats.Assists / CurrStats.G
                            CurrStats.ORPG = CurrStats.ORebs / CurrStats.G
                            CurrStats.dRPG = CurrStats.DRebs / CurrStats.G
                            CurrStats.RPG = (CurrStats.ORebs + CurrStats.DRebs) / CurrStats.G
                            CurrStats.SPG = CurrStats.Steals / CurrStats.G
                            CurrStats.BPG = CurrStats.Blocks / CurrStats.G
                            CurrStats.TOPG = CurrStats.Turnovers / CurrStats.G
                        End If

                        If mStats(iTeam, i).Fouls = 5 Then
                            CurrStats.DQ = CurrStats.DQ + 1
                        End If


                        If mStats(iTeam, i).Points >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).DRebs + mStats(iTeam, i).ORebs >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Assists >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Steals >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Blocks >= 10 Then DublDubs = DublDubs + 1

                        If DublDubs = 2 Then
                            CurrStats.DoubleDoubles = CurrStats.DoubleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles + 1
                        ElseIf DublDubs >= 3 Then
                            CurrStats.DoubleDoubles = CurrStats.DoubleDoubles + 1
                            CurrStats.TripleDoubles = CurrStats.TripleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).TripleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).TripleDoubles + 1
                        End If
                        For j = 1 To 16
                            CurrStats.SetFGLocA(CurrStats.GetFGLocA(j) + mStats(iTeam, i).FGLocA(j), j)
                            CurrStats.SetFGLocM(CurrStats.GetFGLocM(j) + mStats(iTeam, i).FGLocM(j), j)
                        Next j

                        CurrStats.Touches = CurrStats.Touches + mStats(iTeam, i).Touches
                        CurrStats.OnFloor = CurrStats.OnFloor + mStats(iTeam, i).OnFloor
                        CurrStats.OffFloor = CurrStats.OffFloor + mStats(iTeam, i).OffFloor

                        CurrStats.DrivesFaced = CurrStats.DrivesFaced + mStats(iTeam, i).DrivesFaced
                        CurrStats.DrivesStopped = CurrStats.DrivesStopped + mStats(iTeam, i).DrivesStopped

                        CurrStats.ShotsFaced = CurrStats.ShotsFaced + mStats(iTeam, i).ShotsFaced
                        CurrStats.PointsAllowed = CurrStats.PointsAllowed + mStats(iTeam, i).PointsAllowed
                        CurrStats.TOForced = CurrStats.TOForced + mStats(iTeam, i).TOForced


                        CurrStats.Charges = CurrStats.Charges + mStats(iTeam, i).Charges
                        CurrStats.Techs = CurrStats.Techs + mStats(iTeam, i).Techs


                        CurrStats = Nothing
                    Next i
                Next iTeam

                ' The win split follows the other tournament branches.
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList.Item(mTeam(0).TeamID).Wins = TeamList.Item(mTeam(0).TeamID).Wins + 1
                    TeamList.Item(mTeam(1).TeamID).Losses = TeamList.Item(mTeam(1).TeamID).Losses + 1
                    TeamList.Item(mTeam(0).TeamID).SetvsTeamW(TeamList.Item(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                    TeamList.Item(mTeam(1).TeamID).SetvsTeamL(TeamList.Item(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                Else
                    TeamList.Item(mTeam(1).TeamID).Wins = TeamList.Item(mTeam(1).TeamID).Wins + 1
                    TeamList.Item(mTeam(0).TeamID).Losses = TeamList.Item(mTeam(0).TeamID).Losses + 1
                    TeamList.Item(mTeam(1).TeamID).SetvsTeamW(TeamList.Item(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                    TeamList.Item(mTeam(0).TeamID).SetvsTeamL(TeamList.Item(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                End If
                TeamList.Item(mTeam(0).TeamID).WinPct = (TeamList.Item(mTeam(0).TeamID).Wins / (TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses)) * 1000
                TeamList.Item(mTeam(1).TeamID).WinPct = (TeamList.Item(mTeam(1).TeamID).Wins / (TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses)) * 1000

                ' A game on date 333 records this title for the team and coach and sends the
                ' result under 92, winner first.
                If League.GameDate = 333 Then
                    ' This title date, 333, differs from the 334 used by types 31, 61, 33 and 63.
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        ' TeamThirdTournChamps is credited for the team, and ThirdTournChamps for
                        ' its coach in slot 1.
                        TeamList.Item(GameHomeID).TeamThirdTournChamps = TeamList.Item(GameHomeID).TeamThirdTournChamps + 1
                        CoachList.Item(TeamList.Item(GameHomeID).GetCoachID(1)).ThirdTournChamps = CoachList.Item(TeamList.Item(GameHomeID).GetCoachID(1)).ThirdTournChamps + 1
                        ' Result code 92 marks this title, with the winner first.
                        UpdateDB(GameHomeID, GameVisitorID, 92, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        TeamList.Item(GameVisitorID).TeamThirdTournChamps = TeamList.Item(GameVisitorID).TeamThirdTournChamps + 1
                        CoachList.Item(TeamList.Item(GameVisitorID).GetCoachID(1)).ThirdTournChamps = CoachList.Item(TeamList.Item(GameVisitorID).GetCoachID(1)).ThirdTournChamps + 1
                        UpdateDB(GameVisitorID, GameHomeID, 92, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                End If

            ElseIf GamePlayType = 33 Or GamePlayType = 63 Then
                ' Types 33 and 63 add to TourneyStatsList with TournamentID 4.
                PlayerList.Item(POP).PlayerOfGame = PlayerList.Item(POP).PlayerOfGame + 1

                ' The steps again match the other tournament branches, tagged with TournamentID 4.
                For iTeam = 0 To 1
                    For i = 1 To mTeam(iTeam).NumPlayers
                        Dim CurrStats As clsStat = TourneyStatsList.Item(mPlayers(iTeam, i).PlayerID)

                        CurrStats.TournamentID = 4

                        DublDubs = 0


                        If mStats(iTeam, i).SecondsPlayed > 0 Then
                            mStats(iTeam, i).GamesPlayedIn = 1
                            If mStats(iTeam, i).SecondsPlayed > 60 Then
                                CurrStats.Minutes = CurrStats.Minutes + Int(mStats(iTeam, i).SecondsPlayed / 60)
                            Else
                                CurrStats.Minutes = CurrStats.Minutes + 1
                            End If
                        End If

                        CurrStats.G = CurrStats.G + mStats(iTeam, i).GamesPlayedIn
                        CurrStats.GS = CurrStats.GS + mStats(iTeam, i).GamesStarted
                        CurrStats.FGA = CurrStats.FGA + mStats(iTeam, i).FGA
                        CurrStats.FGM = CurrStats.FGM + mStats(iTeam, i).FGM
                        If CurrStats.FGA > 0 Then
                            CurrStats.FGPct = CurrStats.FGM / CurrStats.FGA
                        Else
                            CurrStats.FGPct = 0
                        End If

                        CurrStats.FTA = CurrStats.FTA + mStats(iTeam, i).FTA
                        CurrStats.FTM = CurrStats.FTM + mStats(iTeam, i).FTM
                        If CurrStats.FTA > 0 Then
                            CurrStats.FTPct = CurrStats.FTM / CurrStats.FTA
                        Else
                            CurrStats.FTPct = 0
                        End If

                        CurrStats.FG3PA = CurrStats.FG3PA + mStats(iTeam, i).FGA3
                        CurrStats.FG3PM = CurrStats.FG3PM + mStats(iTeam, i).FGM3
                        If CurrStats.FG3PA > 0 Then
                            CurrStats.FG3PPct = CurrStats.FG3PM / CurrStats.FG3PA
                        Else
                            CurrStats.FG3PPct = 0
                        End If
                        CurrStats.Points = CurrStats.Points + mStats(iTeam, i).Points
                        CurrStats.Assists = CurrStats.Assists + mStats(iTeam, i).Assists
                        CurrStats.ORebs = CurrStats.ORebs + mStats(iTeam, i).ORebs
                        CurrStats.DRebs = CurrStats.DRebs + mStats(iTeam, i).DRebs
                        CurrStats.Steals = CurrStats.Steals + mStats(iTeam, i).Steals
                        CurrStats.Blocks = CurrStats.Blocks + mStats(iTeam, i).Blocks
                        CurrStats.Turnovers = CurrStats.Turnovers + mStats(iTeam, i).Turnovers
                        CurrStats.Fouls = CurrStats.Fouls + mStats(iTeam, i).Fouls

                        If CurrStats.G > 0 Then
                            CurrStats.MPG = CurrStats.Minutes / CurrStats.G
                            CurrStats.PPG = CurrStats.Points / CurrStats.G
                            CurrStats.APG = CurrStats.Assists / CurrStats.G
                            CurrStats.ORPG = CurrStats.ORebs / CurrStats.G
                            CurrStats.dRPG = CurrStats.DRebs / CurrStats.G
                            CurrStats.RPG = (CurrStats.ORebs + CurrStats.DRebs) / CurrStats.G
                            CurrStats.SPG = CurrStats.Steals / CurrStats.G
                            CurrStats.BPG = CurrStats.Blocks / CurrStats.G
                            CurrStats.TOPG = CurrStats.Turnovers / CurrStats.G
                        End If

                        If mStats(iTeam, i).Fouls = 5 Then
                            CurrStats.DQ = CurrStats.DQ + 1
                        End If


                        If mStats(iTeam, i).Points >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).DRebs + mStats(iTeam, i).ORebs >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Assists >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Steals >= 10 Then DublDubs = DublDubs + 1
                        If mStats(iTeam, i).Blocks >= 10 Then DublDubs = DublDubs + 1

                        If DublDubs = 2 Then
                            CurrStats.DoubleDoubles = CurrStats.DoubleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles + 1
                        ElseIf DublDubs >= 3 Then
                            CurrStats.DoubleDoubles = CurrStats.DoubleDoubles + 1
                            CurrStats.TripleDoubles = CurrStats.TripleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).DoubleDoubles + 1
                            PlayerList.Item(mPlayers(iTeam, i).PlayerID).TripleDoubles = PlayerList.Item(mPlayers(iTeam, i).PlayerID).TripleDoubles + 1
                        End If
                        For j = 1 To 16
                            CurrStats.SetFGLocA(CurrStats.GetFGLocA(j) + mStats(iTeam, i).FGLocA(j), j)
                            CurrStats.SetFGLocM(CurrStats.GetFGLocM(j) + mStats(iTeam, i).FGLocM(j), j)
                        Next j

                        CurrStats.Touches = CurrStats.Touches + mStats(iTeam, i).Touches
                        CurrStats.OnFloor = CurrStats.OnFloor + mStats(iTeam, i).OnFloor
                        CurrStats.OffFloor = CurrStats.OffFloor + mStats(iTeam, i).OffFloor

                        CurrStats.DrivesFaced = CurrStats.DrivesFaced + mStats(iTeam, i).DrivesFaced
                        CurrStats.DrivesStopped = CurrStats.DrivesStopped + mStats(iTeam, i).DrivesStopped

                        CurrStats.ShotsFaced = CurrStats.ShotsFaced + mStats(iTeam, i).ShotsFaced
                        CurrStats.PointsAllowed = CurrStats.PointsAllowed + mStats(iTeam, i).PointsAllowed
                        CurrStats.TOForced = CurrStats.TOForced + mStats(iTeam, i).TOForced


                        CurrStats.Charges = CurrStats.Charges + mStats(iTeam, i).Charges
                        CurrStats.Techs = CurrStats.Techs + mStats(iTeam, i).Techs


                        CurrStats = Nothing
                    Next i
                Next iTeam

                ' Only Wins, Losses and head-to-head counts change for these types.
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList.Item(mTeam(0).TeamID).Wins = TeamList.Item(mTeam(0).TeamID).Wins + 1
                    TeamList.Item(mTeam(1).TeamID).Losses = TeamList.Item(mTeam(1).TeamID).Losses + 1
                    TeamList.Item(mTeam(0).TeamID).SetvsTeamW(TeamList.Item(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                    TeamList.Item(mTeam(1).TeamID).SetvsTeamL(TeamList.Item(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                Else
                    TeamList.Item(mTeam(1).TeamID).Wins = TeamList.Item(mTeam(1).TeamID).Wins + 1
                    TeamList.Item(mTeam(0).TeamID).Losses = TeamList.Item(mTeam(0).TeamID).Losses + 1
                    TeamList.Item(mTeam(1).TeamID).SetvsTeamW(TeamList.Item(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID) + 1, mTeam(0).TeamID)
                    TeamList.Item(mTeam(0).TeamID).SetvsTeamL(TeamList.Item(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID) + 1, mTeam(1).TeamID)
                End If
                TeamList.Item(mTeam(0).TeamID).WinPct = (TeamList.Item(mTeam(0).TeamID).Wins / (TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses)) * 1000
                TeamList.Item(mTeam(1).TeamID).WinPct = (TeamList.Item(mTeam(1).TeamID).Wins / (TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses)) * 1000

                ' A game on date 334 records this title for the team and coach and sends the
                ' result under 93, winner first.
                If League.GameDate = 334 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        ' TeamFourthTournChamps is credited for the team, and FourthTournChamps
                        ' for its coach in slot 1.
                        TeamList.Item(GameHomeID).TeamFourthTournChamps = TeamList.Item(GameHomeID).TeamFourthTournChamps + 1
                        CoachList.Item(TeamList.Item(GameHomeID).GetCoachID(1)).FourthTournChamps = CoachList.Item(TeamList.Item(GameHomeID).GetCoachID(1)).FourthTournChamps + 1
                        ' Result code 93 marks this title, with the winner first.
                        UpdateDB(GameHomeID, GameVisitorID, 93, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        TeamList.Item(GameVisitorID).TeamFourthTournChamps = TeamList.Item(GameVisitorID).TeamFourthTournChamps + 1
                        CoachList.Item(TeamList.Item(GameVisitorID).GetCoachID(1)).FourthTournChamps = CoachList.Item(TeamList.Item(GameVisitorID).GetCoachID(1)).FourthTournChamps + 1
                        UpdateDB(GameVisitorID, GameHomeID, 93, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                End If
            End If
            ' The flag is set before the story is queued, so the game counts as finished even if
            ' story creation fails.
            mWorking.EndGameCalled = True
            ' Every type outside 1 to 99 has already returned above, so this test always passes
            ' when reached. The story is made with the same date and GamePlayedID that were given
            ' to the game rows.
            If GamePlayType > 0 And GamePlayType < 100 Then
                MakeGameStory(League.GameDate, GamePlayedID)
            End If

            ' Progress is signalled only after a game of type 1 to 99 has been fully processed.
            ' The early returns above leave it unchanged.
            g_iProgress = 1
        End If
    End Sub

End Class
