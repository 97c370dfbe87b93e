' Holds the option handlers, the handler that saves settings and leaves the game screen,
' tournament bracket advancement, and the record structures used by the simulation.
' loadUpdateOptions copies the page's option flags into shared globals, and loadKillGame later
' writes those same globals to the settings database before choosing the next page.
' UpdateTournament records the final score held in mWorking and moves the winner into the next
' bracket slot through g_miscDB. Several structures carry arrays that stay Nothing until their
' Initialize method runs, so each instance must be initialized before those arrays are indexed.
Imports EVVITO.modAudio
Imports ElectricUI

Imports System.Data.SQLite
Imports ElectricUI.Au.DataAccess
Imports EVVITO.ModGlobals
Imports System.Data.Odbc

Imports ElectricUI.BasePageHandler
Imports ElectricUI.HelperLib


Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground


    ''' <summary>
    ''' Counts elapsed ticks in iHalftime. On the fifth tick it runs the page script, disables
    ''' HalftimeTimer and resets the counter to 0, so the next time the timer is enabled it again
    ''' waits a full five ticks.
    ''' </summary>
    Private Sub onHalftimeTimerEvent(source As Object, e As Timers.ElapsedEventArgs)

        iHalftime += 1
        If iHalftime = 5 Then
            g_webUI.executeJavaScript("vbShowHalfPost('H')")
            HalftimeTimer.Enabled = False
            iHalftime = 0
        End If

    End Sub
    ''' <summary>
    ''' Page handler whose keys b1 to b4 are stored directly into AutoSub, PauseAtStops, ShowHalf
    ''' and GameSounds. Nothing is persisted here; loadKillGame is what writes these globals to the
    ''' settings database.
    ''' </summary>
    Public Function loadUpdateOptions(webui As WebUI, jsonObj As Object) As Object

        AutoSub = getValueFromJSDataObject(jsonObj, "b1", Nothing)
        PauseAtStops = getValueFromJSDataObject(jsonObj, "b2", Nothing)
        ShowHalf = getValueFromJSDataObject(jsonObj, "b3", Nothing)
        GameSounds = getValueFromJSDataObject(jsonObj, "b4", Nothing)
        ' b5 switches between two speed values: a true result sets GameSimSpeed to 9, and any
        ' result that converts to False sets 8.
        If getValueFromJSDataObject(jsonObj, "b5", Nothing) Then
            GameSimSpeed = 9
        Else
            GameSimSpeed = 8
        End If
        ' Only the off case triggers StopAllSounds. Switching sounds on takes effect through the
        ' GameSounds flag alone.
        If GameSounds = False Then
            StopAllSounds()
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Saves the current option globals to gamesettings.db under the application's app/data folder,
    ''' then leaves the game screen for a page chosen by the game mode.
    ''' </summary>
    Public Function loadKillGame(webui As WebUI, jsonObj As Object) As Object

        Dim sSql As String
        Dim sConString As String = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
        Dim tcmd As New SQLiteCommand
        tcmd.Connection = New SQLiteConnection(sConString)
        ' One command and connection are reused for all five updates. Each UPDATE has no WHERE
        ' clause, so it sets the column on every row of Settings.
        tcmd.Connection.Open()

        sSql = "UPDATE Settings SET Speed = @Value"
        tcmd.CommandText = sSql
        ' Parameters are cleared before each statement because every statement reuses the name
        ' @Value. Without the clear, a second @Value would be added alongside the first.
        tcmd.Parameters.Clear()
        tcmd.Parameters.AddWithValue("@Value", GameSimSpeed)
        tcmd.ExecuteNonQuery()
        sSql = "UPDATE Settings SET AutoSub = @Value"
        tcmd.CommandText = sSql
        tcmd.Parameters.Clear()
        tcmd.Parameters.AddWithValue("@Value", AutoSub)
        tcmd.ExecuteNonQuery()
        sSql = "UPDATE Settings SET PauseAtStops = @Value"
        tcmd.CommandText = sSql
        tcmd.Parameters.Clear()
        tcmd.Parameters.AddWithValue("@Value", PauseAtStops)
        tcmd.ExecuteNonQuery()
        sSql = "UPDATE Settings SET ShowHalf = @Value"
        tcmd.CommandText = sSql
        tcmd.Parameters.Clear()
        tcmd.Parameters.AddWithValue("@Value", ShowHalf)
        tcmd.ExecuteNonQuery()
        sSql = "UPDATE Settings SET GameSounds = @Value"
        tcmd.CommandText = sSql
        tcmd.Parameters.Clear()
        tcmd.Parameters.AddWithValue("@Value", GameSounds)
        tcmd.ExecuteNonQuery()

        tcmd.Connection.Close()
        tcmd.Dispose()
        MessagePumpSet(3000)

        StopAllLoopSounds()
        ' Exhibition games return to the main menu when GamePlayType is below 100. At 100 or above
        ' they go to the tournament maker, with g_iProgress reset to 1 for that page.
        If ExhibGame = True Then
            If GamePlayType < 100 Then
                webui.GoToPage("mainmenu.html", True)
            Else
                g_iProgress = 1
                webui.GoToPage("tournamentmaker.html", True)
            End If

        Else
            ' sActiveForm is set to NO before sLastForm copies it, so both end up NO and the
            ' previous form name is not kept. DaysToSim is zeroed, and CheckEndSimDay runs while
            ' the toast is shown, before the schedule page opens.
            EmptyBackStack = True
            sActiveForm = "NO"
            sLastForm = sActiveForm
            g_iProgress = 1
            DaysToSim = 0
            g_webUI.executeJavaScript("showToastgood('Processing....please wait')")
            CheckEndSimDay()
            webui.GoToPage("dayschedule.html", True)
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Writes the finished game's score into Scores and works out the winner. It then writes that
    ''' team into its next bracket slot and finally hands g_miscDB and the tournament file path to
    ''' BackupAndClean.
    ''' </summary>
    Private Sub UpdateTournament()
        Dim iHomeAway As Integer
        Dim dbParams As New List(Of insertParameterSQLite)
        Dim sSQL As String
        ' iWhichGame is the game's slot within its region, and iWhichRound holds iTMRegion, the
        ' value matched against the Region column. Values 1 to 4 take the regional bracket branch
        ' and higher values the final-region branch.
        Dim iWhichGame As Integer = iTMGameNumber
        Dim iWhichRound As Integer = iTMRegion
        dbParams = New List(Of insertParameterSQLite)
        dbParams.Add(New insertParameterSQLite() With {.name = "@HomeScore", .value = mWorking.ScoreHome})
        dbParams.Add(New insertParameterSQLite() With {.name = "@AwayScore", .value = mWorking.ScoreAway})
        dbParams.Add(New insertParameterSQLite() With {.name = "@TMHome", .value = iTMHome})
        dbParams.Add(New insertParameterSQLite() With {.name = "@TMAway", .value = iTMAway})
        ' The score row is matched by the two team IDs, not by region and game number.
        sSQL = "UPDATE Scores SET HomeScore = @HomeScore, AwayScore = @AwayScore WHERE Home = @TMHome AND Away = @TMAway"
        g_miscDB.preparedInsert(sSQL, dbParams, Nothing)

        ' Only a strictly higher home score advances the home team; an equal score advances the
        ' away team.
        If mWorking.ScoreHome > mWorking.ScoreAway Then
            'Home Team Wins
            iHomeAway = iTMHome
        Else
            iHomeAway = iTMAway
        End If

        Dim iGameNum As Integer
        ' First-round pairs 1/8, 2/7, 3/6 and 4/5 feed games 9 to 12. Pairs 9/12 and 10/11 feed
        ' games 13 and 14, and 13/14 feeds game 15. Game 15's winner gets the marker 100, meaning
        ' it leaves the region. Example: winning game 6 gives iGameNum 11.
        If iWhichRound <= 4 Then
            If iWhichGame = 1 Or iWhichGame = 8 Then
                iGameNum = 9
            ElseIf iWhichGame = 2 Or iWhichGame = 7 Then
                iGameNum = 10
            ElseIf iWhichGame = 3 Or iWhichGame = 6 Then
                iGameNum = 11
            ElseIf iWhichGame = 4 Or iWhichGame = 5 Then
                iGameNum = 12
            ElseIf iWhichGame = 9 Or iWhichGame = 12 Then
                iGameNum = 13
            ElseIf iWhichGame = 10 Or iWhichGame = 11 Then
                iGameNum = 14
            ElseIf iWhichGame = 13 Or iWhichGame = 14 Then
                iGameNum = 15
            ElseIf iWhichGame = 15 Then
                iGameNum = 100
            End If

        Else
            ' For a region above 4, games 1 and 2 both get marker 200. Any other game, such as
            ' game 3, gets 0, and no advancement is written.
            If iWhichGame = 1 Or iWhichGame = 2 Then
                iGameNum = 200
            Else
                iGameNum = 0
            End If
        End If
        'iGameNum = Next Game Number to Place Home/Away

        If iGameNum > 0 Then
            ' Within each feeding pair, one game fills the Home column of the next game and the
            ' other fills Away. Example: in region 2, game 7 won by team 40 gives iGameNum 10.
            ' Since 7 is not in the home list, Away of region 2 game 10 becomes 40.
            If iGameNum < 100 Then
                If iWhichGame = 1 Or iWhichGame = 2 Or iWhichGame = 5 Or iWhichGame = 6 Or iWhichGame = 9 Or iWhichGame = 10 Or iWhichGame = 13 Then
                    dbParams = New List(Of insertParameterSQLite)
                    dbParams.Add(New insertParameterSQLite() With {.name = "@Home", .value = iHomeAway})
                    dbParams.Add(New insertParameterSQLite() With {.name = "@Region", .value = iWhichRound})
                    dbParams.Add(New insertParameterSQLite() With {.name = "@GameNumber", .value = iGameNum})
                    sSQL = "UPDATE Scores SET Home = @Home WHERE Region = @Region AND GameNumber = @GameNumber"
                Else
                    dbParams = New List(Of insertParameterSQLite)
                    dbParams.Add(New insertParameterSQLite() With {.name = "@Away", .value = iHomeAway})
                    dbParams.Add(New insertParameterSQLite() With {.name = "@Region", .value = iWhichRound})
                    dbParams.Add(New insertParameterSQLite() With {.name = "@GameNumber", .value = iGameNum})
                    sSQL = "UPDATE Scores SET Away = @Away WHERE Region = @Region AND GameNumber = @GameNumber"
                End If
            ElseIf iGameNum = 100 Then
                ' A region winner moves into region 5. With 64 teams, regions 1 and 3 meet in game
                ' 1 and regions 2 and 4 in game 2, with the lower region as Home. With any other
                ' team count, regions 1 and 2 go straight into game 3.
                If iTMTeamsUsed = 64 Then
                    If iWhichRound = 1 Then
                        dbParams = New List(Of insertParameterSQLite)
                        dbParams.Add(New insertParameterSQLite() With {.name = "@Home", .value = iHomeAway})
                        sSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 1"
                    ElseIf iWhichRound = 2 Then
                        dbParams = New List(Of insertParameterSQLite)
                        dbParams.Add(New insertParameterSQLite() With {.name = "@Home", .value = iHomeAway})
                        sSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 2"
                    ElseIf iWhichRound = 3 Then
                        dbParams = New List(Of insertParameterSQLite)
                        dbParams.Add(New insertParameterSQLite() With {.name = "@Away", .value = iHomeAway})
                        sSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 1"
                    ElseIf iWhichRound = 4 Then
                        dbParams = New List(Of insertParameterSQLite)
                        dbParams.Add(New insertParameterSQLite() With {.name = "@Away", .value = iHomeAway})
                        sSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 2"
                    End If
                Else
                    If iWhichRound = 1 Then
                        dbParams = New List(Of insertParameterSQLite)
                        dbParams.Add(New insertParameterSQLite() With {.name = "@Home", .value = iHomeAway})
                        sSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 3"
                    ElseIf iWhichRound = 2 Then
                        dbParams = New List(Of insertParameterSQLite)
                        dbParams.Add(New insertParameterSQLite() With {.name = "@Away", .value = iHomeAway})
                        sSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 3"
                    End If
                End If
            Else
                ' Marker 200 sends the winners of region 5 games 1 and 2 to Home and Away of
                ' region 5 game 3.
                If iWhichGame = 1 Then
                    dbParams = New List(Of insertParameterSQLite)
                    dbParams.Add(New insertParameterSQLite() With {.name = "@Home", .value = iHomeAway})
                    sSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 3"
                ElseIf iWhichGame = 2 Then
                    dbParams = New List(Of insertParameterSQLite)
                    dbParams.Add(New insertParameterSQLite() With {.name = "@Away", .value = iHomeAway})
                    sSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 3"
                End If
            End If
            g_miscDB.preparedInsert(sSQL, dbParams, Nothing)
        End If
        ' BackupAndClean receives the file under app/disk/tournaments named by TMFile. It runs
        ' even when iGameNum is 0 and no advancement was written.
        BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/tournaments/" & TMFile)

    End Sub

    ''' <summary>
    ''' Flips the possession arrow between 0 and 1 and sets Defenders to the same new value. Any
    ''' value other than 0 is treated like 1 and becomes 0.
    ''' </summary>
    Private Sub ChangeArrow()

        If mWorking.PossessionArrow = 0 Then
            mWorking.PossessionArrow = 1
            mWorking.Defenders = 1
        Else
            mWorking.PossessionArrow = 0
            mWorking.Defenders = 0
        End If

    End Sub
    ''' <summary>
    ''' Value type: assigning a typGame copies its scalar fields, but the array fields still refer
    ''' to the same arrays. A copy therefore shares HomeScore, VisitorScore and the location arrays
    ''' with its source.
    ''' </summary>
    Private Structure typGame
        Dim Half As Integer
        Dim Minutes As Integer
        Dim Seconds As Integer
        Dim HSeconds As Integer
        Dim ShotClock As Integer
        Dim SecondsOff As Integer
        Dim ScoreHome As Integer
        Dim ScoreAway As Integer
        Dim TeamFoulsHome As Integer
        Dim TeamFoulsAway As Integer
        Dim HomeFullTimeOuts As Integer
        Dim Home30sTimeOuts As Integer
        Dim AwayFullTimeOuts As Integer
        Dim Away30sTimeOuts As Integer
        Dim MediaTimeOut As Boolean
        Dim PossessionArrow As Integer
        Dim BonusHome As Boolean
        Dim BonusAway As Boolean
        Dim Momentum As Integer
        Dim HomeScore() As Integer
        Dim VisitorScore() As Integer
        Dim Possession As Integer
        Dim Defenders As Integer
        Dim BallPosition As Integer
        Dim PlayerWithBall As Integer
        Dim PotentialAssistBy As Integer
        Dim BasketScored As Boolean
        Dim IsEndOfGame As Boolean
        Dim IsStartOfGame As Boolean
        Dim IsInbounds As Boolean
        Dim IsDeadball As Boolean
        Dim IsTimeout As Boolean
        Dim IsNewPossession As Boolean
        Dim FoulOnPlay As Boolean
        Dim EndGameCalled As Boolean
        Dim TimeOffClock As Integer
        Dim OffenseLocation() As Integer
        Dim DefenseLocation() As Integer
        Dim DefenseLocation2() As Integer
        Dim HomeTech As Boolean
        Dim VisitorTech As Boolean
        Dim FastSim As Boolean
        Dim LeadChanges As Integer
        Dim Ties As Integer
        Dim LastTime As Integer
        Dim LastHome As Integer
        Dim LastAway As Integer

        ''' <summary>
        ''' ReDim n creates n+1 elements, so the score arrays hold indexes 0 to 15 and the three
        ''' location arrays 0 to 16. Until this runs, all five arrays are Nothing.
        ''' </summary>
        Sub Initialize()
            ReDim HomeScore(15)
            ReDim VisitorScore(15)
            ReDim OffenseLocation(16)
            ReDim DefenseLocation(16)
            ReDim DefenseLocation2(16)
        End Sub
    End Structure
    ''' <summary>
    ''' Per-player record covering identity, ratings, injury state, depth-chart flags and matchup
    ''' fields. Rating_CurrentEnergy is the only Double, so energy can hold fractional values.
    ''' </summary>
    Private Structure typPlayer
        Dim PlayerID As Integer
        Dim PlayerName As String
        Dim FirstName As String
        Dim LastName As String
        Dim Experience As Integer
        Dim Position As Integer
        Dim JerseyNumber As Integer
        Dim DisplayHeight As String
        Dim Height As Integer
        Dim Weight As Integer
        Dim Consistency As Integer
        Dim Durability As Integer
        Dim Attitude As Integer
        Dim Rating_PrefDunk As Integer
        Dim Rating_PrefPost As Integer
        Dim Rating_PrefDrive As Integer
        Dim Rating_PrefJumper As Integer
        Dim Rating_PrefPerim As Integer
        Dim Rating_FGD As Integer
        Dim Rating_FGI As Integer
        Dim Rating_FGJ As Integer
        Dim Rating_FT As Integer
        Dim Rating_3PT As Integer
        Dim Rating_Scoring As Integer
        Dim Rating_Passing As Integer
        Dim Rating_Handling As Integer
        Dim Rating_OReb As Integer
        Dim Rating_DReb As Integer
        Dim Rating_Block As Integer
        Dim Rating_Steal As Integer
        Dim Rating_Defender As Integer
        Dim Rating_Discipline As Integer
        Dim Rating_DrawFoul As Integer
        Dim Rating_Endurance As Integer
        Dim Rating_IQ As Integer
        Dim Rating_Athletic As Integer
        Dim Rating_CurrentEnergy As Double
        Dim Rating_MaxHealth As Integer
        Dim Rating_OffenseAware() As Integer
        Dim Rating_DefenseAware() As Integer
        Dim SubOut As Integer
        Dim InjuryID As Integer
        Dim DayInjured As Integer
        Dim TimeInjured As Integer
        Dim TotalInjury As Integer
        Dim Today As Integer
        Dim IsOutOfGame As Boolean
        Dim Ejected As Boolean
        Dim bBestOption As Boolean
        Dim DepthPG As Boolean
        Dim DepthSG As Boolean
        Dim DepthSF As Boolean
        Dim DepthPF As Boolean
        Dim DepthC As Boolean
        Dim Photo As String
        Dim DefendedBy As Integer
        Dim DefendedByOrig As Integer
        Dim Doubled As Integer
        Dim ModelNumber As Integer
        ''' <summary>
        ''' Both awareness arrays get 11 elements, indexes 0 to 10, and are Nothing before this
        ''' call.
        ''' </summary>
        Sub Initialize()
            ReDim Rating_OffenseAware(10)
            ReDim Rating_DefenseAware(10)
        End Sub
    End Structure
    ''' <summary>
    ''' Per-team record for tactics, depth chart, play usage, colors, substitution and lineup
    ''' tracking, and last-game totals. Its arrays are shared between copies just as in typGame.
    ''' </summary>
    Private Structure typTeam
        Dim TeamID As Integer
        Dim Rank As Integer
        Dim SchoolName As String
        Dim MascotName As String
        Dim TeamAbbrev As String
        Dim Arena As String
        Dim Capacity As Long
        Dim Facilities As Integer
        Dim TeamWins As Integer
        Dim TeamLosses As Integer
        Dim NumPlayers As Integer
        Dim GameBonus As Integer
        Dim IntFoul As Integer
        Dim ShootThrees As Integer
        Dim LastShot As Integer
        Dim TwoForOne As Integer
        Dim PlayerCalled() As Integer
        Dim PlayCalled As Integer
        Dim TOFonScore As Integer
        Dim TO30onScore As Integer
        Dim NumPlays As Integer
        Dim PlayIDs() As Integer
        Dim PlaybookUse() As Integer
        Dim MotivatesUsed() As Integer
        Dim Depth_C1 As Integer
        Dim Depth_PF1 As Integer
        Dim Depth_SF1 As Integer
        Dim Depth_SG1 As Integer
        Dim Depth_PG1 As Integer
        Dim Depth_Bench() As Integer
        Dim PressOpt As Integer
        Dim TransOff As Integer
        Dim NormalOff As Integer
        Dim OffensiveSets() As Integer
        Dim DefensiveSets() As Integer
        Dim OffFocus As Integer
        Dim OffPace As Integer
        Dim LastDefense As Integer
        Dim OffSetInUse As Integer
        Dim DefSetInUse As Integer
        Dim PressSetInUse As Integer
        Dim PrimeColor As String
        Dim SecondColor As String
        Dim LogoPath As String
        Dim JerseyPath As String
        Dim NumberColor As String
        Dim SubMatrix(,) As Integer
        Dim TeamDefense As Integer
        Dim TeamOffense As Integer
        Dim PointsInPaint As Integer
        Dim SecondChancePoints As Integer
        Dim FastBreakPoints As Integer
        Dim BiggestLead As Integer
        Dim LineupCombo(,) As Integer
        Dim LineupStat(,) As Integer
        'Last Game Stats
        Dim LastTmOrb As Integer
        Dim LastTmTo As Integer
        Dim LastTmFGA As Integer
        Dim LastTmFGM As Integer
        Dim LastTmFTA As Integer
        Dim LastTmFTM As Integer
        Dim LastTm3PA As Integer
        Dim LastTm3PM As Integer
        Dim LastTmDrb As Integer


        ''' <summary>
        ''' Sizes follow ReDim's inclusive upper bound: SubMatrix is 6 by 23, LineupCombo 6 by 501
        ''' and LineupStat 23 by 501. LineupCombo and LineupStat therefore share the same 0 to 500
        ''' second index.
        ''' </summary>
        Sub Initialize()
            ReDim PlayerCalled(2)
            ReDim PlayIDs(10)
            ReDim PlaybookUse(10)
            ReDim MotivatesUsed(3)
            ReDim Depth_Bench(10)
            ReDim OffensiveSets(10)
            ReDim DefensiveSets(10)
            ReDim SubMatrix(5, 22)
            ReDim LineupCombo(5, 500)
            ReDim LineupStat(22, 500)
        End Sub

    End Structure
    ''' <summary>
    ''' Per-player box-score and defensive tallies. FGLocA and FGLocM get 17 elements, 0 to 16, from
    ''' Initialize, the same bound as typGame's location arrays.
    ''' </summary>
    Private Structure typStats
        Dim PlayerID As Integer
        Dim PlayerName As String
        Dim SeasonID As Integer
        Dim GamesPlayedIn As Integer
        Dim GamesStarted As Integer
        Dim StartingPosition As Integer
        Dim SecondsPlayed As Integer
        Dim FGA As Integer
        Dim FGM As Integer
        Dim FTA As Integer
        Dim FTM As Integer
        Dim FGA3 As Integer
        Dim FGM3 As Integer
        Dim Points As Integer
        Dim Fouls As Integer
        Dim Assists As Integer
        Dim ORebs As Integer
        Dim DRebs As Integer
        Dim Steals As Integer
        Dim Blocks As Integer
        Dim Turnovers As Integer
        Dim FGLocA() As Integer
        Dim FGLocM() As Integer
        Dim Touches As Integer
        Dim OnFloor As Integer
        Dim OffFloor As Integer
        Dim DrivesFaced As Integer
        Dim DrivesStopped As Integer
        Dim ShotsFaced As Integer
        Dim PointsAllowed As Integer
        Dim TOForced As Integer
        Dim Charges As Integer
        Dim Techs As Integer
        Sub Initialize()
            ReDim FGLocA(16)
            ReDim FGLocM(16)
        End Sub
    End Structure
    ''' <summary>
    ''' Coach record with skill, temper and rebounding-crash settings; it has no arrays and needs no
    ''' Initialize.
    ''' </summary>
    Private Structure typCoach
        Dim TeamID As Integer
        Dim CoachName As String
        Dim OffSkill As Integer
        Dim DefSkill As Integer
        Dim Temper As Integer
        Dim CoachPhoto As String
        Dim DefIntensity As Integer
        Dim CrashDefReb As Integer
        Dim CrashOffReb As Integer

    End Structure
    ''' <summary>
    ''' Per-possession state for sets, pressure, play stage, passing and free-throw bookkeeping; it
    ''' has no array fields and needs no Initialize.
    ''' </summary>
    Private Structure typPossession
        Dim DefenseSet As Integer
        Dim DefensePressure As Integer
        Dim OffensePace As Integer
        Dim OffenseSet As Integer
        Dim SpecificPlay As Boolean
        Dim MatchedPlay As Boolean
        Dim PlayStage As Integer
        Dim PlayVersion As Integer
        Dim PlayerDecision As String
        Dim DesiredLocation As String
        Dim PlayResult As String
        Dim PassTarget As Integer
        Dim IsShootingFoul As Boolean
        Dim FoulShotsLeft As Integer
        Dim PassesNeeded As Integer
        Dim PressStage As Integer
        Dim PlayFlag As String
        Dim NewPlayStarted As Boolean
        Dim PassedOffDrive As Boolean
        Dim PassedOffDouble As Boolean
        Dim SecondChance As Boolean
        Dim MadeRightPass As Boolean
    End Structure
    ''' <summary>
    ''' Referee record with home and visitor leanings, tolerance, foul rate, and per-side counts of
    ''' games worked and technicals.
    ''' </summary>
    Private Structure typRef
        Dim RefID As Integer
        Dim RefName As String
        Dim HomeFavor As Integer
        Dim VisitorFavor As Integer
        Dim Tolerance As Integer
        Dim FoulRate As Integer
        Dim HomeTimesWorked As Integer
        Dim VisitorTimesWorked As Integer
        Dim HomeTechs As Integer
        Dim VisitorTechs As Integer
    End Structure

End Class
