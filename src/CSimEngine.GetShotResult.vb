' Simulates one shot attempt and a few roster checks for a basketball game engine, and writes a
' finished tournament game's score back to a database. GetShotResult combines a positional
' shooting rating with team, fatigue, passer and momentum adjustments, then block chances,
' crash-rebound settings and a foul check, and compares the total against a random roll. It reads
' and updates the shared mWorking game state and sets shooting-foul details in mPossession for the
' free-throw logic. UpdateTournament saves the final score, works out which bracket slot the
' winner moves into, and then backs up the tournament file. IsInGameAlready, IsInFoulTrouble,
' IsPlayerTired and CanPlayPosition are yes/no checks over the team arrays, each matching a player
' by ID.
Partial Public Class CSimEngine
    ''' <summary>
    ''' Per-player record of identity, physical data, ratings, energy, injury state and depth-chart
    ''' flags; the awareness arrays stay Nothing until Initialize is called, as is normal for array
    ''' fields in a structure.
    ''' </summary>
    Private Structure typPlayer
        Public PlayerID As Integer
        Public PlayerName As String
        Public FirstName As String
        Public LastName As String
        Public Experience As Integer
        Public Position As Integer
        Public JerseyNumber As Integer
        Public DisplayHeight As String
        Public Height As Integer
        Public Weight As Integer
        Public Consistency As Integer
        Public Durability As Integer
        Public Attitude As Integer
        Public Rating_PrefDunk As Integer
        Public Rating_PrefPost As Integer
        Public Rating_PrefDrive As Integer
        Public Rating_PrefJumper As Integer
        Public Rating_PrefPerim As Integer
        Public Rating_FGD As Integer
        Public Rating_FGI As Integer
        Public Rating_FGJ As Integer
        Public Rating_FT As Integer
        Public Rating_3PT As Integer
        Public Rating_Scoring As Integer
        Public Rating_Passing As Integer
        Public Rating_Handling As Integer
        Public Rating_OReb As Integer
        Public Rating_DReb As Integer
        Public Rating_Block As Integer
        Public Rating_Steal As Integer
        Public Rating_Defender As Integer
        Public Rating_Discipline As Integer
        Public Rating_DrawFoul As Integer
        Public Rating_Endurance As Integer
        Public Rating_IQ As Integer
        Public Rating_Athletic As Integer
        Public Rating_CurrentEnergy As Double
        Public Rating_MaxHealth As Integer
        Public Rating_OffenseAware() As Integer
        Public Rating_DefenseAware() As Integer
        Public SubOut As Integer
        Public InjuryID As Integer
        Public DayInjured As Integer
        Public Today As Integer
        Public TimeInjured As Integer
        Public TotalInjury As Integer
        Public IsOutOfGame As Boolean
        Public Ejected As Boolean
        Public bBestOption As Boolean
        Public DepthPG As Boolean
        Public DepthSG As Boolean
        Public DepthSF As Boolean
        Public DepthPF As Boolean
        Public DepthC As Boolean
        Public Photo As String
        Public DefendedBy As Integer
        Public DefendedByOrig As Integer
        Public Doubled As Integer
        ''' <summary>
        ''' ReDim with an upper bound of 10 gives each awareness array 11 slots, indices 0 through
        ''' 10; it must run before either array is indexed.
        ''' </summary>
        Public Sub Initialize()
            ReDim Rating_OffenseAware(10)
            ReDim Rating_DefenseAware(10)
        End Sub
    End Structure
    ''' <summary>
    ''' Per-game state covering the clock, score, fouls, timeouts, possession, ball and defender
    ''' locations, and flags for the current dead-ball or live-ball situation; its arrays also need
    ''' Initialize before use.
    ''' </summary>
    Private Structure typGame
        Public Half As Integer
        Public Minutes As Integer
        Public Seconds As Integer
        Public HSeconds As Integer
        Public ShotClock As Integer
        Public SecondsOff As Integer
        Public ScoreHome As Integer
        Public ScoreAway As Integer
        Public TeamFoulsHome As Integer
        Public TeamFoulsAway As Integer
        Public HomeFullTimeOuts As Integer
        Public Home30sTimeOuts As Integer
        Public AwayFullTimeOuts As Integer
        Public Away30sTimeOuts As Integer
        Public MediaTimeOut As Boolean
        Public PossessionArrow As Integer
        Public BonusHome As Boolean
        Public BonusAway As Boolean
        Public Momentum As Integer
        Public HomeScore() As Integer
        Public VisitorScore() As Integer
        Public Possession As Integer
        Public Defenders As Integer
        Public BallPosition As Integer 'off location
        Public PlayerWithBall As Integer
        Public PotentialAssistBy As Integer
        Public BasketScored As Boolean
        Public IsEndOfGame As Boolean
        Public IsStartOfGame As Boolean
        Public IsInbounds As Boolean
        Public IsDeadball As Boolean
        Public IsTimeout As Boolean
        Public IsNewPossession As Boolean
        Public FoulOnPlay As Boolean
        Public EndGameCalled As Boolean
        Public TimeOffClock As Integer
        Public OffenseLocation() As Integer
        Public DefenseLocation() As Integer
        Public DefenseLocation2() As Integer
        Public HomeTech As Boolean
        Public VisitorTech As Boolean
        Public FastSim As Boolean
        Public LeadChanges As Integer
        Public Ties As Integer
        Public LastTime As Integer
        Public LastHome As Integer
        Public LastAway As Integer
        ''' <summary>
        ''' HomeScore and VisitorScore get 16 slots (0 to 15) and each location array gets 17 slots
        ''' (0 to 16), so an index of 16 is the highest valid location.
        ''' </summary>
        Public Sub Initialize()
            ReDim HomeScore(15)
            ReDim VisitorScore(15)
            ReDim OffenseLocation(16)
            ReDim DefenseLocation(16)
            ReDim DefenseLocation2(16)
        End Sub
    End Structure
    ''' <summary>
    ''' Saves the final score of the current tournament game, then copies the winner's team ID into
    ''' the Home or Away column of the Scores row for the next bracket game.
    ''' </summary>
    Private Sub UpdateTournament()
        Dim lstData As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim dictResults As New List(Of Dictionary(Of String, Object))
        Dim strSQL As String
        Dim winner As Integer
        Dim nextgamenumber As Integer
        ' The game number and region are copied to locals up front, and every bracket decision
        ' below reads only these copies.
        Dim gamenumber As Integer = iTMGameNumber
        Dim region As Integer = iTMRegion

        lstData = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@HomeScore",
                                                                                    .value = mWorking.ScoreHome})
        lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@AwayScore",
                                                                                    .value = mWorking.ScoreAway})
        lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@HomeTeam",
                                                                                    .value = iTMHome})
        lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@AwayTeam",
                                                                                    .value = iTMAway})

        strSQL = "UPDATE Scores SET HomeScore = @HomeScore, AwayScore = @AwayScore WHERE Home = @HomeTeam AND Away = @AwayTeam"

        ' All values are passed as named parameters instead of being joined into the SQL text; the
        ' row is found by the home and away team pair.
        g_miscDB.preparedInsert(strSQL, lstData, Nothing)

        ' A tie goes to the else branch, so the away team is recorded as the winner.
        If mWorking.ScoreHome > mWorking.ScoreAway Then
            winner = iTMHome
        Else
            winner = iTMAway
        End If

        ' Regions 1 to 4 follow a 15-game bracket: first-round pairs (1,8), (2,7), (3,6) and (4,5)
        ' feed games 9 to 12, then (9,12) feeds 13, (10,11) feeds 14, and (13,14) feeds 15.
        ' Example: the winner of game 7 goes to game 10.
        If region <= 4 Then
            If gamenumber = 1 Or gamenumber = 8 Then
                nextgamenumber = 9
            ElseIf gamenumber = 2 Or gamenumber = 7 Then
                nextgamenumber = 10
            ElseIf gamenumber = 3 Or gamenumber = 6 Then
                nextgamenumber = 11
            ElseIf gamenumber = 4 Or gamenumber = 5 Then
                nextgamenumber = 12
            ElseIf gamenumber = 9 Or gamenumber = 12 Then
                nextgamenumber = 13
            ElseIf gamenumber = 10 Or gamenumber = 11 Then
                nextgamenumber = 14
            ElseIf gamenumber = 13 Or gamenumber = 14 Then
                nextgamenumber = 15
            ElseIf gamenumber = 15 Then
                nextgamenumber = 100
            End If
        Else
            ' In any region above 4, games 1 and 2 both feed a third game, marked by the value
            ' 200; every other game there leaves nextgamenumber at 0, so the winner is not moved.
            If gamenumber = 1 Or gamenumber = 2 Then
                nextgamenumber = 200
            Else
                nextgamenumber = 0
            End If
        End If

        ' Values below 100 are real game numbers inside the same region, while 100 and 200 mark
        ' moves into region 5 rows, which need fixed SQL targets.
        If nextgamenumber > 0 Then
            If nextgamenumber < 100 Then
                ' The listed games fill the Home side of their next game and their partners fill
                ' the Away side. Example: game 9 goes to Home of game 13 and game 12 goes to Away
                ' of game 13.
                If gamenumber = 1 Or gamenumber = 2 Or gamenumber = 5 Or
                    gamenumber = 6 Or gamenumber = 9 Or gamenumber = 10 Or gamenumber = 13 Then
                    lstData = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Home",
                                                                                                 .value = winner})
                    lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Region",
                                                                                                 .value = region})
                    lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@GameNumber",
                                                                                                 .value = nextgamenumber})
                    strSQL = "UPDATE Scores SET Home = @Home WHERE Region = @Region AND GameNumber = @GameNumber"
                Else
                    lstData = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Away",
                                                                                                  .value = winner})
                    lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Region",
                                                                                                  .value = region})
                    lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@GameNumber",
                                                                                                  .value = nextgamenumber})
                    strSQL = "UPDATE Scores SET Away = @Away WHERE Region = @Region AND GameNumber = @GameNumber"
                End If
            Else
                If nextgamenumber = 100 Then
                    ' In a 64-team field the four region champions are paired into region 5 games
                    ' 1 and 2 (region 1 against region 3, and region 2 against region 4); for any
                    ' other team count only regions 1 and 2 are placed, both into game 3.
                    If iTMTeamsUsed = 64 Then
                        If region = 1 Then
                            lstData = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                            lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Home",
                                                                                                        .value = winner})
                            strSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 1"
                        ElseIf region = 2 Then
                            lstData = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                            lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Home",
                                                                                                        .value = winner})
                            strSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 2"
                        ElseIf region = 3 Then
                            lstData = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                            lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Away",
                                                                                                        .value = winner})
                            strSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 1"
                        ElseIf region = 4 Then
                            lstData = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                            lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Away",
                                                                                                        .value = winner})
                            strSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 2"
                        End If
                    Else
                        If region = 1 Then
                            lstData = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                            lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Home",
                                                                                                        .value = winner})
                            strSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 3"
                        ElseIf region = 2 Then
                            lstData = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                            lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Away",
                                                                                                        .value = winner})
                            strSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 3"
                        End If
                    End If

                Else
                    ' Here nextgamenumber is 200: the winner of region 5 game 1 becomes Home and
                    ' the winner of game 2 becomes Away in region 5 game 3.
                    If gamenumber = 1 Then
                        lstData = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                        lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Home",
                                                                                                        .value = winner})
                        strSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 3"
                    ElseIf gamenumber = 2 Then
                        lstData = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                        lstData.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Away",
                                                                                                        .value = winner})
                        strSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 3"
                    End If

                End If
            End If

            ' A single call runs whichever statement and parameter list the branches above picked
            ' for advancing the winner.
            g_miscDB.preparedInsert(strSQL, lstData, Nothing)
        End If

        ' This runs whether or not a winner was advanced, with the path built from the application
        ' folder and TMFile.
        BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/tournaments/" & TMFile)
    End Sub

    ''' <summary>
    ''' Returns "3 Points", "2 Points", "Miss", "Block" or "Block2", and sets BasketScored,
    ''' IsInbounds, FoulOnPlay and any shooting-foul data as it goes.
    ''' </summary>
    Public Function GetShotResult() As String
        Dim strReturn As String
        Dim decShotPerc As Integer
        Dim intRandom As Integer
        Dim intBlock As Integer
        Dim intBlock2 As Integer
        Dim intTotalPerc As Integer
        Dim intTiredness As Integer
        Dim intShotBlock As Integer
        Dim intShotBlock2 As Integer

        ' The shot clock is saved into SecondsOff before ResetShotClock can run on a made basket;
        ' without this order the saved value would be the value after the reset.
        mWorking.SecondsOff = mWorking.ShotClock

        decShotPerc = 0

        'Get random number
        intRandom = 0
        ' The roll's upper bound shrinks as BallPosition rises (105, 90, then 80), and a shot
        ' scores when the roll is at or below the final percentage, so a given percentage converts
        ' less often at low position numbers.
        If mWorking.BallPosition <= 5 Then
            intRandom = RandomRange(1, 105)
        ElseIf mWorking.BallPosition <= 9 Then
            intRandom = RandomRange(1, 90)
        Else
            intRandom = RandomRange(1, 80)
        End If

        'Get base FG percentage based on position from basket
        If bPutback = True Then
            If mWorking.BallPosition = 16 Then
                decShotPerc = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD
            Else
                ' A putback away from location 16 blends the two inside ratings 20/80; for
                ' example, FGI 50 and FGD 70 give Int(10 + 56) = 66.
                decShotPerc = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.2 + _
                                  mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD * 0.8)
            End If
        Else
            ' Only non-putback shots reach this table and the team, fatigue, passer and momentum
            ' adjustments that follow, so a putback keeps its raw rating here.
            If mWorking.BallPosition <= 5 Then
                decShotPerc = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_3PT
            ElseIf mWorking.BallPosition < 12 Or mWorking.BallPosition = 14 Then
                decShotPerc = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGJ
            ElseIf mWorking.BallPosition < 15 Then
                decShotPerc = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI
            ElseIf mWorking.BallPosition = 15 Then
                ' Location 15 blends the ratings 40/60; for example, FGI 50 and FGD 70 give Int(20
                ' + 42) = 62. A BallPosition outside 0 to 16 matches no branch and leaves the
                ' percentage at 0.
                decShotPerc = Int(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGI * 0.4 + _
                                  mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD * 0.6)
            ElseIf mWorking.BallPosition = 16 Then
                decShotPerc = mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_FGD
            End If

            'Check offense vs defense ratings and notch it up if need be
            If mWorking.Defenders = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    decShotPerc = Int(decShotPerc * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    decShotPerc = Int(decShotPerc * 1.05)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    decShotPerc = Int(decShotPerc * 1.1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    decShotPerc = Int(decShotPerc * 1.15)
                Else
                    decShotPerc = Int(decShotPerc * 1.2)
                End If
            ElseIf mWorking.Defenders = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    decShotPerc = Int(decShotPerc * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    decShotPerc = Int(decShotPerc * 1.05)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    decShotPerc = Int(decShotPerc * 1.1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    decShotPerc = Int(decShotPerc * 1.15)
                Else
                    decShotPerc = Int(decShotPerc * 1.2)
                End If
            ElseIf mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense >= 1.25 Then
                ' When the shooting team's TeamOffense is at least 1.25 times the defending team's
                ' TeamOffense, the multiplier runs from 0.95 at TeamDefense 50 or above up to 1.05
                ' below 20.
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    decShotPerc = Int(decShotPerc * 0.95)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    decShotPerc = Int(decShotPerc * 0.97)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    decShotPerc = Int(decShotPerc * 0.99)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    decShotPerc = Int(decShotPerc * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 25 Then
                    decShotPerc = Int(decShotPerc * 1.01)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 20 Then
                    decShotPerc = Int(decShotPerc * 1.03)
                Else
                    decShotPerc = Int(decShotPerc * 1.05)
                End If
            ElseIf mTeam(mWorking.Possession).TeamOffense / mTeam(mWorking.Defenders).TeamOffense < 0.55 Then
                ' A ratio under 0.55 can only keep or lower the percentage, down to 0.85 against a
                ' TeamDefense of 50 or more.
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    decShotPerc = Int(decShotPerc * 0.85)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    decShotPerc = Int(decShotPerc * 0.9)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    decShotPerc = Int(decShotPerc * 0.93)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 35 Then
                    decShotPerc = Int(decShotPerc * 0.95)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    decShotPerc = Int(decShotPerc * 0.97)
                Else
                    decShotPerc = Int(decShotPerc * 1)
                End If
            Else
                ' For the usual middle ratio, TeamDefense 42 gives 0.98, so a base of 50 becomes
                ' Int(49) = 49.
                If mTeam(mWorking.Defenders).TeamDefense >= 50 Then
                    decShotPerc = Int(decShotPerc * 0.92)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 45 Then
                    decShotPerc = Int(decShotPerc * 0.95)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 40 Then
                    decShotPerc = Int(decShotPerc * 0.98)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 30 Then
                    decShotPerc = Int(decShotPerc * 1)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 25 Then
                    decShotPerc = Int(decShotPerc * 1.02)
                ElseIf mTeam(mWorking.Defenders).TeamDefense >= 20 Then
                    decShotPerc = Int(decShotPerc * 1.05)
                Else
                    decShotPerc = Int(decShotPerc * 1.1)
                End If
            End If
            'reduction for tired players
            intTiredness = Int((90 - mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_CurrentEnergy) / 10)

            ' Tiredness is Int((90 - energy) / 10): energy 60 takes off 3 points. Energy above 90
            ' gives a negative value, because Int rounds down, so 95 gives Int(-0.5) = -1 and adds
            ' a point.
            decShotPerc = decShotPerc - intTiredness

            'adjust for player passer
            If mWorking.PotentialAssistBy <> 0 Then
                ' Only a recorded passer counts: a passing rating of 90 or more adds one point, a
                ' rating of 45 or less takes one off, and anything between leaves the percentage
                ' unchanged.
                If mPlayers(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing >= 90 Then
                    decShotPerc = decShotPerc + 1
                ElseIf mPlayers(mWorking.Possession, mWorking.PotentialAssistBy).Rating_Passing <= 45 Then
                    decShotPerc = decShotPerc - 1
                End If
            End If


            ' Momentum helps only the team it favours, positive for possession 0 and negative for
            ' possession 1, adding one point per full 5; for example, momentum -12 adds Int(2.4) =
            ' 2 for possession 1.
            If mWorking.Possession = 0 And mWorking.Momentum > 0 Then
                decShotPerc = decShotPerc + Int(mWorking.Momentum / 5)
            ElseIf mWorking.Possession = 1 And mWorking.Momentum < 0 Then
                decShotPerc = decShotPerc + Int(mWorking.Momentum * -1 / 5)
            End If
        End If

        ' A 0 in DefenseLocation means nobody guards this spot; both block values then stay 0, and
        ' the foul check further down is skipped.
        intDefender = mWorking.DefenseLocation(mWorking.BallPosition)

        If intDefender = 0 Then
            intShotBlock = 0
            intBlock = 0
        Else
            If mInGame(mWorking.Defenders, intDefender).Rating_Block > 80 Then
                ' Only a block rating above 80 gives a flat penalty, one point per 6 above 80; for
                ' example, a rating of 92 gives Int(12 / 6) = 2.
                intShotBlock = Int((mInGame(mWorking.Defenders, intDefender).Rating_Block - 80) / 6)
            Else
                intShotBlock = 0
            End If

            'Changes to dunk block rates (8/4/16)
            If mInGame(mWorking.Defenders, intDefender).Rating_Block >= 50 Then
                ' This is the chance out of 100 that the defender blocks the shot outright. A
                ' rating of 92 gives Int(73.6) = 73, which becomes Int(87.6) = 87 at location 13
                ' and then Int(65.25) = 65 if the defender's Position is 2 or lower.
                intBlock = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.8)
            ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Block >= 40 Then
                intBlock = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.825)
            ElseIf mInGame(mWorking.Defenders, intDefender).Rating_Block <= 25 Then
                intBlock = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.65)
            Else
                intBlock = Int(mInGame(mWorking.Defenders, intDefender).Rating_Block * 0.85)
            End If

            ' A dunk at location 16 by a player with any dunk preference halves the block chance;
            ' locations 8 to 11 raise it by 10 percent, other locations of 12 and up by 20
            ' percent, and everything 7 and below keeps only 30 percent.
            If mWorking.BallPosition = 16 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk > 0 Then
                intBlock = Int(intBlock * 0.5)
            ElseIf mWorking.BallPosition > 7 And mWorking.BallPosition < 12 Then
                intBlock = Int(intBlock * 1.1)
            ElseIf mWorking.BallPosition >= 12 Then
                intBlock = Int(intBlock * 1.2)
            Else
                intBlock = Int(intBlock * 0.3)
            End If

            If mInGame(mWorking.Defenders, intDefender).Position <= 2 Then
                intBlock = Int(intBlock * 0.75)
            End If
        End If

        ' The second defender uses the same steps with slightly lower base factors and a larger
        ' 1.4 factor at locations 12 and up, but without the guard reduction.
        intDefender2 = mWorking.DefenseLocation2(mWorking.BallPosition)

        If intDefender2 = 0 Then
            intShotBlock2 = 0
            intBlock2 = 0
        Else
            If mInGame(mWorking.Defenders, intDefender2).Rating_Block > 80 Then
                intShotBlock2 = Int((mInGame(mWorking.Defenders, intDefender2).Rating_Block - 80) / 6)
            Else
                intShotBlock2 = 0
            End If

            'Changes to dunk block rates (8/4/16)
            If mInGame(mWorking.Defenders, intDefender2).Rating_Block >= 50 Then
                intBlock2 = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.75)
            ElseIf mInGame(mWorking.Defenders, intDefender2).Rating_Block >= 40 Then
                intBlock2 = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.8)
            ElseIf mInGame(mWorking.Defenders, intDefender2).Rating_Block <= 25 Then
                intBlock2 = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.65)
            Else
                intBlock2 = Int(mInGame(mWorking.Defenders, intDefender2).Rating_Block * 0.85)
            End If

            If mWorking.BallPosition = 16 And mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk > 0 Then
                intBlock2 = Int(intBlock2 * 0.5)
            ElseIf mWorking.BallPosition > 7 And mWorking.BallPosition < 12 Then
                intBlock2 = Int(intBlock2 * 1.1)
            ElseIf mWorking.BallPosition >= 12 Then
                intBlock2 = Int(intBlock2 * 1.4)
            Else
                intBlock2 = Int(intBlock2 * 0.3)
            End If
        End If

        'make a block shot
        Dim doBlock As Boolean = False
        ' The first defender rolls first and the second defender rolls only if that fails. A
        ' successful roll sets its value to 1000, which is later subtracted from the percentage so
        ' the shot cannot go in and is labelled as a block.
        If RandomRange(1, 100) <= intBlock Then
            intBlock = 1000
            intBlock2 = 0
            doBlock = True
        Else
            intBlock = 0

            'Block shot by player 2
            If RandomRange(1, 100) <= intBlock2 Then
                intBlock2 = 1000

                doBlock = True
            Else
                intBlock2 = 0
            End If
        End If

        ' With no block, intBlock and intBlock2 are already 0 here, so only the flat penalties
        ' from defenders rated above 80 remain, and only at locations 12 and up other than 14.
        If doBlock = False Then
            If mWorking.BallPosition >= 12 And mWorking.BallPosition <> 14 Then
                intShotBlock = intShotBlock + intBlock
                intShotBlock2 = intShotBlock2 + intBlock2

                If intShotBlock < 0 Then intShotBlock = 0
                If intShotBlock2 < 0 Then intShotBlock2 = 0
            Else
                intShotBlock = 0
                intShotBlock2 = 0
            End If
        Else
            intShotBlock = intBlock
            intShotBlock2 = intBlock2
        End If

        ' The result can go below zero, for example after a 1000 block value, and then no roll can
        ' succeed.
        intTotalPerc = decShotPerc - intShotBlock - intShotBlock2

        'adjust for offensive rebound potential
        If mWorking.ShotClock > 15 Then
            ' This applies only while more than 15 seconds remain on the shot clock. When team 0
            ' shoots, team 0's CrashDefReb above 6 subtracts the excess and team 1's CrashOffReb
            ' above 6 adds it, and the reverse when team 1 shoots. For example, a setting of 9
            ' moves the percentage by 3.
            If mWorking.Possession = 0 Then
                If mCoach(0).CrashDefReb > 6 Then
                    intTotalPerc = intTotalPerc - (mCoach(0).CrashDefReb - 6)
                End If
                If mCoach(1).CrashOffReb > 6 Then
                    intTotalPerc = intTotalPerc + (mCoach(1).CrashOffReb - 6)
                End If
            Else
                If mCoach(1).CrashDefReb > 6 Then
                    intTotalPerc = intTotalPerc - (mCoach(1).CrashDefReb - 6)
                End If
                If mCoach(0).CrashOffReb > 6 Then
                    intTotalPerc = intTotalPerc + (mCoach(0).CrashOffReb - 6)
                End If
            End If
        End If


        ' CheckForFoul is called only when there is a primary defender at the ball's location, and
        ' its result is stored in FoulOnPlay for the rest of the method and for later code.
        If intDefender > 0 Then
            mWorking.FoulOnPlay = CheckForFoul()
            If mWorking.FoulOnPlay = True Then
                'adjust percentage down if foul on play
                If mWorking.BallPosition > 7 Then
                    ' A fouled shot keeps 45 percent of its chance at locations above 7 and only
                    ' 15 percent at 7 or below; a negative total stays negative after scaling.
                    intTotalPerc = Int(intTotalPerc * 0.45)
                Else
                    intTotalPerc = Int(intTotalPerc * 0.15)
                End If

            End If
        End If
        ' Locations 0 to 5 are worth three points and all others two. A make resets the shot clock
        ' and clears IsInbounds, while a miss leaves the ball live.
        If mWorking.BallPosition <= 5 Then
            If intRandom <= intTotalPerc Then
                ResetShotClock(True)
                strReturn = "3 Points"
                mWorking.BasketScored = True
                mWorking.IsInbounds = False
            Else
                strReturn = "Miss"
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
            End If
        Else
            If intRandom <= intTotalPerc Then
                ResetShotClock(True)
                strReturn = "2 Points"
                mWorking.BasketScored = True
                mWorking.IsInbounds = False
            Else
                strReturn = "Miss"
                mWorking.BasketScored = False
                mWorking.IsInbounds = True
            End If
        End If

        ' A miss is relabelled as a block only when no foul was called; the 1000 marker shows
        ' which defender made it.
        If strReturn = "Miss" And mWorking.FoulOnPlay = False Then
            If doBlock = True And intShotBlock >= 1000 Then
                strReturn = "Block"
            ElseIf doBlock = True And intShotBlock2 >= 1000 Then
                strReturn = "Block2"
            Else
                strReturn = "Miss"
            End If
        End If

        If mWorking.FoulOnPlay = True Then
            mPossession.IsShootingFoul = True
            ' The number of free throws depends on the shot: 3 for a missed or blocked attempt
            ' from locations 0 to 5, 2 for one from further in, and 1 for a made shot.
            If mWorking.BallPosition <= 5 And (strReturn = "Miss" Or strReturn = "Block" Or strReturn = "Block2") Then
                mPossession.FoulShotsLeft = 3
            ElseIf mWorking.BallPosition > 5 And (strReturn = "Miss" Or strReturn = "Block" Or strReturn = "Block2") Then
                mPossession.FoulShotsLeft = 2
            Else
                mPossession.FoulShotsLeft = 1
            End If

            ' The shooter and team are saved so the free-throw code knows who shoots.
            ShootingPlayer = mWorking.PlayerWithBall
            ShootingTeam = mWorking.Possession
        End If

        Return strReturn
    End Function

    ''' <summary>
    ''' Compares intPlayer with each of the five lineup entries for the team; any match gives True.
    ''' </summary>
    Function IsInGameAlready(ByVal intTeam As Integer, ByVal intPlayer As Integer) As Boolean
        Dim bInGame As Boolean
        Dim i As Integer

        bInGame = False

        For i = 1 To 5
            If intPlayer = intLineup(intTeam, i) Then bInGame = True
        Next

        Return bInGame
    End Function

    ''' <summary>
    ''' The player is found by matching PlayerID; if no player matches, intFouls keeps its default
    ''' of 0.
    ''' </summary>
    Function IsInFoulTrouble(ByVal intTeam As Integer, ByVal intPlayer As Integer) As Boolean
        Dim bInTrouble As Boolean
        Dim intFouls As Integer
        Dim i As Integer
        Dim bClose As Boolean

        bInTrouble = False

        For i = 1 To mTeam(intTeam).NumPlayers
            If mPlayers(intTeam, i).PlayerID = intPlayer Then
                intFouls = mStats(intTeam, i).Fouls
                'if fouled out set fouls to max so they can't get back in game
                If mPlayers(intTeam, i).IsOutOfGame = True Then
                    ' A player who is out of the game is counted as having 5 fouls, which always
                    ' counts as trouble below, so he is never seen as available again.
                    intFouls = 5
                End If
            End If
        Next

        ' bClose is True unless the team trails by 10 or more; for example, down 8 gives -8 > -10,
        ' which is close, while down 10 is not close.
        If intTeam = 0 Then
            If mWorking.ScoreHome - mWorking.ScoreAway > -10 Then
                bClose = True
            Else
                bClose = False
            End If
        ElseIf intTeam = 1 Then
            If mWorking.ScoreAway - mWorking.ScoreHome > -10 Then
                bClose = True
            Else
                bClose = False
            End If
        End If

        ' Fouls allowed in the first half are 1 when Minutes is above 6 or at most 1, and 1 when
        ' Minutes is 2 to 6, or 2 when the team is trailing by 10 or more.
        If intFouls = 5 Then
            bInTrouble = True
        ElseIf mWorking.Half = 1 And (mWorking.Minutes > 6 Or mWorking.Minutes <= 1) Then
            ' This applies when Minutes is above 6 or at most 1 in the first half: 2 or more fouls
            ' count as trouble.
            If intFouls >= 2 Then
                bInTrouble = True
            End If
        ElseIf mWorking.Half = 1 And mWorking.Minutes <= 6 Then
            ' This applies when Minutes is 2 to 6 in the first half: 3 fouls always count, and
            ' exactly 2 count only when bClose is True.
            If intFouls >= 3 Then
                bInTrouble = True
            ElseIf intFouls = 2 Then
                If bClose = True Then
                    bInTrouble = True
                End If
            End If
        ElseIf mWorking.Half = 2 And mWorking.Minutes > 14 Then
            ' In the second half, 3 fouls count as trouble when Minutes is above 14, and 4 count
            ' when Minutes is 6 to 14. At 5 minutes or below, or in any other Half value, only 5
            ' fouls do.
            If intFouls >= 3 Then
                bInTrouble = True
            End If
        ElseIf mWorking.Half = 2 And mWorking.Minutes > 5 Then
            If intFouls >= 4 Then
                bInTrouble = True
            End If
        End If

        Return bInTrouble
    End Function

    ''' <summary>
    ''' Finds the player by PlayerID and reports tired once current energy is at or below the SubOut
    ''' threshold; an unknown ID gives False.
    ''' </summary>
    Function IsPlayerTired(ByVal intTeam As Integer, ByVal intPlayer As Integer) As Boolean
        Dim bTired As Boolean
        Dim i As Integer

        bTired = False

        For i = 1 To mTeam(intTeam).NumPlayers
            If mPlayers(intTeam, i).PlayerID = intPlayer Then
                If mPlayers(intTeam, i).Rating_CurrentEnergy <= mPlayers(intTeam, i).SubOut Then
                    bTired = True
                End If
            End If
        Next

        Return bTired
    End Function

    ''' <summary>
    ''' Finds the player by PlayerID; the player qualifies if his listed Position equals
    ''' intPositionNeeded or he has the depth flag for that slot, using 1 for PG through 5 for C.
    ''' </summary>
    Function CanPlayPosition(ByVal intTeam As Integer, ByVal intPlayer As Integer, ByVal intPositionNeeded As Integer, ByVal bExpand As Boolean) As Boolean
        Dim bCanPlay As Boolean
        Dim i As Integer

        bCanPlay = False

        For i = 1 To mTeam(intTeam).NumPlayers
            If mPlayers(intTeam, i).PlayerID = intPlayer Then
                If mPlayers(intTeam, i).Position = intPositionNeeded Then
                    bCanPlay = True
                ElseIf mPlayers(intTeam, i).DepthPG = True And intPositionNeeded = 1 Then
                    bCanPlay = True
                ElseIf mPlayers(intTeam, i).DepthSG = True And intPositionNeeded = 2 Then
                    bCanPlay = True
                ElseIf mPlayers(intTeam, i).DepthSF = True And intPositionNeeded = 3 Then
                    bCanPlay = True
                ElseIf mPlayers(intTeam, i).DepthPF = True And intPositionNeeded = 4 Then
                    bCanPlay = True
                ElseIf mPlayers(intTeam, i).DepthC = True And intPositionNeeded = 5 Then
                    bCanPlay = True
                End If
                ' Expansion is tried only after a strict failure and checks depth flags alone:
                ' positions 1 and 2 accept PG, SG or SF, position 3 accepts SG, SF or PF, and
                ' positions 4 and up accept SF, PF or C.
                If bExpand = True And bCanPlay = False Then
                    If intPositionNeeded <= 2 Then
                        If mPlayers(intTeam, i).DepthPG = True Or mPlayers(intTeam, i).DepthSG = True Or mPlayers(intTeam, i).DepthSF = True Then
                            bCanPlay = True
                        End If
                    End If
                    If intPositionNeeded = 3 Then
                        If mPlayers(intTeam, i).DepthSG = True Or mPlayers(intTeam, i).DepthSF = True Or mPlayers(intTeam, i).DepthPF = True Then
                            bCanPlay = True
                        End If
                    End If
                    If intPositionNeeded >= 4 Then
                        If mPlayers(intTeam, i).DepthSF = True Or mPlayers(intTeam, i).DepthPF = True Or mPlayers(intTeam, i).DepthC = True Then
                            bCanPlay = True
                        End If
                    End If
                End If
            End If
        Next

        Return bCanPlay
    End Function
End Class
