' Builds two draft files in the current save folder from the in-memory player list: a short rookie
' list and a detailed draft pool with ratings, season stats and shot tendencies. DumpRookies first
' fills rookies.cbb, a fresh copy of the editor.db template, with one row per declaring player. It
' then does the same for PBdraft.rkf from the ddscbpool.db template, keeping only declaring
' players who clear a potential threshold or belong to a human-owned team. Both stages share the
' global g_miscDB, which points at each file in turn and is passed to BackupAndClean before being
' set to Nothing. Each pool entry's shot tendencies are copied, with small random jitter, from the
' closest matching template player in g_playercreationDB.
Imports System.Collections.Generic
Imports System.Net.Mail
Imports EVVITO.ModAILeague
Imports EVVITO.ModAIRecruit
Imports EVVITO.ModGlobals
Imports EVVITO.ModTicker
Imports EVVITO.ModTradeView
Imports ElectricUI.Au.DataAccess

Partial Module modProcesses
    ''' <summary>
    ''' Takes no arguments and returns nothing; it reads PlayerList, TeamList, CoachList and
    ''' CurrentStatsList, and the results exist only in the two files under the save folder named by
    ''' League.GetSaveName.
    ''' </summary>
    Public Sub DumpRookies()

        Dim intLoopB As Integer
        Dim intSimilarCounter As Integer
        Dim intLocMin As Integer
        Dim intPerim As Integer
        Dim intPost As Integer
        Dim intLocMax As Integer
        Dim intSimilarID As Integer
        Dim intAdjust As Integer
        Dim intChance As Integer

        ' Each insert builds a new list, so parameters from one player never carry over into the
        ' next player's row.
        Dim parameters As New List(Of insertParameterSQLite)

        Dim dbPath As String
        Dim strSQL As String
        ' Holds Players rows from g_playercreationDB; the tendency search reuses it, first for the
        ' whole table and then for the single chosen template row.
        Dim rowCollection As New List(Of Dictionary(Of String, Object))

        '// creating and filling the rookies table in the save folder
        g_miscDB = Nothing

        ' Any earlier rookies.cbb is deleted first, so the copy below always starts from the empty
        ' template and players from a previous run are not kept.
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/rookies.cbb") Then
            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/rookies.cbb")
        End If

        ' The template's schema must already contain the Rookies table that the insert below
        ' targets.
        FileCopy(My.Application.Info.DirectoryPath & "/app/data/editor.db", My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/rookies.cbb")

        dbPath = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/rookies.cbb"
        g_miscDB = New SQLite(dbPath, True, False)

        ' PlayerList is indexed from 1 to Count here; an empty list skips the loop and leaves the
        ' Rookies table empty.
        For intLoopB = 1 To PlayerList.Count

            ' Only players flagged as declaring get a row; everyone else is skipped without any
            ' change.
            If PlayerList.Item(intLoopB).Declaring Then
                With PlayerList.Item(intLoopB)

                    parameters = New List(Of insertParameterSQLite)
                    parameters.Add(New insertParameterSQLite With {.name = "@RookieID", .value = PlayerList.Item(intLoopB).PlayerID})
                    parameters.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = (PlayerList.Item(intLoopB).GetFirstName & " " & PlayerList.Item(intLoopB).GetLastName)})
                    ' The potential credits value comes from CreditsPot as it stands; no rounding
                    ' or range check is applied here.
                    parameters.Add(New insertParameterSQLite With {.name = "@Credits", .value = PlayerList.Item(intLoopB).CreditsPot})
                    ' TeamID 0 or less means the player has no team, so TeamList and CoachList are
                    ' never indexed with it.
                    If .TeamID > 0 Then
                        ' The coach ID comes from GetCoachID(1) on the player's team, and the next
                        ' line uses the same ID to look up that coach's first and last name in
                        ' CoachList.
                        parameters.Add(New insertParameterSQLite With {.name = "@CoachID", .value = TeamList.Item(PlayerList.Item(intLoopB).TeamID).GetCoachID(1)})
                        parameters.Add(New insertParameterSQLite With {.name = "@CoachName", .value = (CoachList.Item(TeamList.Item(PlayerList.Item(intLoopB).TeamID).GetCoachID(1)).GetFirstName & " " & CoachList.Item(TeamList.Item(PlayerList.Item(intLoopB).TeamID).GetCoachID(1)).GetLastName)})
                        parameters.Add(New insertParameterSQLite With {.name = "@School", .value = TeamList.Item(PlayerList.Item(intLoopB).TeamID).GetSchoolName})
                    Else
                        ' Teamless players get CoachID 0, a single-space coach name and the school
                        ' "none", so every row still binds all seven parameters.
                        parameters.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
                        parameters.Add(New insertParameterSQLite With {.name = "@CoachName", .value = " "})
                        parameters.Add(New insertParameterSQLite With {.name = "@School", .value = "none"})
                    End If
                    parameters.Add(New insertParameterSQLite With {.name = "@Position", .value = PlayerList.Item(intLoopB).Position})


                    strSQL = "INSERT INTO Rookies (RookieID, PlayerName, Credits, CoachID, CoachName, School, Position) VALUES (@RookieID, @PlayerName, @Credits, @CoachID, @CoachName, @School, @Position)"
                    g_miscDB.preparedInsert(strSQL, parameters, Nothing) '//use the new insert function to improve security and integrity
                End With
            End If
        Next


        ' Hands the finished rookie database and its path to BackupAndClean before the shared
        ' handle is dropped.
        BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/rookies.cbb")

        '// here we close the opened database and begin processing the PBdraft.rkf
        g_miscDB = Nothing

        ' The draft pool starts from the ddscbpool.db template, which must hold the wide Rookies
        ' table used by the second insert.
        FileCopy(My.Application.Info.DirectoryPath & "/app/data/ddscbpool.db", My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/PBdraft.rkf")

        dbPath = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/PBdraft.rkf"
        g_miscDB = New SQLite(dbPath, True, False)

        ' The second pass walks the same PlayerList but applies a stricter filter than the first,
        ' so PBdraft.rkf can hold fewer players than rookies.cbb.
        For intLoopB = 1 To PlayerList.Count
            ' The flag is declared with an initializer inside the loop, so it is reset to False
            ' for every player and cannot leak from the previous one.
            Dim blnOwnerBias As Boolean = False
            If PlayerList.Item(intLoopB).TeamID > 0 Then
                blnOwnerBias = TeamList.Item(PlayerList.Item(intLoopB).TeamID).HumanOwned
            End If
            ' Sums six potential ratings (index 2) and leaves out handling and defender; for
            ' example potentials of 40, 35, 45, 40, 35 and 40 give 235, enough to pass the 230
            ' cut.
            Dim PlayerSum As Integer = (PlayerList.Item(intLoopB).GetScoring(2) + PlayerList.Item(intLoopB).GetPassing(2) + PlayerList.Item(intLoopB).GetOReb(2) + PlayerList.Item(intLoopB).GetDReb(2) + PlayerList.Item(intLoopB).GetBlock(2) + PlayerList.Item(intLoopB).GetSteal(2))
            ' A declaring player enters the pool if scoring potential is at least 40, or the
            ' six-rating sum is at least 230, or the team is human owned; VB's non-short-circuit
            ' And/Or evaluates every part, so PlayerSum is always computed.
            If PlayerList.Item(intLoopB).Declaring And (PlayerList.Item(intLoopB).GetScoring(2) >= 40 Or PlayerSum >= 230 Or blnOwnerBias) Then
                With PlayerList.Item(intLoopB)

                    ' Column order in this list does not need to match the INSERT, because each
                    ' value binds by its @name.
                    parameters = New List(Of insertParameterSQLite)
                    parameters.Add(New insertParameterSQLite With {.name = "@FirstName", .value = PlayerList.Item(intLoopB).GetFirstName})
                    parameters.Add(New insertParameterSQLite With {.name = "@LastName", .value = PlayerList.Item(intLoopB).GetLastName})
                    parameters.Add(New insertParameterSQLite With {.name = "@Position", .value = PlayerList.Item(intLoopB).Position})
                    parameters.Add(New insertParameterSQLite With {.name = "@Age", .value = PlayerList.Item(intLoopB).Age})
                    parameters.Add(New insertParameterSQLite With {.name = "@CollegeYear", .value = PlayerList.Item(intLoopB).Experience})
                    parameters.Add(New insertParameterSQLite With {.name = "@Photo", .value = PlayerList.Item(intLoopB).GetPhoto})
                    parameters.Add(New insertParameterSQLite With {.name = "@Height", .value = PlayerList.Item(intLoopB).Height})
                    parameters.Add(New insertParameterSQLite With {.name = "@DisplayHeight", .value = PlayerList.Item(intLoopB).GetDisplayHeight})
                    parameters.Add(New insertParameterSQLite With {.name = "@Weight", .value = PlayerList.Item(intLoopB).Weight})
                    If .TeamID > 0 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@College", .value = TeamList.Item(PlayerList.Item(intLoopB).TeamID).GetSchoolName})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@College", .value = "none"})
                    End If
                    parameters.Add(New insertParameterSQLite With {.name = "@Consistency", .value = PlayerList.Item(intLoopB).Consistency})
                    ' Greed, loyalty and play-for-winner are not taken from the player; each is
                    ' drawn with RandomRange(1, 100) once per pool entry, so rerunning the dump
                    ' gives different values.
                    parameters.Add(New insertParameterSQLite With {.name = "@Greed", .value = RandomRange(1, 100)})
                    parameters.Add(New insertParameterSQLite With {.name = "@Loyalty", .value = RandomRange(1, 100)})
                    parameters.Add(New insertParameterSQLite With {.name = "@PlayForWinner", .value = RandomRange(1, 100)})
                    parameters.Add(New insertParameterSQLite With {.name = "@PlayingTime", .value = PlayerList.Item(intLoopB).PlayingTime})
                    parameters.Add(New insertParameterSQLite With {.name = "@Personality", .value = PlayerList.Item(intLoopB).Personality})
                    parameters.Add(New insertParameterSQLite With {.name = "@Durability", .value = PlayerList.Item(intLoopB).Durability})
                    parameters.Add(New insertParameterSQLite With {.name = "@WorkEthic", .value = PlayerList.Item(intLoopB).WorkEthic})
                    ' Eight current ratings (index 1) are floored at 30, so a 22 is written as 30
                    ' and a 45 as 45; the floor is passed as the string "30", while values above
                    ' it keep their numeric type.
                    If .GetScoring(1) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Scoring", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Scoring", .value = PlayerList.Item(intLoopB).GetScoring(1)})
                    End If
                    If .GetPassing(1) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Passing", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Passing", .value = PlayerList.Item(intLoopB).GetPassing(1)})
                    End If
                    If .GetHandling(1) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Handling", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Handling", .value = PlayerList.Item(intLoopB).GetHandling(1)})
                    End If
                    If .GetOReb(1) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@OReb", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@OReb", .value = PlayerList.Item(intLoopB).GetOReb(1)})
                    End If
                    If .GetDReb(1) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@DReb", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@DReb", .value = PlayerList.Item(intLoopB).GetDReb(1)})
                    End If
                    If .GetBlock(1) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Block", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Block", .value = PlayerList.Item(intLoopB).GetBlock(1)})
                    End If
                    If .GetSteal(1) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Steal", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Steal", .value = PlayerList.Item(intLoopB).GetSteal(1)})
                    End If
                    If .GetDefender(1) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Defender", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Defender", .value = PlayerList.Item(intLoopB).GetDefender(1)})
                    End If
                    ' Draw-foul, discipline and basketball IQ have no floor, so values below 30
                    ' are written as they are.
                    parameters.Add(New insertParameterSQLite With {.name = "@DrawFoul", .value = PlayerList.Item(intLoopB).GetDrawFoul(1)})
                    parameters.Add(New insertParameterSQLite With {.name = "@Discipline", .value = PlayerList.Item(intLoopB).GetDiscipline(1)})
                    parameters.Add(New insertParameterSQLite With {.name = "@BballIQ", .value = PlayerList.Item(intLoopB).GetBballIQ(1)})
                    ' The same floor of 30 is applied to the eight potential ratings (index 2),
                    ' which keeps the pool's potentials at or above 30.
                    If .GetScoring(2) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Scoring_POT", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Scoring_POT", .value = PlayerList.Item(intLoopB).GetScoring(2)})
                    End If
                    If .GetPassing(2) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Passing_POT", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Passing_POT", .value = PlayerList.Item(intLoopB).GetPassing(2)})
                    End If
                    If .GetHandling(2) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Handling_POT", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Handling_POT", .value = PlayerList.Item(intLoopB).GetHandling(2)})
                    End If
                    If .GetOReb(2) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@OReb_POT", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@OReb_POT", .value = PlayerList.Item(intLoopB).GetOReb(2)})
                    End If
                    If .GetDReb(2) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@DReb_POT", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@DReb_POT", .value = PlayerList.Item(intLoopB).GetDReb(2)})
                    End If
                    If .GetBlock(2) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Block_POT", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Block_POT", .value = PlayerList.Item(intLoopB).GetBlock(2)})
                    End If
                    If .GetSteal(2) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Steal_POT", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Steal_POT", .value = PlayerList.Item(intLoopB).GetSteal(2)})
                    End If
                    If .GetDefender(2) < 30 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@Defender_POT", .value = "30"})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@Defender_POT", .value = PlayerList.Item(intLoopB).GetDefender(2)})
                    End If
                    parameters.Add(New insertParameterSQLite With {.name = "@DrawFoul_POT", .value = PlayerList.Item(intLoopB).GetDrawFoul(2)})
                    parameters.Add(New insertParameterSQLite With {.name = "@Discipline_POT", .value = PlayerList.Item(intLoopB).GetDiscipline(2)})
                    parameters.Add(New insertParameterSQLite With {.name = "@BballIQ_POT", .value = PlayerList.Item(intLoopB).GetBballIQ(2)})


                    ' Season averages come from CurrentStatsList indexed by PlayerID rather than
                    ' by the loop index, so that list must hold an entry for every pool player's
                    ' ID.
                    parameters.Add(New insertParameterSQLite With {.name = "@MPG", .value = CurrentStatsList.Item(PlayerList.Item(intLoopB).PlayerID).MPG})
                    parameters.Add(New insertParameterSQLite With {.name = "@PPG", .value = CurrentStatsList.Item(PlayerList.Item(intLoopB).PlayerID).PPG})
                    parameters.Add(New insertParameterSQLite With {.name = "@APG", .value = CurrentStatsList.Item(PlayerList.Item(intLoopB).PlayerID).APG})
                    parameters.Add(New insertParameterSQLite With {.name = "@RPG", .value = CurrentStatsList.Item(PlayerList.Item(intLoopB).PlayerID).RPG})
                    parameters.Add(New insertParameterSQLite With {.name = "@BPG", .value = CurrentStatsList.Item(PlayerList.Item(intLoopB).PlayerID).BPG})
                    parameters.Add(New insertParameterSQLite With {.name = "@SPG", .value = CurrentStatsList.Item(PlayerList.Item(intLoopB).PlayerID).SPG})
                    parameters.Add(New insertParameterSQLite With {.name = "@TOPG", .value = CurrentStatsList.Item(PlayerList.Item(intLoopB).PlayerID).TOPG})

                    '// code here for studying tendencies and finding a player to base them off
                    intSimilarID = 0
                    ' The best score starts at -10000, so the first template that passes all three
                    ' location checks with an absolute score under 10000 becomes the first
                    ' candidate; intSimilarID 0 means nothing matched yet.
                    intSimilarCounter = -10000
                    ' Perimeter and post preferences are capped at 75 and jumper preference at 70
                    ' before they are used as centres of the matching windows.
                    intPerim = .PrefPerim
                    If intPerim > 75 Then intPerim = 75
                    intPost = .PrefPost
                    If intPost > 75 Then intPost = 75
                    Dim intJumper As Integer = .PrefJumper
                    If intJumper > 70 Then intJumper = 70

                    ' The whole Players table is loaded again for each qualifying player and
                    ' scanned row by row.
                    rowCollection = g_playercreationDB.loadDataListSQL("SELECT * FROM Players")
                    For Each row As Dictionary(Of String, Object) In rowCollection
                        '// check for a close match of the most disliked varaible
                        Dim blnPosLoc3PT As Boolean = False
                        ' The paint check comes first: almost no post preference (1 or less)
                        ' rejects any template with LocPaint above 5, and a preference of 5 or
                        ' less rejects LocPaint above 15.
                        Dim blnPosLocPaint As Boolean = False
                        Dim blnPosLocMid As Boolean = False
                        If intPost <= 1 And row("LocPaint") > 5 Then
                            blnPosLocPaint = False
                        ElseIf intPost <= 5 And row("LocPaint") > 15 Then
                            blnPosLocPaint = False
                        Else
                            ' Otherwise LocPaint must lie within 40 of the post preference when
                            ' the perimeter preference is 5 or less, and within 20 in all other
                            ' cases; for example post 75 and perimeter 30 accept LocPaint from 55
                            ' to 95.
                            If intPerim <= 5 Then
                                intLocMin = intPost - 40
                                intLocMax = intPost + 40
                            Else
                                intLocMin = intPost - 20
                                intLocMax = intPost + 20
                            End If
                            If row("LocPaint") >= intLocMin And row("LocPaint") <= intLocMax Then
                                blnPosLocPaint = True
                            Else
                                blnPosLocPaint = False
                            End If

                        End If
                        ' The three-point check mirrors the paint check, using LocCorner plus
                        ' LocATB against the perimeter preference.
                        If intPerim <= 1 And (row("LocCorner") + row("LocATB")) > 5 Then
                            blnPosLoc3PT = False
                        ElseIf intPerim <= 5 And (row("LocCorner") + row("LocATB")) > 15 Then
                            blnPosLoc3PT = False
                        Else
                            ' The window widens to 40 when the post preference is 5 or less; for
                            ' example perimeter 60 and post 3 accept combined three-point
                            ' locations from 20 to 100.
                            If intPost <= 5 Then
                                intLocMin = intPerim - 40
                                intLocMax = intPerim + 40
                            Else
                                intLocMin = intPerim - 20
                                intLocMax = intPerim + 20
                            End If
                            If (row("LocCorner") + row("LocATB")) >= intLocMin And (row("LocCorner") + row("LocATB")) <= intLocMax Then
                                blnPosLoc3PT = True
                            Else
                                blnPosLoc3PT = False
                            End If
                        End If
                        ' Mid-range always uses a window of 30 around the capped jumper
                        ' preference; a jumper value of 50 accepts LocMidrange from 20 to 80.
                        intLocMin = intJumper - 30
                        intLocMax = intJumper + 30
                        If row("LocMidrange") >= intLocMin And row("LocMidrange") <= intLocMax Then
                            blnPosLocMid = True
                        Else
                            blnPosLocMid = False
                        End If
                        '// do a final check to see if all locations are statistically elite, then ignore the check and try to establish them as a similarity at least.

                        If intPerim <= 5 And intPost <= 5 Then
                            ' When both the perimeter and post preferences are 5 or less, any
                            ' template with LocMidrange of 60 or more passes all three checks,
                            ' whatever the earlier results were.
                            If row("LocMidrange") >= 60 Then
                                blnPosLoc3PT = True
                                blnPosLocPaint = True
                                blnPosLocMid = True
                            End If
                        End If


                        ' Only templates that pass all three location checks are scored; the
                        ' others cannot be chosen except through the random fallback below.
                        If blnPosLoc3PT And blnPosLocPaint And blnPosLocMid Then

                            ' The score starts with a random 1 to 30 and then adds, for seven
                            ' potentials (handling is not included), the template's value minus
                            ' the player's, so gaps of opposite sign can cancel out.
                            intChance = RandomRange(1, 30)
                            '// here is where we determine how similar the tendencies are to the current players, based off skillsets
                            intChance += row("Scoring_POT")
                            intChance -= .GetScoring(2)
                            intChance += row("Passing_POT")
                            intChance -= .GetPassing(2)
                            intChance += row("OReb_POT")
                            intChance -= .GetOReb(2)
                            intChance += row("DReb_POT")
                            intChance -= .GetDReb(2)
                            intChance += row("Block_POT")
                            intChance -= .GetBlock(2)
                            intChance += row("Steal_POT")
                            intChance -= .GetSteal(2)
                            intChance += row("Defender_POT")
                            intChance -= .GetDefender(2)

                            '// players who play a different position get gutted !!!
                            If row("Position") <> .Position Then
                                ' A different position multiplies the score by 20; a score of 12
                                ' becomes 240 and now loses to any same-position template scoring
                                ' under 240 in absolute value.
                                intChance = intChance * 20
                            End If

                            ' Comparing absolute values picks the score closest to zero; on a tie
                            ' the earlier row is kept, because the comparison is strict.
                            If Math.Abs(intChance) < Math.Abs(intSimilarCounter) Then
                                intSimilarCounter = intChance
                                intSimilarID = row("PlayerID")
                            End If
                        End If
                    Next

                    ' If no template passed the location checks, a random ID from RandomRange(1,
                    ' 700) is used; the code below reads rowCollection(0), so the chosen ID must
                    ' exist in Players.
                    If intSimilarID = 0 Then
                        intSimilarID = RandomRange(1, 700)
                    End If
                    ' Reloads just the chosen template row so that its tendency and shooting
                    ' columns can be copied.
                    rowCollection = g_playercreationDB.loadDataListSQL("SELECT * FROM Players WHERE PlayerID =" & intSimilarID)

                    ' DunkRate is copied from the template only when the player's own PrefDunk is
                    ' positive; otherwise it is forced to "0".
                    If .PrefDunk > 0 Then
                        parameters.Add(New insertParameterSQLite With {.name = "@DunkRate", .value = rowCollection(0).Item("DunkRate")})
                    Else
                        parameters.Add(New insertParameterSQLite With {.name = "@DunkRate", .value = "0"})
                    End If
                    parameters.Add(New insertParameterSQLite With {.name = "@RARate", .value = rowCollection(0).Item("RARate")})

                    ' intChance is reused as a running total of the five play-type values, which
                    ' sets Pass further down.
                    intChance = 0
                    If rowCollection(0).Item("DriveKick") > 5 Then
                        ' Play-type values above 5 get a jitter of RandomRange(0, 4) minus 2;
                        ' values of 5 or less are copied unchanged, so small tendencies are never
                        ' nudged.
                        intAdjust = RandomRange(0, 4) - 2
                    Else
                        intAdjust = 0
                    End If
                    intChance += rowCollection(0).Item("DriveKick") + intAdjust
                    parameters.Add(New insertParameterSQLite With {.name = "@DriveKick", .value = rowCollection(0).Item("DriveKick") + intAdjust})

                    If rowCollection(0).Item("DriveShot") > 5 Then
                        intAdjust = RandomRange(0, 4) - 2
                    Else
                        intAdjust = 0
                    End If
                    intChance += rowCollection(0).Item("DriveShot") + intAdjust
                    parameters.Add(New insertParameterSQLite With {.name = "@DriveShot", .value = rowCollection(0).Item("DriveShot") + intAdjust})

                    If rowCollection(0).Item("PostUp") > 5 Then
                        intAdjust = RandomRange(0, 4) - 2
                    Else
                        intAdjust = 0
                    End If
                    ' For PostUp, the jitter is dropped when the adjusted value would reach 100 or
                    ' more, so a template value of 99 stays 99 instead of rising to 100 or 101.
                    If rowCollection(0).Item("PostUp") + intAdjust >= 100 Then intAdjust = 0
                    intChance += rowCollection(0).Item("PostUp") + intAdjust
                    parameters.Add(New insertParameterSQLite With {.name = "@PostUp", .value = rowCollection(0).Item("PostUp") + intAdjust})

                    If rowCollection(0).Item("PullUp") > 5 Then
                        intAdjust = RandomRange(0, 4) - 2
                    Else
                        intAdjust = 0
                    End If
                    intChance += rowCollection(0).Item("PullUp") + intAdjust
                    parameters.Add(New insertParameterSQLite With {.name = "@PullUp", .value = rowCollection(0).Item("PullUp") + intAdjust})

                    If rowCollection(0).Item("CS") > 5 Then
                        intAdjust = RandomRange(0, 4) - 2
                    Else
                        intAdjust = 0
                    End If
                    intChance += rowCollection(0).Item("CS") + intAdjust
                    parameters.Add(New insertParameterSQLite With {.name = "@CS", .value = rowCollection(0).Item("CS") + intAdjust})

                    ' Pass is 100 minus the five adjusted values, so the six play types always
                    ' total 100; for example 20, 15, 10, 25 and 20 give 90 and leave Pass at 10.
                    parameters.Add(New insertParameterSQLite With {.name = "@Pass", .value = 100 - intChance})

                    ' Shot-location shares come straight from the template without jitter, which
                    ' keeps the values that the matching checks tested.
                    parameters.Add(New insertParameterSQLite With {.name = "@LocATB", .value = rowCollection(0).Item("LocATB")})
                    parameters.Add(New insertParameterSQLite With {.name = "@LocCorner", .value = rowCollection(0).Item("LocCorner")})
                    parameters.Add(New insertParameterSQLite With {.name = "@LocMidrange", .value = rowCollection(0).Item("LocMidrange")})
                    parameters.Add(New insertParameterSQLite With {.name = "@LocPaint", .value = rowCollection(0).Item("LocPaint")})

                    ' Rim and in-the-paint percentages come from the template, while mid-range,
                    ' three-point and free-throw percentages come from the player's own ratings.
                    parameters.Add(New insertParameterSQLite With {.name = "@FG_RA", .value = rowCollection(0).Item("FG_RA")})
                    parameters.Add(New insertParameterSQLite With {.name = "@FG_ITP", .value = rowCollection(0).Item("FG_ITP")})
                    parameters.Add(New insertParameterSQLite With {.name = "@FG_MID", .value = PlayerList.Item(intLoopB).GetFGJ(1)})
                    ' The corner three is set to 1.1 times the player's three-point rating,
                    ' truncated by Int; a rating of 35 gives 38.5, which becomes 38.
                    parameters.Add(New insertParameterSQLite With {.name = "@FG_COR", .value = Int(PlayerList.Item(intLoopB).GetFG3(1) * 1.1)})
                    parameters.Add(New insertParameterSQLite With {.name = "@FG_ATB", .value = PlayerList.Item(intLoopB).GetFG3(1)})
                    parameters.Add(New insertParameterSQLite With {.name = "@FT", .value = PlayerList.Item(intLoopB).GetFT(1)})

                    ' The potential shooting values follow the same split as the current ones:
                    ' template values for rim and paint, and the player's index-2 ratings for the
                    ' rest, including the 1.1 corner factor.
                    parameters.Add(New insertParameterSQLite With {.name = "@FG_RA_POT", .value = rowCollection(0).Item("FG_RA_POT")})
                    parameters.Add(New insertParameterSQLite With {.name = "@FG_ITP_POT", .value = rowCollection(0).Item("FG_ITP_POT")})
                    parameters.Add(New insertParameterSQLite With {.name = "@FG_MID_POT", .value = PlayerList.Item(intLoopB).GetFGJ(2)})
                    parameters.Add(New insertParameterSQLite With {.name = "@FG_COR_POT", .value = Int(PlayerList.Item(intLoopB).GetFG3(2) * 1.1)})
                    parameters.Add(New insertParameterSQLite With {.name = "@FG_ATB_POT", .value = PlayerList.Item(intLoopB).GetFG3(2)})
                    parameters.Add(New insertParameterSQLite With {.name = "@FT_POT", .value = PlayerList.Item(intLoopB).GetFT(2)})
                End With

                ' Every named column needs a matching @name in parameters; adding a column means
                ' adding it both here and to the parameter list above.
                strSQL = "INSERT INTO Rookies (FirstName, LastName, Position, Age, CollegeYear, Photo, Height, DisplayHeight, Weight, College, Consistency, Greed, Loyalty, PlayForWinner, PlayingTime, Personality, Durability, WorkEthic, DunkRate, RARate, DriveKick, DriveShot, PostUp, PullUp, CS, Pass, LocATB, LocCorner, LocMidrange, LocPaint, FG_RA, FG_ITP, FG_MID, FG_COR, FG_ATB, FT, Scoring, Passing, Handling, OReb, DReb, Block, Steal, DrawFoul, Defender, Discipline, BballIQ, FG_RA_POT, FG_ITP_POT, FG_MID_POT, FG_COR_POT, FG_ATB_POT, FT_POT, Scoring_POT, Passing_POT, Handling_POT, OReb_POT, DReb_POT, Block_POT, Steal_POT, DrawFoul_POT, Defender_POT, Discipline_POT, BballIQ_POT, MPG, PPG, APG, RPG, BPG, SPG, TOPG) VALUES (@FirstName, @LastName, @Position, @Age, @CollegeYear, @Photo, @Height, @DisplayHeight, @Weight, @College, @Consistency, @Greed, @Loyalty, @PlayForWinner, @PlayingTime, @Personality, @Durability, @WorkEthic, @DunkRate, @RARate, @DriveKick, @DriveShot, @PostUp, @PullUp, @CS, @Pass, @LocATB, @LocCorner, @LocMidrange, @LocPaint, @FG_RA, @FG_ITP, @FG_MID, @FG_COR, @FG_ATB, @FT, @Scoring, @Passing, @Handling, @OReb, @DReb, @Block, @Steal, @DrawFoul, @Defender, @Discipline, @BballIQ, @FG_RA_POT, @FG_ITP_POT, @FG_MID_POT, @FG_COR_POT, @FG_ATB_POT, @FT_POT, @Scoring_POT, @Passing_POT, @Handling_POT, @OReb_POT, @DReb_POT, @Block_POT, @Steal_POT, @DrawFoul_POT, @Defender_POT, @Discipline_POT, @BballIQ_POT, @MPG, @PPG, @APG, @RPG, @BPG, @SPG, @TOPG)"
                g_miscDB.preparedInsert(strSQL, parameters, Nothing) '//use the new insert function to improve security and integrity
            End If
        Next


        ' Hands the finished draft pool to BackupAndClean, then clears the shared handle so later
        ' code cannot write to PBdraft.rkf through it.
        BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/PBdraft.rkf")
        g_miscDB = Nothing

    End Sub

End Module
