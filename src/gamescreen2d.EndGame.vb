Imports ElectricUI
Imports System.IO

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Closes out a finished game: saves the optional HTML log, picks the player of the game and
    ''' top performers, fills the schedule box score, adds per-player game logs, handles injuries
    ''' and career highs, and updates coach, team and season or tournament totals. mTeam index 0 is
    ''' the home side and index 1 the visitor throughout.
    ''' </summary>
    Private Sub EndGame()

        ' p and s together locate the player of the game: p is the side (0 home, 1 visitor) and s
        ' the roster slot. They are set only inside the four scoring scans and otherwise keep
        ' their Integer default of 0, which is why the lookup afterwards can land on slot 0.
        Dim p As Integer
        ' s is always paired with p; the two are read together only once, to turn the chosen slot
        ' into a PlayerID.
        Dim s As Integer

        Dim TransactionList As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim intCounter As Integer
        ' i walks roster slots from 1 to NumPlayers in every roster loop, and also serves as the
        ' overtime slot index when the schedule row's overtime scores are found.
        Dim i As Integer
        ' j walks the five on-court slots when the final lineup is merged back, and later the 16
        ' shot-location buckets in each stats branch.
        Dim j As Integer
        ' MaxStat holds the best value seen in the current scan. It is reset to 0 before each
        ' scan, so a scan can only pick a player whose value is above 0.
        Dim MaxStat As Integer
        ' tVal is the player-of-the-game weighted value for the player currently being scanned.
        Dim tVal As Integer
        ' Team is the side index 0 or 1 in most loops. The top-performer scans use it as a roster
        ' slot, and the schedule update uses it as a row number whose value ends that loop early.
        Dim Team As Integer
        ' DublDubs counts, for one player at a time, how many categories reached 10 in this game.
        Dim DublDubs As Integer
        ' POTG stores a PlayerID, not a roster slot, so it can be used directly as a key into
        ' PlayerList and in the schedule row.
        Dim POTG As Integer
        ' rowTid is compared against slot numbers 1 to 19 in the regular season branch to decide
        ' which UpdateDB call, if any, is made.
        Dim rowTid As Integer
        ' The six tTopPlayer variables always hold roster slots, from 0 up to NumPlayers, and are
        ' used directly as indices into mPlayers and mStats. Five are declared As Object and
        ' tTopPlayer4 As Integer; each is only ever given Integer values.
        Dim tTopPlayer As Object
        Dim tTopPlayer2 As Object
        Dim tTopPlayer6 As Object
        Dim tTopPlayer3 As Object
        Dim tTopPlayer4 As Integer
        Dim tTopPlayer5 As Object
        ' This first instance is replaced before use, since the log loop creates a new clsGameStat
        ' for every player.
        Dim GameStat As New clsGameStat
        ' hID pairs with mTeam index 0 and vID with index 1; every UpdateDB call passes them in
        ' winner-first order.
        Dim hID As Integer
        Dim vID As Integer

        ' Captured before any processing, so the UpdateDB calls and championship credits use the
        ' IDs the game started with.
        hID = HomeID
        vID = VisitorID

        ' Re-entry guard. The flag is set only at the very end, after every total has been
        ' changed, so a second call after completion does not count the game twice.
        If mWorking.EndGameCalled = True Then Exit Sub

        ' UpdateLineupStats runs after the guard but before the game type is tested, so it also
        ' runs for types that leave the method right below without recording anything.
        UpdateLineupStats()

        ' Types 1 to 99 are recorded here. Type 100 hands off to UpdateTournament and AddTMStats
        ' and returns before the flag at the end is set. Every other value returns without
        ' recording anything.
        If GamePlayType > 0 And GamePlayType < 100 Then
            ' Only the HTML log depends on MakeGameLogs; the rest of the type 1 to 99 path runs
            ' the same way either way.
            If League.MakeGameLogs = True Then
                ' The file name is the game date, then the visitor abbreviation, then the home
                ' abbreviation. The same pairing on the same date gives the same name.
                Dim DateString As String = ConvertLogDate(League.GameDate) & "_" & mTeam(1).TeamAbbrev & "_" & mTeam(0).TeamAbbrev & ".html"
                ' CreateDirectory also creates any missing parent folders of the save path.
                If Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\gamelogs") = False Then
                    ' The folder path is built from the running application's directory,
                    ' app\disk\saves, the league's save name and gamelogs. The same string is
                    ' rebuilt for the existence test, the creation and FileOpen, so a change to
                    ' the folder layout has to be made in all three places.
                    Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\gamelogs")
                End If
                ' OpenMode.Output truncates an existing file, so a replayed game overwrites its
                ' log. File number 5 is fixed and is closed right after writing.
                FileOpen(5, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\gamelogs\" & DateString, OpenMode.Output)
                ' The log is a minimal document: an opening html and body tag, the whole
                ' play-by-play text as one printed block, then the closing tags. Each PrintLine
                ' ends with a line break.
                PrintLine(5, "<html>")
                PrintLine(5, "<body>")
                ' sGamePBP is written unescaped inside the body, so any markup it contains is
                ' rendered as HTML.
                PrintLine(5, sGamePBP)
                PrintLine(5, "</body>")
                PrintLine(5, "</html>")
                ' Closing file number 5 right away frees the number for the next game's log, which
                ' opens it again with the same number.
                FileClose(5)
            End If
            ' PSDoevents runs for every type from 1 to 99, after the optional log and before any
            ' stat work.
            PSDoevents()
        ElseIf GamePlayType = 100 Then ' this is a tournament
            ' For type 100 only UpdateTournament and then AddTMStats run. The player-of-the-game
            ' pick, career highs, schedule row, game logs, injuries and records below are not
            ' touched.
            UpdateTournament()
            AddTMStats()
            Exit Sub
        Else
            ' This branch covers 0, negative values and anything above 100; by this point only
            ' UpdateLineupStats has run.
            Exit Sub
        End If

        ' Only types 1 to 99 reach this point. IsDeadball is set before the on-court players are
        ' merged back and read.
        mWorking.IsDeadball = True

        ' Players on the floor at the buzzer are tracked in mInGame and mInGameStats. Copying them
        ' back by PlayerID puts their final values into mPlayers and mStats before anything below
        ' reads those arrays.
        For Team = 0 To 1
            ' Roster slots run from 1 to NumPlayers here and in every later roster loop, so slot 0
            ' is never merged, logged or credited by a loop.
            For i = 1 To mTeam(Team).NumPlayers
                For j = 1 To 5
                    ' Each roster player is compared with all five on-court slots. A player who
                    ' was on the bench at the end matches none and keeps the values already stored
                    ' in mPlayers and mStats.
                    If mPlayers(Team, i).PlayerID = mInGame(Team, j).PlayerID Then
                        ' The whole entry is assigned, so the player record in that roster slot
                        ' takes the on-court version for the rest of the method.
                        mPlayers(Team, i) = mInGame(Team, j)
                        ' The stat line is replaced together with the player record, so everything
                        ' read below for this slot comes from mInGameStats.
                        mStats(Team, i) = mInGameStats(Team, j)
                    End If
                Next j
            Next i
        Next Team

        'Find POTG
        MaxStat = 0
        ' Player of the game: the winning side is scanned first with a plain comparison, then the
        ' losing side at a doubled bar. Any result other than a home win, a tie included, goes to
        ' the branch that treats the visitor as the winner.
        If mWorking.ScoreHome > mWorking.ScoreAway Then
            'first look for home team
            '2 points, 1 orebs, 1 drebs, 1 assists, 2 steals, 2 blocks
            Team = 0
            ' The winning side is scanned from a MaxStat of 0, so its best player with any
            ' positive value becomes the provisional pick before the losing side is looked at.
            For i = 1 To mTeam(Team).NumPlayers
                tVal = 0
                ' Weighting is points x2, rebounds x1, assists x1, steals x2, blocks x2. For 20
                ' pts, 8 reb, 5 ast, 2 stl, 1 blk that is 40+8+5+4+2 = 59. A strict ">" means the
                ' earlier roster index keeps a tie.
                tVal = (mStats(Team, i).Points * 2) + _
                    mStats(Team, i).ORebs + _
                    mStats(Team, i).DRebs + _
                    mStats(Team, i).Assists + _
                    (mStats(Team, i).Steals * 2) + _
                    (mStats(Team, i).Blocks * 2)
                If tVal > MaxStat Then
                    p = Team
                    ' s records the roster slot within side p; only the last change made across
                    ' both scans survives.
                    s = i
                    MaxStat = tVal
                End If
            Next i
            'and now visiting team
            Team = 1
            ' The losing side is tested against whatever MaxStat the first scan left. If nobody on
            ' the winning side had a value above 0, MaxStat is still 0, twice 0 is 0, and any
            ' loser above 0 qualifies.
            For i = 1 To mTeam(Team).NumPlayers
                tVal = 0
                tVal = (mStats(Team, i).Points * 2) + _
                    mStats(Team, i).ORebs + _
                    mStats(Team, i).DRebs + _
                    mStats(Team, i).Assists + _
                    (mStats(Team, i).Steals * 2) + _
                    (mStats(Team, i).Blocks * 2)
                ' The losing side has to clear twice the best winner's value, not just match it.
                ' If the winner's best is 40, a loser needs 81. Once a loser is taken, MaxStat
                ' holds that loser's value, so a later loser needs more than double that (85
                ' raises the bar to 171).
                If tVal > (MaxStat * 2) Then
                    ' p becomes 1 here, which moves the player-of-the-game pick to the losing
                    ' visitor.
                    p = Team
                    s = i
                    MaxStat = tVal
                End If
            Next i
        Else
            'first look for visitor team
            Team = 1
            ' A 70-70 score also lands in this branch, so in that case the visitor side is scanned
            ' with the plain comparison and the home side has to clear the doubled bar.
            For i = 1 To mTeam(Team).NumPlayers
                tVal = 0
                tVal = (mStats(Team, i).Points * 2) + _
                    mStats(Team, i).ORebs + _
                    mStats(Team, i).DRebs + _
                    mStats(Team, i).Assists + _
                    (mStats(Team, i).Steals * 2) + _
                    (mStats(Team, i).Blocks * 2)
                ' On a visitor win the visitor's best becomes the provisional pick, the mirror of
                ' the home-win branch.
                If tVal > MaxStat Then
                    p = Team
                    s = i
                    MaxStat = tVal
                End If
            Next i
            'and now home team
            Team = 0
            ' Mirrors the visitor scan in the home-win branch, with the sides swapped.
            For i = 1 To mTeam(Team).NumPlayers
                tVal = 0
                tVal = (mStats(Team, i).Points * 2) + _
                    mStats(Team, i).ORebs + _
                    mStats(Team, i).DRebs + _
                    mStats(Team, i).Assists + _
                    (mStats(Team, i).Steals * 2) + _
                    (mStats(Team, i).Blocks * 2)
                ' With a visiting best of 35, a home player needs 71 or more to be taken here; 70
                ' is not enough because the test is strictly greater.
                If tVal > (MaxStat * 2) Then
                    p = Team
                    s = i
                    MaxStat = tVal
                End If
            Next i
        End If

        ' p and s start at 0. If no player's value is above 0, the ID is read from mPlayers(0, 0).
        POTG = mPlayers(p, s).PlayerID

        ' Snapshot slots for the running score: half 1 goes to index 5 and half 2 to index 10.
        ' Halves 3 to 7 are overtimes and go to indices 11 to 15, so half 4 (second overtime)
        ' gives 4 - 2 + 10 = 12. Any later period overwrites index 15.
        If mWorking.Half <= 2 Then
            ' The final score goes into the snapshot slot of the period the game ended in. A game
            ' decided in Half 2 writes it to slot 10, and no overtime slot is written by this
            ' step.
            mWorking.HomeScore(mWorking.Half * 5) = mWorking.ScoreHome
            ' The visitor snapshot uses the same slot as the home one, so the two arrays describe
            ' the same moment of the game.
            mWorking.VisitorScore(mWorking.Half * 5) = mWorking.ScoreAway
        ElseIf mWorking.Half <= 7 Then
            ' Half 3, the first overtime, lands in slot 11: 3 - 2 + 10 = 11. Half 7 lands in slot
            ' 15.
            mWorking.HomeScore(mWorking.Half - 2 + 10) = mWorking.ScoreHome
            mWorking.VisitorScore(mWorking.Half - 2 + 10) = mWorking.ScoreAway
        Else
            mWorking.HomeScore(15) = mWorking.ScoreHome
            mWorking.VisitorScore(15) = mWorking.ScoreAway
        End If

        ' Only types 1 to 99 get here, so this test holds for every game that reaches it.
        If GamePlayType > 0 Then
            'Check for records
            For Team = 0 To 1
                ' Every roster slot is checked, including players who did not play; a zero line
                ' never raises a high because the test is strictly greater.
                For i = 1 To mTeam(Team).NumPlayers
                    ' Career single-game highs are raised only when beaten outright. Rebounds are
                    ' offensive plus defensive.
                    If mStats(Team, i).Points > PlayerList.Item(mPlayers(Team, i).PlayerID).HighPoints Then
                        ' Career highs live in PlayerList, keyed by PlayerID, so the roster slot
                        ' only serves to find the ID. A stored HighPoints of 30 is raised by a
                        ' 31-point game but not by another 30.
                        PlayerList.Item(mPlayers(Team, i).PlayerID).HighPoints = mStats(Team, i).Points
                    End If
                    ' Rebounds are compared as one combined total: 4 offensive plus 7 defensive
                    ' gives 11, which is what HighRebounds stores.
                    If (mStats(Team, i).ORebs + mStats(Team, i).DRebs) > PlayerList.Item(mPlayers(Team, i).PlayerID).HighRebounds Then
                        PlayerList.Item(mPlayers(Team, i).PlayerID).HighRebounds = mStats(Team, i).ORebs + mStats(Team, i).DRebs
                    End If
                    ' Assists, steals and blocks each follow the same strictly-greater rule, with
                    ' one independent check per category.
                    If mStats(Team, i).Assists > PlayerList.Item(mPlayers(Team, i).PlayerID).HighAssists Then
                        PlayerList.Item(mPlayers(Team, i).PlayerID).HighAssists = mStats(Team, i).Assists
                    End If
                    If mStats(Team, i).Steals > PlayerList.Item(mPlayers(Team, i).PlayerID).HighSteals Then
                        PlayerList.Item(mPlayers(Team, i).PlayerID).HighSteals = mStats(Team, i).Steals
                    End If
                    If mStats(Team, i).Blocks > PlayerList.Item(mPlayers(Team, i).PlayerID).HighBlocks Then
                        PlayerList.Item(mPlayers(Team, i).PlayerID).HighBlocks = mStats(Team, i).Blocks
                    End If
                Next i
            Next Team
            'get top players
            MaxStat = 0
            ' All six slots are cleared to 0 before the composite scans, so any slot that no scan
            ' assigns stays at roster slot 0.
            tTopPlayer = 0
            tTopPlayer3 = 0
            tTopPlayer4 = 0
            tTopPlayer2 = 0
            tTopPlayer5 = 0
            tTopPlayer6 = 0
            ' The loop variable Team is used here as a player index into the home roster. The
            ' composite is points + assists + rebounds + 3x blocks + 3x steals. For 20 pts, 5 ast,
            ' 8 reb, 1 blk, 2 stl that is 20+5+8+3+6 = 42. Strict ">" keeps the lower index on
            ' ties.
            For Team = 1 To mTeam(0).NumPlayers
                ' This composite is not the player-of-the-game weighting: points count once here
                ' and blocks and steals three times. The order can flip: 10 pts and 4 stl scores
                ' 22 here and 28 there, while 18 pts alone scores 18 here and 36 there.
                If mStats(0, Team).Points + mStats(0, Team).Assists + mStats(0, Team).DRebs + mStats(0, Team).ORebs + (mStats(0, Team).Blocks * 3) + (mStats(0, Team).Steals * 3) > MaxStat Then ' Get tops in all stats
                    MaxStat = mStats(0, Team).Points + mStats(0, Team).Assists + mStats(0, Team).DRebs + mStats(0, Team).ORebs + (mStats(0, Team).Blocks * 3) + (mStats(0, Team).Steals * 3)
                    ' tTopPlayer is a home roster slot, not a PlayerID; the PlayerID is read from
                    ' mPlayers when the line is built.
                    tTopPlayer = Team
                End If
            Next Team
            ' MaxStat is reset so the second scan starts over from 0 rather than from the best
            ' composite.
            MaxStat = 0
            ' Second-best home player: the same composite, skipping whoever is in tTopPlayer. If only
            ' one player scores above 0, this stays 0.
            For Team = 1 To mTeam(0).NumPlayers
                ' Each scan recomputes the full composite for every player instead of reusing
                ' values from the earlier scan.
                If mStats(0, Team).Points + mStats(0, Team).Assists + mStats(0, Team).DRebs + mStats(0, Team).ORebs + (mStats(0, Team).Blocks * 3) + (mStats(0, Team).Steals * 3) > MaxStat Then ' Get tops in all stats
                    ' The exclusion test sits inside the value test, so the top player never
                    ' raises MaxStat in this scan and a lower value can still be taken as second
                    ' best.
                    If Team <> tTopPlayer Then
                        MaxStat = mStats(0, Team).Points + mStats(0, Team).Assists + mStats(0, Team).DRebs + mStats(0, Team).ORebs + (mStats(0, Team).Blocks * 3) + (mStats(0, Team).Steals * 3)
                        tTopPlayer3 = Team
                    End If
                End If
            Next Team
            ' Reset again so the third scan also starts from 0.
            MaxStat = 0
            ' Third-best home player, excluding the first two picks. It goes into tTopPlayer4.
            For Team = 1 To mTeam(0).NumPlayers
                If mStats(0, Team).Points + mStats(0, Team).Assists + mStats(0, Team).DRebs + mStats(0, Team).ORebs + (mStats(0, Team).Blocks * 3) + (mStats(0, Team).Steals * 3) > MaxStat Then
                    ' Example: composites 42, 30, 30 and 12 in roster order give tTopPlayer the
                    ' 42, tTopPlayer3 the first 30 and tTopPlayer4 the second 30, because the
                    ' first 30 is excluded in the third scan.
                    If Team <> tTopPlayer And Team <> tTopPlayer3 Then
                        MaxStat = mStats(0, Team).Points + mStats(0, Team).Assists + mStats(0, Team).DRebs + mStats(0, Team).ORebs + (mStats(0, Team).Blocks * 3) + (mStats(0, Team).Steals * 3)
                        tTopPlayer4 = Team
                    End If
                End If
            Next Team

            ' The visitor scans read index 1 of mTeam, mStats and mPlayers and otherwise match the
            ' three home scans step for step.
            MaxStat = 0
            ' The visitor's top three use the same composite and exclusions, stored in
            ' tTopPlayer2, tTopPlayer5 and tTopPlayer6.
            For Team = 1 To mTeam(1).NumPlayers
                If mStats(1, Team).Points + mStats(1, Team).Assists + mStats(1, Team).DRebs + mStats(1, Team).ORebs + (mStats(1, Team).Blocks * 3) + (mStats(1, Team).Steals * 3) > MaxStat Then ' Get tops in all stats
                    MaxStat = mStats(1, Team).Points + mStats(1, Team).Assists + mStats(1, Team).DRebs + mStats(1, Team).ORebs + (mStats(1, Team).Blocks * 3) + (mStats(1, Team).Steals * 3)
                    ' tTopPlayer2 is the visitor's best composite and fills g_TopPlayers slot 1
                    ' below.
                    tTopPlayer2 = Team
                End If
            Next Team
            MaxStat = 0
            For Team = 1 To mTeam(1).NumPlayers
                If mStats(1, Team).Points + mStats(1, Team).Assists + mStats(1, Team).DRebs + mStats(1, Team).ORebs + (mStats(1, Team).Blocks * 3) + (mStats(1, Team).Steals * 3) > MaxStat Then ' Get tops in all stats
                    If Team <> tTopPlayer2 Then
                        MaxStat = mStats(1, Team).Points + mStats(1, Team).Assists + mStats(1, Team).DRebs + mStats(1, Team).ORebs + (mStats(1, Team).Blocks * 3) + (mStats(1, Team).Steals * 3)
                        ' tTopPlayer5 is the visitor's second pick, excluding tTopPlayer2.
                        tTopPlayer5 = Team
                    End If
                End If
            Next Team
            MaxStat = 0
            For Team = 1 To mTeam(1).NumPlayers
                If mStats(1, Team).Points + mStats(1, Team).Assists + mStats(1, Team).DRebs + mStats(1, Team).ORebs + (mStats(1, Team).Blocks * 3) + (mStats(1, Team).Steals * 3) > MaxStat Then ' Get tops in all stats
                    If Team <> tTopPlayer2 And Team <> tTopPlayer5 Then
                        MaxStat = mStats(1, Team).Points + mStats(1, Team).Assists + mStats(1, Team).DRebs + mStats(1, Team).ORebs + (mStats(1, Team).Blocks * 3) + (mStats(1, Team).Steals * 3)
                        ' tTopPlayer6 is the visitor's third pick, excluding the first two.
                        tTopPlayer6 = Team
                    End If
                End If
            Next Team
            ' g_TopPlayers and g_TopLines slots 1 to 3 hold the visitor's top three and slots 4 to
            ' 6 the home top three. A line always has points. Assists or rebounds are added only
            ' above 4, and blocks or steals only above 1, giving for example "22 Pts, 7 Reb, 2
            ' Stl".
            g_TopPlayers(1) = mPlayers(1, tTopPlayer2).PlayerID
            ' Points are always printed, even when they are 0, so every one of the six lines
            ' starts with a "Pts" figure.
            g_TopLines(1) = CStr(mStats(1, tTopPlayer2).Points) & " Pts"
            ' Thresholds are strict: 5 assists is shown and 4 is not. Parts are appended in a
            ' fixed order of Pts, Ast, Reb, Blk, Stl, each after a comma and a space.
            If mStats(1, tTopPlayer2).Assists > 4 Then
                g_TopLines(1) = g_TopLines(1) & ", " & CStr(mStats(1, tTopPlayer2).Assists) & " Ast"
            End If
            ' Rebounds are summed before the test, so 3 offensive and 2 defensive gives "5 Reb",
            ' while a total of 4 is left out.
            If (mStats(1, tTopPlayer2).ORebs + mStats(1, tTopPlayer2).DRebs) > 4 Then
                g_TopLines(1) = g_TopLines(1) & ", " & CStr((mStats(1, tTopPlayer2).ORebs + mStats(1, tTopPlayer2).DRebs)) & " Reb"
            End If
            ' Blocks and steals share the lower threshold: 2 blocks is shown, 1 is not.
            If mStats(1, tTopPlayer2).Blocks > 1 Then
                g_TopLines(1) = g_TopLines(1) & ", " & CStr(mStats(1, tTopPlayer2).Blocks) & " Blk"
            End If
            If mStats(1, tTopPlayer2).Steals > 1 Then
                g_TopLines(1) = g_TopLines(1) & ", " & CStr(mStats(1, tTopPlayer2).Steals) & " Stl"
            End If
            ' Slot 2 is built the same way from tTopPlayer5, the visitor's second composite pick.
            g_TopPlayers(2) = mPlayers(1, tTopPlayer5).PlayerID
            g_TopLines(2) = CStr(mStats(1, tTopPlayer5).Points) & " Pts"
            If mStats(1, tTopPlayer5).Assists > 4 Then
                g_TopLines(2) = g_TopLines(2) & ", " & CStr(mStats(1, tTopPlayer5).Assists) & " Ast"
            End If
            If (mStats(1, tTopPlayer5).ORebs + mStats(1, tTopPlayer5).DRebs) > 4 Then
                g_TopLines(2) = g_TopLines(2) & ", " & CStr((mStats(1, tTopPlayer5).ORebs + mStats(1, tTopPlayer5).DRebs)) & " Reb"
            End If
            If mStats(1, tTopPlayer5).Blocks > 1 Then
                g_TopLines(2) = g_TopLines(2) & ", " & CStr(mStats(1, tTopPlayer5).Blocks) & " Blk"
            End If
            If mStats(1, tTopPlayer5).Steals > 1 Then
                g_TopLines(2) = g_TopLines(2) & ", " & CStr(mStats(1, tTopPlayer5).Steals) & " Stl"
            End If
            ' Slot 3 takes tTopPlayer6, the visitor's third pick.
            g_TopPlayers(3) = mPlayers(1, tTopPlayer6).PlayerID
            g_TopLines(3) = CStr(mStats(1, tTopPlayer6).Points) & " Pts"
            If mStats(1, tTopPlayer6).Assists > 4 Then
                g_TopLines(3) = g_TopLines(3) & ", " & CStr(mStats(1, tTopPlayer6).Assists) & " Ast"
            End If
            If (mStats(1, tTopPlayer6).ORebs + mStats(1, tTopPlayer6).DRebs) > 4 Then
                g_TopLines(3) = g_TopLines(3) & ", " & CStr((mStats(1, tTopPlayer6).ORebs + mStats(1, tTopPlayer6).DRebs)) & " Reb"
            End If
            If mStats(1, tTopPlayer6).Blocks > 1 Then
                g_TopLines(3) = g_TopLines(3) & ", " & CStr(mStats(1, tTopPlayer6).Blocks) & " Blk"
            End If
            If mStats(1, tTopPlayer6).Steals > 1 Then
                g_TopLines(3) = g_TopLines(3) & ", " & CStr(mStats(1, tTopPlayer6).Steals) & " Stl"
            End If
            ' Slot 4 starts the home block with tTopPlayer, the best home composite.
            g_TopPlayers(4) = mPlayers(0, tTopPlayer).PlayerID
            g_TopLines(4) = CStr(mStats(0, tTopPlayer).Points) & " Pts"
            If mStats(0, tTopPlayer).Assists > 4 Then
                g_TopLines(4) = g_TopLines(4) & ", " & CStr(mStats(0, tTopPlayer).Assists) & " Ast"
            End If
            If (mStats(0, tTopPlayer).ORebs + mStats(0, tTopPlayer).DRebs) > 4 Then
                g_TopLines(4) = g_TopLines(4) & ", " & CStr((mStats(0, tTopPlayer).ORebs + mStats(0, tTopPlayer).DRebs)) & " Reb"
            End If
            If mStats(0, tTopPlayer).Blocks > 1 Then
                g_TopLines(4) = g_TopLines(4) & ", " & CStr(mStats(0, tTopPlayer).Blocks) & " Blk"
            End If
            If mStats(0, tTopPlayer).Steals > 1 Then
                g_TopLines(4) = g_TopLines(4) & ", " & CStr(mStats(0, tTopPlayer).Steals) & " Stl"
            End If
            ' Slot 5 takes tTopPlayer3, the second home pick.
            g_TopPlayers(5) = mPlayers(0, tTopPlayer3).PlayerID
            g_TopLines(5) = CStr(mStats(0, tTopPlayer3).Points) & " Pts"
            If mStats(0, tTopPlayer3).Assists > 4 Then
                g_TopLines(5) = g_TopLines(5) & ", " & CStr(mStats(0, tTopPlayer3).Assists) & " Ast"
            End If
            If (mStats(0, tTopPlayer3).ORebs + mStats(0, tTopPlayer3).DRebs) > 4 Then
                g_TopLines(5) = g_TopLines(5) & ", " & CStr((mStats(0, tTopPlayer3).ORebs + mStats(0, tTopPlayer3).DRebs)) & " Reb"
            End If
            If mStats(0, tTopPlayer3).Blocks > 1 Then
                g_TopLines(5) = g_TopLines(5) & ", " & CStr(mStats(0, tTopPlayer3).Blocks) & " Blk"
            End If
            If mStats(0, tTopPlayer3).Steals > 1 Then
                g_TopLines(5) = g_TopLines(5) & ", " & CStr(mStats(0, tTopPlayer3).Steals) & " Stl"
            End If
            ' Slot 6 takes tTopPlayer4, the third home pick and the one of the six declared As
            ' Integer.
            g_TopPlayers(6) = mPlayers(0, tTopPlayer4).PlayerID
            g_TopLines(6) = CStr(mStats(0, tTopPlayer4).Points) & " Pts"
            If mStats(0, tTopPlayer4).Assists > 4 Then
                g_TopLines(6) = g_TopLines(6) & ", " & CStr(mStats(0, tTopPlayer4).Assists) & " Ast"
            End If
            If (mStats(0, tTopPlayer4).ORebs + mStats(0, tTopPlayer4).DRebs) > 4 Then
                g_TopLines(6) = g_TopLines(6) & ", " & CStr((mStats(0, tTopPlayer4).ORebs + mStats(0, tTopPlayer4).DRebs)) & " Reb"
            End If
            If mStats(0, tTopPlayer4).Blocks > 1 Then
                g_TopLines(6) = g_TopLines(6) & ", " & CStr(mStats(0, tTopPlayer4).Blocks) & " Blk"
            End If
            If mStats(0, tTopPlayer4).Steals > 1 Then
                g_TopLines(6) = g_TopLines(6) & ", " & CStr(mStats(0, tTopPlayer4).Steals) & " Stl"
            End If
            'update ScheduleList
            For Team = 1 To ScheduleList(League.GameDate - 196).Count
                ' ScheduleList is indexed by the game date minus 196, so date 203 reads list 7.
                ' Rows are tried from 1 to Count, and a row matches only when both Home and
                ' Visitor equal this game's teams, so the same two teams with sides reversed do
                ' not match.
                If ScheduleList(League.GameDate - 196).Item(Team).Home = mTeam(0).TeamID And ScheduleList(League.GameDate - 196).Item(Team).Visitor = mTeam(1).TeamID Then
                    ' rowTid is set only here and only when Tournament is true. It keeps its
                    ' default 0 otherwise, and then none of the UpdateDB branches below match.
                    If Tournament = True Then
                        ' The row's TournamentNumber is kept for the UpdateDB branch further down,
                        ' which runs only for types 1 and 4.
                        rowTid = ScheduleList(League.GameDate - 196).Item(Team).TournamentNumber
                    End If
                    ' The top-performer variables are reused for category leaders. Home: tTopPlayer
                    ' holds points, tTopPlayer3 assists, tTopPlayer4 rebounds. Visitor: tTopPlayer2
                    ' holds points, tTopPlayer5 assists, tTopPlayer6 rebounds. A team
                    ' with no one above 0 in a category leaves index 0 in that slot.
                    MaxStat = 0
                    tTopPlayer = 0
                    tTopPlayer3 = 0
                    tTopPlayer4 = 0
                    tTopPlayer2 = 0
                    tTopPlayer5 = 0
                    tTopPlayer6 = 0
                    ' These leaders use one category each, not the composite. Strict greater-than
                    ' keeps the lowest roster slot on ties: two home players with 18 points leave
                    ' the earlier one in tTopPlayer.
                    For i = 1 To mTeam(0).NumPlayers
                        If mStats(0, i).Points > MaxStat Then
                            MaxStat = mStats(0, i).Points
                            tTopPlayer = i
                        End If
                    Next i
                    MaxStat = 0
                    ' The assist leader is chosen separately, so one player can lead both points
                    ' and assists and appear in both places in the row.
                    For i = 1 To mTeam(0).NumPlayers
                        If mStats(0, i).Assists > MaxStat Then
                            MaxStat = mStats(0, i).Assists
                            tTopPlayer3 = i
                        End If
                    Next i
                    MaxStat = 0
                    For i = 1 To mTeam(0).NumPlayers
                        ' The rebound leader is chosen on the sum, so 6 offensive and 3 defensive
                        ' (9) beats 8 defensive alone.
                        If mStats(0, i).ORebs + mStats(0, i).DRebs > MaxStat Then
                            MaxStat = mStats(0, i).ORebs + mStats(0, i).DRebs
                            tTopPlayer4 = i
                        End If
                    Next i
                    MaxStat = 0
                    ' Visitor leaders are found the same way, reading index 1.
                    For i = 1 To mTeam(1).NumPlayers
                        If mStats(1, i).Points > MaxStat Then
                            MaxStat = mStats(1, i).Points
                            tTopPlayer2 = i
                        End If
                    Next i
                    MaxStat = 0
                    For i = 1 To mTeam(1).NumPlayers
                        If mStats(1, i).Assists > MaxStat Then
                            MaxStat = mStats(1, i).Assists
                            tTopPlayer5 = i
                        End If
                    Next i
                    MaxStat = 0
                    For i = 1 To mTeam(1).NumPlayers
                        If mStats(1, i).ORebs + mStats(1, i).DRebs > MaxStat Then
                            MaxStat = mStats(1, i).ORebs + mStats(1, i).DRebs
                            tTopPlayer6 = i
                        End If
                    Next i
                    'Do the schedule list line
                    ScheduleList(League.GameDate - 196).Item(Team).HomeScore = mWorking.ScoreHome
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorScore = mWorking.ScoreAway
                    ScheduleList(League.GameDate - 196).Item(Team).HomeRank = mTeam(0).Rank
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorRank = mTeam(1).Rank
                    ' POTG here is the PlayerID from the doubled-bar scans, the same ID later
                    ' credited with PlayerOfGame.
                    ScheduleList(League.GameDate - 196).Item(Team).POTG = POTG
                    ' Each leader's PlayerID and figure are read through the same roster slot, so
                    ' the player and number stored for a category always belong together. Rebound
                    ' figures are stored as the combined total.
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorHighPointsPlayer = mPlayers(1, tTopPlayer2).PlayerID
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorHighPoints = mStats(1, tTopPlayer2).Points
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorHighReboundsPlayer = mPlayers(1, tTopPlayer6).PlayerID
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorHighRebounds = mStats(1, tTopPlayer6).ORebs + mStats(1, tTopPlayer6).DRebs
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorHighAssistsPlayer = mPlayers(1, tTopPlayer5).PlayerID
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorHighAssists = mStats(1, tTopPlayer5).Assists
                    ScheduleList(League.GameDate - 196).Item(Team).HomeHighPointsPlayer = mPlayers(0, tTopPlayer).PlayerID
                    ScheduleList(League.GameDate - 196).Item(Team).HomeHighPoints = mStats(0, tTopPlayer).Points
                    ScheduleList(League.GameDate - 196).Item(Team).HomeHighReboundsPlayer = mPlayers(0, tTopPlayer4).PlayerID
                    ScheduleList(League.GameDate - 196).Item(Team).HomeHighRebounds = mStats(0, tTopPlayer4).ORebs + mStats(0, tTopPlayer4).DRebs
                    ScheduleList(League.GameDate - 196).Item(Team).HomeHighAssistsPlayer = mPlayers(0, tTopPlayer3).PlayerID
                    ScheduleList(League.GameDate - 196).Item(Team).HomeHighAssists = mStats(0, tTopPlayer3).Assists
                    ' H1 and H2 are cumulative totals at the end of each half, taken from snapshot
                    ' slots 5 and 10.
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorH1 = mWorking.VisitorScore(5)
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorH2 = mWorking.VisitorScore(10)
                    ' Overtime is stored as the cumulative score after the last overtime played,
                    ' not the points scored in overtime. The scan stops at the first unused slot
                    ' and takes the one before it. This depends on unused slots holding 0. If all
                    ' of 11 to 15 are nonzero, the loop ends without setting VisitorOT.
                    If mWorking.VisitorScore(11) <> 0 Then
                        ' Example: after one overtime only slot 11 is nonzero, the scan finds 0 at
                        ' 12 and stores slot 11; after two overtimes it stops at 13 and stores
                        ' slot 12.
                        For i = 11 To 15
                            If mWorking.VisitorScore(i) = 0 Then
                                ScheduleList(League.GameDate - 196).Item(Team).VisitorOT = mWorking.VisitorScore(i - 1)
                                Exit For
                            End If
                        Next i
                    End If
                    ' Home halves use the same slots 5 and 10 as the visitor, so both sides in the
                    ' row describe the same moments of the game.
                    ScheduleList(League.GameDate - 196).Item(Team).HomeH1 = mWorking.HomeScore(5)
                    ScheduleList(League.GameDate - 196).Item(Team).HomeH2 = mWorking.HomeScore(10)
                    ' Same rule as the visitor: the cumulative score from the last nonzero
                    ' overtime slot, found at the first 0 from index 11 on.
                    If mWorking.HomeScore(11) <> 0 Then
                        ' Example: home slots holding 88 at 11 and 0 at 12 store 88 as HomeOT.
                        For i = 11 To 15
                            If mWorking.HomeScore(i) = 0 Then
                                ScheduleList(League.GameDate - 196).Item(Team).HomeOT = mWorking.HomeScore(i - 1)
                                Exit For
                            End If
                        Next i
                    End If
                    ' Each slot is passed with its own index, so increment 5 receives the
                    ' end-of-first-half snapshot, and increments 1 to 4 and 6 to 9 take whatever
                    ' values those snapshot slots hold.
                    For i = 1 To 9
                        ScheduleList(League.GameDate - 196).Item(Team).SetHomeInc(mWorking.HomeScore(i), i)
                        ScheduleList(League.GameDate - 196).Item(Team).SetVisitorInc(mWorking.VisitorScore(i), i)
                    Next i
                    ' Slot 10 gets the final score, not HomeScore(10), so it already includes any
                    ' overtime. Slots 1 to 9 come straight from the snapshot arrays.
                    ScheduleList(League.GameDate - 196).Item(Team).SetHomeInc(mWorking.ScoreHome, 10)
                    ' Together with slots 1 to 9 this gives ten increments per side, the last one
                    ' always the final score.
                    ScheduleList(League.GameDate - 196).Item(Team).SetVisitorInc(mWorking.ScoreAway, 10)
                    ' Lead changes, ties and the four team extras are copied as they stand at the
                    ' buzzer; nothing here recomputes them.
                    ScheduleList(League.GameDate - 196).Item(Team).LeadChanges = mWorking.LeadChanges
                    ScheduleList(League.GameDate - 196).Item(Team).Ties = mWorking.Ties
                    ScheduleList(League.GameDate - 196).Item(Team).HomePointsInPaint = mTeam(0).PointsInPaint
                    ScheduleList(League.GameDate - 196).Item(Team).HomeSecondChancePoints = mTeam(0).SecondChancePoints
                    ScheduleList(League.GameDate - 196).Item(Team).HomeFastBreakPoints = mTeam(0).FastBreakPoints
                    ScheduleList(League.GameDate - 196).Item(Team).HomeBiggestLead = mTeam(0).BiggestLead
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorPointsInPaint = mTeam(1).PointsInPaint
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorSecondChancePoints = mTeam(1).SecondChancePoints
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorFastBreakPoints = mTeam(1).FastBreakPoints
                    ScheduleList(League.GameDate - 196).Item(Team).VisitorBiggestLead = mTeam(1).BiggestLead
                    ' Setting the loop counter to Count makes Next step past the end, so only the
                    ' first row matching both team IDs is filled.
                    Team = ScheduleList(League.GameDate - 196).Count ' Exit your loop here
                End If
            Next Team
            'Store Gamestat
            For Team = 0 To 1
                ' Every roster slot gets a game log entry, including players with no court time,
                ' whose entry carries 0 minutes.
                For i = 1 To mTeam(Team).NumPlayers
                    ' A new instance per player, so each entry added to a player's list is a
                    ' separate object.
                    GameStat = New clsGameStat
                    GameStat.PlayerID = mPlayers(Team, i).PlayerID
                    ' Stored with the same minus-196 offset used for the ScheduleList index, so
                    ' date 210 is stored as 14.
                    GameStat.GameDate = League.GameDate - 196
                    ' GamePlayedID is also the ID passed to MakeGameStory at the end, so the log
                    ' entries and the story refer to the same game.
                    GameStat.SetGameID(GamePlayedID)
                    GameStat.SetTeam(mTeam(Team).SchoolName)
                    GameStat.TeamID = mTeam(Team).TeamID
                    ' Team and opponent follow the player's own side, while HomeID and VisitorID
                    ' below are the same on every entry of this game.
                    If Team = 0 Then
                        GameStat.SetOpponent(mTeam(1).SchoolName)
                        GameStat.OpponentID = mTeam(1).TeamID
                    Else
                        GameStat.SetOpponent(mTeam(0).SchoolName)
                        GameStat.OpponentID = mTeam(0).TeamID
                    End If
                    GameStat.HomeID = mTeam(0).TeamID
                    GameStat.VisitorID = mTeam(1).TeamID
                    ' Minutes: over 60 seconds rounds down to whole minutes, 1 to 60 seconds
                    ' counts as 1, and 0 seconds stays 0. For example, 125 s gives 2 and 45 s
                    ' gives 1.
                    If mStats(Team, i).SecondsPlayed > 60 Then
                        ' Int truncates: 119 seconds gives 1.98 minutes, stored as 1. Exactly 60
                        ' seconds fails this test and falls to the next branch, which also gives
                        ' 1.
                        GameStat.Minutes = Int(mStats(Team, i).SecondsPlayed / 60)
                    ElseIf mStats(Team, i).SecondsPlayed > 0 Then
                        GameStat.Minutes = 1
                    Else
                        GameStat.Minutes = 0
                    End If
                    ' Shooting counts are copied one for one; the three-point fields FG3PA and
                    ' FG3PM take FGA3 and FGM3.
                    GameStat.FGA = mStats(Team, i).FGA
                    GameStat.FGM = mStats(Team, i).FGM
                    GameStat.FTA = mStats(Team, i).FTA
                    GameStat.FTM = mStats(Team, i).FTM
                    GameStat.FG3PA = mStats(Team, i).FGA3
                    GameStat.FG3PM = mStats(Team, i).FGM3
                    GameStat.Points = mStats(Team, i).Points
                    GameStat.ORebs = mStats(Team, i).ORebs
                    GameStat.DRebs = mStats(Team, i).DRebs
                    GameStat.Assists = mStats(Team, i).Assists
                    GameStat.Steals = mStats(Team, i).Steals
                    GameStat.Blocks = mStats(Team, i).Blocks
                    GameStat.Turnovers = mStats(Team, i).Turnovers
                    GameStat.Fouls = mStats(Team, i).Fouls
                    ' PlusMinus takes the OnFloor stat unchanged.
                    GameStat.PlusMinus = mStats(Team, i).OnFloor
                    GameStat.Position = mPlayers(Team, i).Position
                    ' Starter and Rookie are only ever set to True here. Otherwise they keep
                    ' whatever a new clsGameStat starts with.
                    If mStats(Team, i).GamesStarted = 1 Then GameStat.Starter = True
                    ' Experience 0 marks the player as a rookie in this entry.
                    If mPlayers(Team, i).Experience = 0 Then GameStat.Rookie = True
                    ' StartingPosition is copied for every player, starter or not.
                    GameStat.StartingPosition = mStats(Team, i).StartingPosition
                    ' The entry is appended, so each finished game adds one item to the player's
                    ' list. PlayerList is looked up by PlayerID.
                    PlayerList.Item(mPlayers(Team, i).PlayerID).clsGameStatsList.Add(GameStat)
                Next i
            Next Team
            'Check for injuries
            For Team = 0 To 1
                ' Injuries are handled after the logs, so a player's entry for this game is
                ' recorded whether or not he is hurt afterwards.
                For i = 1 To mTeam(Team).NumPlayers
                    ' Endurance at 0 forces an injury only while InjuryID is below 51. A player at
                    ' 0 endurance with a higher InjuryID falls through to the normal post-game
                    ' roll below.
                    If mPlayers(Team, i).Rating_Endurance = 0 And mPlayers(Team, i).InjuryID < 51 Then
                        ' AssignInjury takes the side and roster slot rather than the PlayerID.
                        AssignInjury(Team, i)
                    Else
                        ' Only a player with no remaining injury time gets a post-game injury
                        ' roll, so an existing injury is not replaced.
                        If PlayerList.Item(mPlayers(Team, i).PlayerID).TimeInjured = 0 Then 'make sure he isn't already injured
                            ' PostGameInjury is the roll; AssignPostGameInjury runs only when it
                            ' returns True.
                            If PostGameInjury(Team, i) = True Then AssignPostGameInjury(Team, i)
                        End If
                    End If
                Next i
            Next Team
            ' Runs after the game logs and career highs above have been updated for both teams.
            CheckForRecords()
            'Team Stats
            'Update WL REcords
            If mWorking.ScoreHome > mWorking.ScoreAway Then
                'home team won
                CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).CoachWins += 1
                ' Coaching records use coach slot 1 of each team. A tied score falls to the Else
                ' branch and is counted as a visitor win.
                CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).CoachLosses += 1
            Else
                CoachList.Item(TeamList.Item(mTeam(1).TeamID).GetCoachID(1)).CoachWins += 1
                CoachList.Item(TeamList.Item(mTeam(0).TeamID).GetCoachID(1)).CoachLosses += 1
            End If
            ' UpdateTeamStats runs for every type from 1 to 99, after the coach records and before
            ' the type-specific branches below.
            UpdateTeamStats()
        End If

        ' Types 1 and 4 count toward the season stat list, home/away splits, conference records
        ' and weekly or monthly awards. The tournament branches below use TourneyStatsList with
        ' TournamentID 1 to 4 and none of those extras.
        If GamePlayType = 1 Or GamePlayType = 4 Then  'Regular Season Game
            'Update player of the game
            PlayerList.Item(POTG).PlayerOfGame += 1
            intCounter = League.SeasonID
            ' UpdatePlayerIntangibles is called only for these two types, before the season stats
            ' are added.
            UpdatePlayerIntangibles()
            'Players and Stats record
            For Team = 0 To 1
                For i = 1 To mTeam(Team).NumPlayers
                    ' The record is looked up in CurrentStatsList by PlayerID and changed through
                    ' gStat; the tournament branches do the same with TourneyStatsList.
                    Dim gStat As clsStat = CurrentStatsList.Item(mPlayers(Team, i).PlayerID)
                    ' Cleared per player so one player's category count never carries into the
                    ' next.
                    DublDubs = 0
                    If mStats(Team, i).SecondsPlayed > 0 Then
                        ' GamesPlayedIn is set only when the player had court time, so G below
                        ' grows only for players who actually played.
                        mStats(Team, i).GamesPlayedIn = 1
                        ' Same minutes rule as the game log: 125 seconds adds 2 and 30 seconds
                        ' adds 1. There is no 0 case here because this code runs only when seconds
                        ' are above 0.
                        If mStats(Team, i).SecondsPlayed > 60 Then
                            gStat.Minutes += Int(mStats(Team, i).SecondsPlayed / 60)
                        Else
                            gStat.Minutes += 1
                        End If
                        ' Weekly and monthly games played count only regular season appearances
                        ' with court time.
                        PlayerList.Item(mPlayers(Team, i).PlayerID).WeekG += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).MonthG += 1
                    End If
                    gStat.G += mStats(Team, i).GamesPlayedIn
                    ' GS adds GamesStarted directly, while the game log only tests it for exactly
                    ' 1.
                    gStat.GS += mStats(Team, i).GamesStarted
                    gStat.FGA += mStats(Team, i).FGA
                    gStat.FGM += mStats(Team, i).FGM
                    ' Percentages are recomputed from the running totals, not from this game
                    ' alone, for example 45 of 100 gives 0.45. A zero attempt count gives 0
                    ' instead of dividing.
                    If gStat.FGA > 0 Then gStat.FGPct = gStat.FGM / gStat.FGA Else gStat.FGPct = 0
                    ' Free-throw and three-point percentages follow the same running-total rule;
                    ' 30 made of 40 attempts gives 0.75.
                    gStat.FTA += mStats(Team, i).FTA
                    gStat.FTM += mStats(Team, i).FTM
                    If gStat.FTA > 0 Then gStat.FTPct = gStat.FTM / gStat.FTA Else gStat.FTPct = 0
                    gStat.FG3PA += mStats(Team, i).FGA3
                    gStat.FG3PM += mStats(Team, i).FGM3
                    If gStat.FG3PA > 0 Then gStat.FG3PPct = gStat.FG3PM / gStat.FG3PA Else gStat.FG3PPct = 0
                    gStat.Points += mStats(Team, i).Points
                    gStat.Assists += mStats(Team, i).Assists
                    gStat.ORebs += mStats(Team, i).ORebs
                    gStat.DRebs += mStats(Team, i).DRebs
                    gStat.Steals += mStats(Team, i).Steals
                    gStat.Blocks += mStats(Team, i).Blocks
                    gStat.Turnovers += mStats(Team, i).Turnovers
                    gStat.Fouls += mStats(Team, i).Fouls
                    ' Averages are redone from totals over G. While G is 0, the old averages are
                    ' left untouched.
                    If gStat.G > 0 Then
                        ' Example: 300 minutes and 120 points over 10 games give MPG 30 and PPG
                        ' 12.
                        gStat.MPG = gStat.Minutes / gStat.G
                        gStat.PPG = gStat.Points / gStat.G
                        gStat.APG = gStat.Assists / gStat.G
                        gStat.ORPG = gStat.ORebs / gStat.G
                        gStat.dRPG = gStat.DRebs / gStat.G
                        ' RPG uses the combined total, so 20 offensive and 50 defensive over 10
                        ' games give 7.
                        gStat.RPG = (gStat.ORebs + gStat.DRebs) / gStat.G
                        gStat.SPG = gStat.Steals / gStat.G
                        gStat.BPG = gStat.Blocks / gStat.G
                        gStat.TOPG = gStat.Turnovers / gStat.G
                    End If
                    ' A disqualification counts only when fouls equal exactly 5.
                    If mStats(Team, i).Fouls = 5 Then gStat.DQ += 1
                    ' DublDubs counts categories at 10 or more. Exactly 2 is a double-double. Three
                    ' or more counts as both a triple-double and a double-double, so 12 pts, 11
                    ' reb, 10 ast adds 1 to each.
                    If mStats(Team, i).Points >= 10 Then DublDubs += 1
                    ' Rebounds count as one category on the combined total, so 4 offensive and 6
                    ' defensive reach 10.
                    If mStats(Team, i).ORebs + mStats(Team, i).DRebs >= 10 Then DublDubs += 1
                    If mStats(Team, i).Assists >= 10 Then DublDubs += 1
                    If mStats(Team, i).Steals >= 10 Then DublDubs += 1
                    If mStats(Team, i).Blocks >= 10 Then DublDubs += 1
                    ' Double- and triple-doubles are also added to the career totals in
                    ' PlayerList, not only to the season record.
                    If DublDubs = 2 Then
                        gStat.DoubleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).DoubleDoubles += 1
                    ElseIf DublDubs >= 3 Then
                        gStat.DoubleDoubles += 1
                        gStat.TripleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).DoubleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).TripleDoubles += 1
                    End If
                    ' Shot-location attempts and makes are kept in 16 buckets and added bucket by
                    ' bucket to the season totals.
                    For j = 1 To 16
                        ' Each bucket is read through GetFGLocA or GetFGLocM, increased by this
                        ' game's value and written back through the setter with the same index.
                        gStat.SetFGLocA(gStat.GetFGLocA(j) + mStats(Team, i).FGLocA(j), j)
                        gStat.SetFGLocM(gStat.GetFGLocM(j) + mStats(Team, i).FGLocM(j), j)
                    Next j
                    ' These counters are plain sums; no per-game average is recomputed for them.
                    gStat.Touches += mStats(Team, i).Touches
                    ' OnFloor is summed here, and the same per-game value is what the game log
                    ' stores as PlusMinus.
                    gStat.OnFloor += mStats(Team, i).OnFloor
                    gStat.OffFloor += mStats(Team, i).OffFloor
                    gStat.DrivesFaced += mStats(Team, i).DrivesFaced
                    gStat.DrivesStopped += mStats(Team, i).DrivesStopped
                    gStat.ShotsFaced += mStats(Team, i).ShotsFaced
                    gStat.PointsAllowed += mStats(Team, i).PointsAllowed
                    gStat.TOForced += mStats(Team, i).TOForced
                    gStat.Charges += mStats(Team, i).Charges
                    gStat.Techs += mStats(Team, i).Techs
                    ' Weekly and monthly award scores use the same weighting as player of the
                    ' game, points x2 + assists + rebounds + steals x2 + blocks x2. They grow only
                    ' in regular season games.
                    PlayerList.Item(mPlayers(Team, i).PlayerID).WeekScore += (mStats(Team, i).Points * 2) + (mStats(Team, i).Assists) + mStats(Team, i).ORebs + mStats(Team, i).DRebs + (mStats(Team, i).Steals * 2) + (mStats(Team, i).Blocks * 2)
                    ' Example: 20 pts, 5 ast, 8 reb, 2 stl and 1 blk add 59 to both WeekScore and
                    ' MonthScore.
                    PlayerList.Item(mPlayers(Team, i).PlayerID).MonthScore += (mStats(Team, i).Points * 2) + (mStats(Team, i).Assists) + mStats(Team, i).ORebs + mStats(Team, i).DRebs + (mStats(Team, i).Steals * 2) + (mStats(Team, i).Blocks * 2)
                Next i
            Next Team
            ' A tie again counts as a visitor win, matching the coach records.
            If mWorking.ScoreHome > mWorking.ScoreAway Then
                TeamList.Item(mTeam(0).TeamID).Wins += 1
                TeamList.Item(mTeam(1).TeamID).Losses += 1
                ' Home and away splits are kept only for these game types. The tournament branches
                ' update overall and head-to-head records only.
                TeamList.Item(mTeam(0).TeamID).HomeWins += 1
                TeamList.Item(mTeam(1).TeamID).AwayLosses += 1
                ' Head-to-head counts are stored per opponent TeamID: read the current count, add
                ' 1, write it back.
                TeamList.Item(mTeam(0).TeamID).SetvsTeamW((TeamList.Item(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID)) + 1, mTeam(1).TeamID)
                TeamList.Item(mTeam(1).TeamID).SetvsTeamL((TeamList.Item(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID)) + 1, mTeam(0).TeamID)
            Else
                TeamList.Item(mTeam(1).TeamID).Wins += 1
                TeamList.Item(mTeam(0).TeamID).Losses += 1
                TeamList.Item(mTeam(1).TeamID).AwayWins += 1
                TeamList.Item(mTeam(0).TeamID).HomeLosses += 1
                TeamList.Item(mTeam(1).TeamID).SetvsTeamW((TeamList.Item(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID)) + 1, mTeam(0).TeamID)
                TeamList.Item(mTeam(0).TeamID).SetvsTeamL((TeamList.Item(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID)) + 1, mTeam(1).TeamID)
            End If
            ' WinPct is the win ratio in thousandths. A 15-5 record gives 750, and 2-1 gives
            ' 666.67, which CInt rounds to 667. The denominator is at least 1 because a win or
            ' loss was just added.
            TeamList.Item(mTeam(0).TeamID).WinPct = CInt(TeamList.Item(mTeam(0).TeamID).Wins / (TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses) * 1000)
            TeamList.Item(mTeam(1).TeamID).WinPct = CInt(TeamList.Item(mTeam(1).TeamID).Wins / (TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses) * 1000)
            'Conference Games
            If TeamList.Item(mTeam(0).TeamID).ConferenceID = TeamList.Item(mTeam(1).TeamID).ConferenceID And (League.GameDate > 239 And League.GameDate < 309) And ConferenceList.Item(TeamList.Item(mTeam(0).TeamID).ConferenceID).GetConfAbbrev <> "Ind" Then
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList.Item(mTeam(0).TeamID).ConfWins += 1
                    TeamList.Item(mTeam(1).TeamID).ConfLosses += 1
                Else
                    TeamList.Item(mTeam(1).TeamID).ConfWins += 1
                    TeamList.Item(mTeam(0).TeamID).ConfLosses += 1
                End If
            End If
            ' Each tournament slot is recorded only on its own date. Slot 1 is on 203; 2, 3 and 9
            ' on 204; 4, 10 and 15 on 207; 5, 11 and 16 on 211; 6, 12 and 17 on 225; 7, 13 and 18
            ' on 232; 8, 14 and 19 on 239.
            If Tournament = True Then
                ' A slot result is credited only when both the row's TournamentNumber and the date
                ' match. A slot-2 row played on date 205 records nothing through UpdateDB,
                ' although the overall records above still change.
                If rowTid = 1 And League.GameDate = 203 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        ' UpdateDB always receives the winner's ID and score first and the loser's
                        ' second, which is why home and visitor swap in the Else branch.
                        UpdateDB(hID, vID, 1, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 1, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 2 And League.GameDate = 204 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 2, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 2, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 3 And League.GameDate = 204 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 3, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 3, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 4 And League.GameDate = 207 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 4, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 4, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 5 And League.GameDate = 211 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 5, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 5, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 6 And League.GameDate = 225 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 6, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 6, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 7 And League.GameDate = 232 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 7, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 7, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 8 And League.GameDate = 239 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 8, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 8, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 9 And League.GameDate = 204 Then
                    ' Slot 9 shares date 204 with slots 2 and 3; rowTid alone decides which one is
                    ' recorded.
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 9, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 9, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 10 And League.GameDate = 207 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 10, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 10, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 11 And League.GameDate = 211 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 11, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 11, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 12 And League.GameDate = 225 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 12, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 12, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 13 And League.GameDate = 232 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 13, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 13, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 14 And League.GameDate = 239 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 14, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 14, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 15 And League.GameDate = 207 Then
                    ' Slot 15 shares date 207 with slots 4 and 10, and slots 16 to 19 likewise
                    ' share dates with the slot groups above.
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 15, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 15, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 16 And League.GameDate = 211 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 16, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 16, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 17 And League.GameDate = 225 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 17, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 17, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 18 And League.GameDate = 232 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 18, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 18, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                ElseIf rowTid = 19 And League.GameDate = 239 Then
                    If mWorking.ScoreHome > mWorking.ScoreAway Then
                        UpdateDB(hID, vID, 19, mWorking.ScoreHome, mWorking.ScoreAway)
                    Else
                        UpdateDB(vID, hID, 19, mWorking.ScoreAway, mWorking.ScoreHome)
                    End If
                End If
            End If
        ElseIf GamePlayType = 2 Or GamePlayType = 5 Then  'first tournament

            ' Types 2 and 5 record into TourneyStatsList with TournamentID 1. Compared with the
            ' regular season branch there is no UpdatePlayerIntangibles, no weekly or monthly
            ' counts or scores, no home and away splits and no conference check.
            PlayerList.Item(POTG).PlayerOfGame += 1
            intCounter = League.SeasonID
            'Players and Stats record
            For Team = 0 To 1
                For i = 1 To mTeam(Team).NumPlayers
                    ' Same PlayerID lookup as the regular season branch, but in TourneyStatsList.
                    Dim gStat As clsStat = TourneyStatsList.Item(mPlayers(Team, i).PlayerID)
                    ' Tags this player's tournament stat record with tournament 1 each time it is
                    ' updated.
                    gStat.TournamentID = 1
                    DublDubs = 0
                    ' Same minutes rule as the regular season branch.
                    If mStats(Team, i).SecondsPlayed > 0 Then
                        mStats(Team, i).GamesPlayedIn = 1
                        If mStats(Team, i).SecondsPlayed > 60 Then
                            gStat.Minutes += Int(mStats(Team, i).SecondsPlayed / 60)
                        Else
                            gStat.Minutes += 1
                        End If
                    End If
                    gStat.G += mStats(Team, i).GamesPlayedIn
                    gStat.GS += mStats(Team, i).GamesStarted
                    gStat.FGA += mStats(Team, i).FGA
                    gStat.FGM += mStats(Team, i).FGM
                    If gStat.FGA > 0 Then gStat.FGPct = gStat.FGM / gStat.FGA Else gStat.FGPct = 0
                    gStat.FTA += mStats(Team, i).FTA
                    gStat.FTM += mStats(Team, i).FTM
                    If gStat.FTA > 0 Then gStat.FTPct = gStat.FTM / gStat.FTA Else gStat.FTPct = 0
                    gStat.FG3PA += mStats(Team, i).FGA3
                    gStat.FG3PM += mStats(Team, i).FGM3
                    If gStat.FG3PA > 0 Then gStat.FG3PPct = gStat.FG3PM / gStat.FG3PA Else gStat.FG3PPct = 0
                    gStat.Points += mStats(Team, i).Points
                    gStat.Assists += mStats(Team, i).Assists
                    gStat.ORebs += mStats(Team, i).ORebs
                    gStat.DRebs += mStats(Team, i).DRebs
                    gStat.Steals += mStats(Team, i).Steals
                    gStat.Blocks += mStats(Team, i).Blocks
                    gStat.Turnovers += mStats(Team, i).Turnovers
                    gStat.Fouls += mStats(Team, i).Fouls
                    If gStat.G > 0 Then
                        gStat.MPG = gStat.Minutes / gStat.G
                        gStat.PPG = gStat.Points / gStat.G
                        gStat.APG = gStat.Assists / gStat.G
                        gStat.ORPG = gStat.ORebs / gStat.G
                        gStat.dRPG = gStat.DRebs / gStat.G
                        gStat.RPG = (gStat.ORebs + gStat.DRebs) / gStat.G
                        gStat.SPG = gStat.Steals / gStat.G
                        gStat.BPG = gStat.Blocks / gStat.G
                        gStat.TOPG = gStat.Turnovers / gStat.G
                    End If
                    If mStats(Team, i).Fouls = 5 Then gStat.DQ += 1
                    If mStats(Team, i).Points >= 10 Then DublDubs += 1
                    If mStats(Team, i).ORebs + mStats(Team, i).DRebs >= 10 Then DublDubs += 1
                    If mStats(Team, i).Assists >= 10 Then DublDubs += 1
                    If mStats(Team, i).Steals >= 10 Then DublDubs += 1
                    If mStats(Team, i).Blocks >= 10 Then DublDubs += 1
                    If DublDubs = 2 Then
                        gStat.DoubleDoubles += 1
                        ' Double- and triple-doubles in tournament games still raise the career
                        ' counts in PlayerList.
                        PlayerList.Item(mPlayers(Team, i).PlayerID).DoubleDoubles += 1
                    ElseIf DublDubs >= 3 Then
                        gStat.DoubleDoubles += 1
                        gStat.TripleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).DoubleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).TripleDoubles += 1
                    End If
                    For j = 1 To 16
                        gStat.SetFGLocA(gStat.GetFGLocA(j) + mStats(Team, i).FGLocA(j), j)
                        gStat.SetFGLocM(gStat.GetFGLocM(j) + mStats(Team, i).FGLocM(j), j)
                    Next j
                    gStat.Touches += mStats(Team, i).Touches
                    gStat.OnFloor += mStats(Team, i).OnFloor
                    gStat.OffFloor += mStats(Team, i).OffFloor
                    gStat.DrivesFaced += mStats(Team, i).DrivesFaced
                    gStat.DrivesStopped += mStats(Team, i).DrivesStopped
                    gStat.ShotsFaced += mStats(Team, i).ShotsFaced
                    gStat.PointsAllowed += mStats(Team, i).PointsAllowed
                    gStat.TOForced += mStats(Team, i).TOForced
                    gStat.Charges += mStats(Team, i).Charges
                    gStat.Techs += mStats(Team, i).Techs
                Next i
            Next Team
            ' A tie counts as a visitor win here too; overall wins, losses and head-to-head counts
            ' change exactly as in the regular season branch.
            If mWorking.ScoreHome > mWorking.ScoreAway Then
                TeamList.Item(mTeam(0).TeamID).Wins += 1
                TeamList.Item(mTeam(1).TeamID).Losses += 1
                TeamList.Item(mTeam(0).TeamID).SetvsTeamW((TeamList.Item(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID)) + 1, mTeam(1).TeamID)
                TeamList.Item(mTeam(1).TeamID).SetvsTeamL((TeamList.Item(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID)) + 1, mTeam(0).TeamID)
            Else
                TeamList.Item(mTeam(1).TeamID).Wins += 1
                TeamList.Item(mTeam(0).TeamID).Losses += 1
                TeamList.Item(mTeam(1).TeamID).SetvsTeamW((TeamList.Item(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID)) + 1, mTeam(0).TeamID)
                TeamList.Item(mTeam(0).TeamID).SetvsTeamL((TeamList.Item(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID)) + 1, mTeam(1).TeamID)
            End If
            ' WinPct is redone from the same overall Wins and Losses, so tournament results move
            ' the same percentage as regular season games.
            TeamList.Item(mTeam(0).TeamID).WinPct = CInt(TeamList.Item(mTeam(0).TeamID).Wins / (TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses) * 1000)
            TeamList.Item(mTeam(1).TeamID).WinPct = CInt(TeamList.Item(mTeam(1).TeamID).Wins / (TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses) * 1000)
            'is this the championship
            If League.GameDate = 338 Then
                ' Date 338 is the championship for this type. The winner, with a tie going to the
                ' visitor, gets the title, and UpdateDB receives code 90 with the winner first.
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    ' The championship goes to the team and to coach slot 1 of that team, the same
                    ' slot used for wins and losses.
                    TeamList.Item(hID).TeamChampionships += 1
                    CoachList.Item(TeamList.Item(hID).GetCoachID(1)).Championships += 1
                    UpdateDB(hID, vID, 90, mWorking.ScoreHome, mWorking.ScoreAway)
                Else
                    TeamList.Item(vID).TeamChampionships += 1
                    CoachList.Item(TeamList.Item(vID).GetCoachID(1)).Championships += 1
                    UpdateDB(vID, hID, 90, mWorking.ScoreAway, mWorking.ScoreHome)
                End If
            End If
        ElseIf GamePlayType = 31 Or GamePlayType = 61 Then  'second tournament
            ' Types 31 and 61 repeat the tournament steps with TournamentID 2, a title game on
            ' date 334, the TeamSecondTournChamps and SecondTournChamps counters and UpdateDB code
            ' 91.
            PlayerList.Item(POTG).PlayerOfGame += 1
            intCounter = League.SeasonID
            'Players and Stats record
            For Team = 0 To 1
                For i = 1 To mTeam(Team).NumPlayers
                    Dim gStat As clsStat = TourneyStatsList.Item(mPlayers(Team, i).PlayerID)
                    ' The player's TourneyStatsList record is tagged 2 each time it is updated
                    ' here, replacing whatever tag it held before.
                    gStat.TournamentID = 2
                    DublDubs = 0
                    If mStats(Team, i).SecondsPlayed > 0 Then
                        mStats(Team, i).GamesPlayedIn = 1
                        If mStats(Team, i).SecondsPlayed > 60 Then
                            gStat.Minutes += Int(mStats(Team, i).SecondsPlayed / 60)
                        Else
                            gStat.Minutes += 1
                        End If
                    End If
                    gStat.G += mStats(Team, i).GamesPlayedIn
                    gStat.GS += mStats(Team, i).GamesStarted
                    gStat.FGA += mStats(Team, i).FGA
                    gStat.FGM += mStats(Team, i).FGM
                    If gStat.FGA > 0 Then gStat.FGPct = gStat.FGM / gStat.FGA Else gStat.FGPct = 0
                    gStat.FTA += mStats(Team, i).FTA
                    gStat.FTM += mStats(Team, i).FTM
                    If gStat.FTA > 0 Then gStat.FTPct = gStat.FTM / gStat.FTA Else gStat.FTPct = 0
                    gStat.FG3PA += mStats(Team, i).FGA3
                    gStat.FG3PM += mStats(Team, i).FGM3
                    If gStat.FG3PA > 0 Then gStat.FG3PPct = gStat.FG3PM / gStat.FG3PA Else gStat.FG3PPct = 0
                    gStat.Points += mStats(Team, i).Points
                    gStat.Assists += mStats(Team, i).Assists
                    gStat.ORebs += mStats(Team, i).ORebs
                    gStat.DRebs += mStats(Team, i).DRebs
                    gStat.Steals += mStats(Team, i).Steals
                    gStat.Blocks += mStats(Team, i).Blocks
                    gStat.Turnovers += mStats(Team, i).Turnovers
                    gStat.Fouls += mStats(Team, i).Fouls
                    If gStat.G > 0 Then
                        gStat.MPG = gStat.Minutes / gStat.G
                        gStat.PPG = gStat.Points / gStat.G
                        gStat.APG = gStat.Assists / gStat.G
                        gStat.ORPG = gStat.ORebs / gStat.G
                        gStat.dRPG = gStat.DRebs / gStat.G
                        gStat.RPG = (gStat.ORebs + gStat.DRebs) / gStat.G
                        gStat.SPG = gStat.Steals / gStat.G
                        gStat.BPG = gStat.Blocks / gStat.G
                        gStat.TOPG = gStat.Turnovers / gStat.G
                    End If
                    If mStats(Team, i).Fouls = 5 Then gStat.DQ += 1
                    If mStats(Team, i).Points >= 10 Then DublDubs += 1
                    If mStats(Team, i).ORebs + mStats(Team, i).DRebs >= 10 Then DublDubs += 1
                    If mStats(Team, i).Assists >= 10 Then DublDubs += 1
                    If mStats(Team, i).Steals >= 10 Then DublDubs += 1
                    If mStats(Team, i).Blocks >= 10 Then DublDubs += 1
                    If DublDubs = 2 Then
                        gStat.DoubleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).DoubleDoubles += 1
                    ElseIf DublDubs >= 3 Then
                        gStat.DoubleDoubles += 1
                        gStat.TripleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).DoubleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).TripleDoubles += 1
                    End If
                    For j = 1 To 16
                        gStat.SetFGLocA(gStat.GetFGLocA(j) + mStats(Team, i).FGLocA(j), j)
                        gStat.SetFGLocM(gStat.GetFGLocM(j) + mStats(Team, i).FGLocM(j), j)
                    Next j
                    gStat.Touches += mStats(Team, i).Touches
                    gStat.OnFloor += mStats(Team, i).OnFloor
                    gStat.OffFloor += mStats(Team, i).OffFloor
                    gStat.DrivesFaced += mStats(Team, i).DrivesFaced
                    gStat.DrivesStopped += mStats(Team, i).DrivesStopped
                    gStat.ShotsFaced += mStats(Team, i).ShotsFaced
                    gStat.PointsAllowed += mStats(Team, i).PointsAllowed
                    gStat.TOForced += mStats(Team, i).TOForced
                    gStat.Charges += mStats(Team, i).Charges
                    gStat.Techs += mStats(Team, i).Techs
                Next i
            Next Team
            If mWorking.ScoreHome > mWorking.ScoreAway Then
                TeamList.Item(mTeam(0).TeamID).Wins += 1
                TeamList.Item(mTeam(1).TeamID).Losses += 1
                TeamList.Item(mTeam(0).TeamID).SetvsTeamW((TeamList.Item(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID)) + 1, mTeam(1).TeamID)
                TeamList.Item(mTeam(1).TeamID).SetvsTeamL((TeamList.Item(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID)) + 1, mTeam(0).TeamID)
            Else
                TeamList.Item(mTeam(1).TeamID).Wins += 1
                TeamList.Item(mTeam(0).TeamID).Losses += 1
                TeamList.Item(mTeam(1).TeamID).SetvsTeamW((TeamList.Item(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID)) + 1, mTeam(0).TeamID)
                TeamList.Item(mTeam(0).TeamID).SetvsTeamL((TeamList.Item(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID)) + 1, mTeam(1).TeamID)
            End If
            TeamList.Item(mTeam(0).TeamID).WinPct = CInt(TeamList.Item(mTeam(0).TeamID).Wins / (TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses) * 1000)
            TeamList.Item(mTeam(1).TeamID).WinPct = CInt(TeamList.Item(mTeam(1).TeamID).Wins / (TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses) * 1000)
            'is this the championship
            If League.GameDate = 334 Then
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList.Item(hID).TeamSecondTournChamps += 1
                    CoachList.Item(TeamList.Item(hID).GetCoachID(1)).SecondTournChamps += 1
                    UpdateDB(hID, vID, 91, mWorking.ScoreHome, mWorking.ScoreAway)
                Else
                    TeamList.Item(vID).TeamSecondTournChamps += 1
                    CoachList.Item(TeamList.Item(vID).GetCoachID(1)).SecondTournChamps += 1
                    UpdateDB(vID, hID, 91, mWorking.ScoreAway, mWorking.ScoreHome)
                End If
            End If
        ElseIf GamePlayType = 32 Or GamePlayType = 62 Then
            ' Types 32 and 62 use TournamentID 3, a title game on date 333, the third-tournament
            ' counters and UpdateDB code 92.
            PlayerList.Item(POTG).PlayerOfGame += 1
            intCounter = League.SeasonID
            'Players and Stats record
            For Team = 0 To 1
                For i = 1 To mTeam(Team).NumPlayers
                    Dim gStat As clsStat = TourneyStatsList.Item(mPlayers(Team, i).PlayerID)
                    gStat.TournamentID = 3
                    DublDubs = 0
                    If mStats(Team, i).SecondsPlayed > 0 Then
                        mStats(Team, i).GamesPlayedIn = 1
                        If mStats(Team, i).SecondsPlayed > 60 Then
                            gStat.Minutes += Int(mStats(Team, i).SecondsPlayed / 60)
                        Else
                            gStat.Minutes += 1
                        End If
                    End If
                    gStat.G += mStats(Team, i).GamesPlayedIn
                    gStat.GS += mStats(Team, i).GamesStarted
                    gStat.FGA += mStats(Team, i).FGA
                    gStat.FGM += mStats(Team, i).FGM
                    If gStat.FGA > 0 Then gStat.FGPct = gStat.FGM / gStat.FGA Else gStat.FGPct = 0
                    gStat.FTA += mStats(Team, i).FTA
                    gStat.FTM += mStats(Team, i).FTM
                    If gStat.FTA > 0 Then gStat.FTPct = gStat.FTM / gStat.FTA Else gStat.FTPct = 0
                    gStat.FG3PA += mStats(Team, i).FGA3
                    gStat.FG3PM += mStats(Team, i).FGM3
                    If gStat.FG3PA > 0 Then gStat.FG3PPct = gStat.FG3PM / gStat.FG3PA Else gStat.FG3PPct = 0
                    gStat.Points += mStats(Team, i).Points
                    gStat.Assists += mStats(Team, i).Assists
                    gStat.ORebs += mStats(Team, i).ORebs
                    gStat.DRebs += mStats(Team, i).DRebs
                    gStat.Steals += mStats(Team, i).Steals
                    gStat.Blocks += mStats(Team, i).Blocks
                    gStat.Turnovers += mStats(Team, i).Turnovers
                    gStat.Fouls += mStats(Team, i).Fouls
                    If gStat.G > 0 Then
                        gStat.MPG = gStat.Minutes / gStat.G
                        gStat.PPG = gStat.Points / gStat.G
                        gStat.APG = gStat.Assists / gStat.G
                        gStat.ORPG = gStat.ORebs / gStat.G
                        gStat.dRPG = gStat.DRebs / gStat.G
                        gStat.RPG = (gStat.ORebs + gStat.DRebs) / gStat.G
                        gStat.SPG = gStat.Steals / gStat.G
                        gStat.BPG = gStat.Blocks / gStat.G
                        gStat.TOPG = gStat.Turnovers / gStat.G
                    End If
                    If mStats(Team, i).Fouls = 5 Then gStat.DQ += 1
                    If mStats(Team, i).Points >= 10 Then DublDubs += 1
                    If mStats(Team, i).ORebs + mStats(Team, i).DRebs >= 10 Then DublDubs += 1
                    If mStats(Team, i).Assists >= 10 Then DublDubs += 1
                    If mStats(Team, i).Steals >= 10 Then DublDubs += 1
                    If mStats(Team, i).Blocks >= 10 Then DublDubs += 1
                    If DublDubs = 2 Then
                        gStat.DoubleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).DoubleDoubles += 1
                    ElseIf DublDubs >= 3 Then
                        gStat.DoubleDoubles += 1
                        gStat.TripleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).DoubleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).TripleDoubles += 1
                    End If
                    For j = 1 To 16
                        gStat.SetFGLocA(gStat.GetFGLocA(j) + mStats(Team, i).FGLocA(j), j)
                        gStat.SetFGLocM(gStat.GetFGLocM(j) + mStats(Team, i).FGLocM(j), j)
                    Next j
                    gStat.Touches += mStats(Team, i).Touches
                    gStat.OnFloor += mStats(Team, i).OnFloor
                    gStat.OffFloor += mStats(Team, i).OffFloor
                    gStat.DrivesFaced += mStats(Team, i).DrivesFaced
                    gStat.DrivesStopped += mStats(Team, i).DrivesStopped
                    gStat.ShotsFaced += mStats(Team, i).ShotsFaced
                    gStat.PointsAllowed += mStats(Team, i).PointsAllowed
                    gStat.TOForced += mStats(Team, i).TOForced
                    gStat.Charges += mStats(Team, i).Charges
                    gStat.Techs += mStats(Team, i).Techs
                Next i
            Next Team
            If mWorking.ScoreHome > mWorking.ScoreAway Then
                TeamList.Item(mTeam(0).TeamID).Wins += 1
                TeamList.Item(mTeam(1).TeamID).Losses += 1
                TeamList.Item(mTeam(0).TeamID).SetvsTeamW((TeamList.Item(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID)) + 1, mTeam(1).TeamID)
                TeamList.Item(mTeam(1).TeamID).SetvsTeamL((TeamList.Item(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID)) + 1, mTeam(0).TeamID)
            Else
                TeamList.Item(mTeam(1).TeamID).Wins += 1
                TeamList.Item(mTeam(0).TeamID).Losses += 1
                TeamList.Item(mTeam(1).TeamID).SetvsTeamW((TeamList.Item(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID)) + 1, mTeam(0).TeamID)
                TeamList.Item(mTeam(0).TeamID).SetvsTeamL((TeamList.Item(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID)) + 1, mTeam(1).TeamID)
            End If
            TeamList.Item(mTeam(0).TeamID).WinPct = CInt(TeamList.Item(mTeam(0).TeamID).Wins / (TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses) * 1000)
            TeamList.Item(mTeam(1).TeamID).WinPct = CInt(TeamList.Item(mTeam(1).TeamID).Wins / (TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses) * 1000)
            'is this the championship
            If League.GameDate = 333 Then
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList.Item(hID).TeamThirdTournChamps += 1
                    CoachList.Item(TeamList.Item(hID).GetCoachID(1)).ThirdTournChamps += 1
                    UpdateDB(hID, vID, 92, mWorking.ScoreHome, mWorking.ScoreAway)
                Else
                    TeamList.Item(vID).TeamThirdTournChamps += 1
                    CoachList.Item(TeamList.Item(vID).GetCoachID(1)).ThirdTournChamps += 1
                    UpdateDB(vID, hID, 92, mWorking.ScoreAway, mWorking.ScoreHome)
                End If
            End If
        ElseIf GamePlayType = 33 Or GamePlayType = 63 Then 'fourth Tourney
            ' Types 33 and 63 use TournamentID 4 and the fourth-tournament counters with UpdateDB
            ' code 93. Their title date, 334, is the same as for types 31 and 61; the game type
            ' decides which counters move.
            PlayerList.Item(POTG).PlayerOfGame += 1
            intCounter = League.SeasonID
            'Players and Stats record
            For Team = 0 To 1
                For i = 1 To mTeam(Team).NumPlayers
                    Dim gStat As clsStat = TourneyStatsList.Item(mPlayers(Team, i).PlayerID)
                    gStat.TournamentID = 4
                    DublDubs = 0
                    If mStats(Team, i).SecondsPlayed > 0 Then
                        mStats(Team, i).GamesPlayedIn = 1
                        If mStats(Team, i).SecondsPlayed > 60 Then
                            gStat.Minutes += Int(mStats(Team, i).SecondsPlayed / 60)
                        Else
                            gStat.Minutes += 1
                        End If
                    End If
                    gStat.G += mStats(Team, i).GamesPlayedIn
                    gStat.GS += mStats(Team, i).GamesStarted
                    gStat.FGA += mStats(Team, i).FGA
                    gStat.FGM += mStats(Team, i).FGM
                    If gStat.FGA > 0 Then gStat.FGPct = gStat.FGM / gStat.FGA Else gStat.FGPct = 0
                    gStat.FTA += mStats(Team, i).FTA
                    gStat.FTM += mStats(Team, i).FTM
                    If gStat.FTA > 0 Then gStat.FTPct = gStat.FTM / gStat.FTA Else gStat.FTPct = 0
                    gStat.FG3PA += mStats(Team, i).FGA3
                    gStat.FG3PM += mStats(Team, i).FGM3
                    If gStat.FG3PA > 0 Then gStat.FG3PPct = gStat.FG3PM / gStat.FG3PA Else gStat.FG3PPct = 0
                    gStat.Points += mStats(Team, i).Points
                    gStat.Assists += mStats(Team, i).Assists
                    gStat.ORebs += mStats(Team, i).ORebs
                    gStat.DRebs += mStats(Team, i).DRebs
                    gStat.Steals += mStats(Team, i).Steals
                    gStat.Blocks += mStats(Team, i).Blocks
                    gStat.Turnovers += mStats(Team, i).Turnovers
                    gStat.Fouls += mStats(Team, i).Fouls
                    If gStat.G > 0 Then
                        gStat.MPG = gStat.Minutes / gStat.G
                        gStat.PPG = gStat.Points / gStat.G
                        gStat.APG = gStat.Assists / gStat.G
                        gStat.ORPG = gStat.ORebs / gStat.G
                        gStat.dRPG = gStat.DRebs / gStat.G
                        gStat.RPG = (gStat.ORebs + gStat.DRebs) / gStat.G
                        gStat.SPG = gStat.Steals / gStat.G
                        gStat.BPG = gStat.Blocks / gStat.G
                        gStat.TOPG = gStat.Turnovers / gStat.G
                    End If
                    If mStats(Team, i).Fouls = 5 Then gStat.DQ += 1
                    If mStats(Team, i).Points >= 10 Then DublDubs += 1
                    If mStats(Team, i).ORebs + mStats(Team, i).DRebs >= 10 Then DublDubs += 1
                    If mStats(Team, i).Assists >= 10 Then DublDubs += 1
                    If mStats(Team, i).Steals >= 10 Then DublDubs += 1
                    If mStats(Team, i).Blocks >= 10 Then DublDubs += 1
                    If DublDubs = 2 Then
                        gStat.DoubleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).DoubleDoubles += 1
                    ElseIf DublDubs >= 3 Then
                        gStat.DoubleDoubles += 1
                        gStat.TripleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).DoubleDoubles += 1
                        PlayerList.Item(mPlayers(Team, i).PlayerID).TripleDoubles += 1
                    End If
                    For j = 1 To 16
                        gStat.SetFGLocA(gStat.GetFGLocA(j) + mStats(Team, i).FGLocA(j), j)
                        gStat.SetFGLocM(gStat.GetFGLocM(j) + mStats(Team, i).FGLocM(j), j)
                    Next j
                    gStat.Touches += mStats(Team, i).Touches
                    gStat.OnFloor += mStats(Team, i).OnFloor
                    gStat.OffFloor += mStats(Team, i).OffFloor
                    gStat.DrivesFaced += mStats(Team, i).DrivesFaced
                    gStat.DrivesStopped += mStats(Team, i).DrivesStopped
                    gStat.ShotsFaced += mStats(Team, i).ShotsFaced
                    gStat.PointsAllowed += mStats(Team, i).PointsAllowed
                    gStat.TOForced += mStats(Team, i).TOForced
                    gStat.Charges += mStats(Team, i).Charges
                    gStat.Techs += mStats(Team, i).Techs
                Next i
            Next Team
            If mWorking.ScoreHome > mWorking.ScoreAway Then
                TeamList.Item(mTeam(0).TeamID).Wins += 1
                TeamList.Item(mTeam(1).TeamID).Losses += 1
                TeamList.Item(mTeam(0).TeamID).SetvsTeamW((TeamList.Item(mTeam(0).TeamID).GetvsTeamW(mTeam(1).TeamID)) + 1, mTeam(1).TeamID)
                TeamList.Item(mTeam(1).TeamID).SetvsTeamL((TeamList.Item(mTeam(1).TeamID).GetvsTeamL(mTeam(0).TeamID)) + 1, mTeam(0).TeamID)
            Else
                TeamList.Item(mTeam(1).TeamID).Wins += 1
                TeamList.Item(mTeam(0).TeamID).Losses += 1
                TeamList.Item(mTeam(1).TeamID).SetvsTeamW((TeamList.Item(mTeam(1).TeamID).GetvsTeamW(mTeam(0).TeamID)) + 1, mTeam(0).TeamID)
                TeamList.Item(mTeam(0).TeamID).SetvsTeamL((TeamList.Item(mTeam(0).TeamID).GetvsTeamL(mTeam(1).TeamID)) + 1, mTeam(1).TeamID)
            End If
            TeamList.Item(mTeam(0).TeamID).WinPct = CInt(TeamList.Item(mTeam(0).TeamID).Wins / (TeamList.Item(mTeam(0).TeamID).Wins + TeamList.Item(mTeam(0).TeamID).Losses) * 1000)
            TeamList.Item(mTeam(1).TeamID).WinPct = CInt(TeamList.Item(mTeam(1).TeamID).Wins / (TeamList.Item(mTeam(1).TeamID).Wins + TeamList.Item(mTeam(1).TeamID).Losses) * 1000)
            'is this the championship
            If League.GameDate = 334 Then
                If mWorking.ScoreHome > mWorking.ScoreAway Then
                    TeamList.Item(hID).TeamFourthTournChamps += 1
                    CoachList.Item(TeamList.Item(hID).GetCoachID(1)).FourthTournChamps += 1
                    UpdateDB(hID, vID, 93, mWorking.ScoreHome, mWorking.ScoreAway)
                Else
                    TeamList.Item(vID).TeamFourthTournChamps += 1
                    CoachList.Item(TeamList.Item(vID).GetCoachID(1)).FourthTournChamps += 1
                    UpdateDB(vID, hID, 93, mWorking.ScoreAway, mWorking.ScoreHome)
                End If
            End If
        End If
        ' Set only after every list, record and title above has been updated, which is what the
        ' guard at the top relies on.
        mWorking.EndGameCalled = True
        ' The flag is already set when MakeGameStory runs, so a call into EndGame from within it
        ' would exit at the guard. The story gets the raw game date, without the minus-196 offset
        ' used for the schedule list and the logs.
        If GamePlayType > 0 And GamePlayType < 100 Then
            ' The news story is generated last, after the schedule row, stats and titles for this
            ' game are in place.
            MakeGameStory(League.GameDate, GamePlayedID) ' Gen news about the game
        End If
    End Sub

End Class
