' Builds the Rookies table of the save's DDSCB24Pool.rkf file from the in-memory league. The file
' is copied from app/data/ddscbpool.db when it is missing; otherwise its Rookies rows are deleted
' first. The SQLite handle is held in g_miscDB for the whole run. Each player in PlayerList who
' passes an eligibility test gets one row holding his identity, his ratings floored at 30, his
' current stats and random Greed, Loyalty and PlayForWinner values. His shot tendencies, shot
' locations and rim and paint percentages are copied from a template row in g_playercreationDB's
' Players table, chosen by matching his location preferences and potential ratings. After the loop
' the file is passed to BackupAndClean and g_miscDB is set to Nothing.
Imports System.Data.OleDb
Imports ElectricUI.Au.DataAccess
Imports System.Math

Partial Module modProcesses

    Public Sub DumpDDSPBRookies()
        Dim i, iShift As Integer
        Dim sql As String
        ' Rebuilt as a new list for each eligible player, so parameters from one player never
        ' carry into the next insert.
        Dim insertParam As New List(Of insertParameterSQLite)
        Dim sql2 As String
        ' Holds query results as one dictionary per row, keyed by column name. It first holds the
        ' whole template table, then the single chosen template row.
        Dim rstemp As New List(Of Dictionary(Of String, Object))
        g_miscDB = Nothing

        ' True when the pool file already existed, so its Rookies table has rows from an earlier
        ' run to remove. False when the file was just copied.
        Dim hasRookieTable As Boolean
        Dim mindist, maxdist As Integer
        hasRookieTable = True

        Dim stringConn As String
        ' The pool file path is built from the application directory and League.GetSaveName, so
        ' each save keeps its own copy. A missing file is created by copying the bundled
        ' ddscbpool.db before it is opened.
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/DDSCB24Pool.rkf") = False Then
            FileCopy(My.Application.Info.DirectoryPath & "/app/data/ddscbpool.db", My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/DDSCB24Pool.rkf")
            stringConn = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/DDSCB24Pool.rkf"
            hasRookieTable = False
        Else
            stringConn = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/DDSCB24Pool.rkf"
        End If

        ' Every later write in this method goes through this handle, including the DELETE, each
        ' preparedInsert and the final BackupAndClean.
        g_miscDB = New ElectricUI.Au.DataAccess.SQLite(stringConn)

        ' Only an existing pool file is cleared. This means each run rewrites the Rookies table
        ' from the current PlayerList instead of adding to the last run's rows.
        If hasRookieTable = True Then
            g_miscDB.executeSQL("DELETE FROM Rookies")
        End If

        ' Used first as the sum of six potential ratings for the eligibility test. In the template
        ' loop it is reused for one floored rating at a time, after the sum is no longer needed.
        Dim iScoringOVR As Integer
        Dim bDeclaring As Boolean
        Dim bHumanSchool As Boolean
        Dim iPerim, iPost, iJumper, iTemplateID, iScore As Integer
        Dim iTendencyTotal, iBestScore As Integer
        ' PlayerList is indexed from 1 through Count, and every player is tested once.
        For i = 1 To PlayerList.Count
            bDeclaring = False
            bHumanSchool = False
            ' Only players with a TeamID above 0 look up a team. Any other player counts as not
            ' belonging to a human-owned school.
            If PlayerList(i).TeamID > 0 Then bHumanSchool = TeamList(PlayerList(i).TeamID).HumanOwned
            ' Sums the argument-2 values of six ratings, the same values written to the _POT
            ' columns. For example, potentials of 45, 40, 35, 35, 30 and 40 give 225, which falls
            ' short of the 230 threshold used below.
            iScoringOVR = PlayerList(i).GetScoring(2) + PlayerList(i).GetPassing(2) + PlayerList(i).GetOReb(2) + PlayerList(i).GetDReb(2) + PlayerList(i).GetBlock(2) + PlayerList(i).GetSteal(2)
            If League.GameDate <= 307 Then ' must be some process where players can delcare at the start of free agency
                ' Two conditions must both hold. First, CreditsPot is at least 600 or Experience
                ' is at least 4. Second, scoring potential is at least 40, the six-rating sum is
                ' at least 230, or the school is human-owned. For example, Experience 2,
                ' CreditsPot 650, scoring potential 35 and a sum of 240 qualify.
                If ((PlayerList(i).CreditsPot >= 600) Or (PlayerList(i).Experience >= 4)) And ((PlayerList(i).GetScoring(2) >= 40) Or (iScoringOVR >= 230) Or (bHumanSchool = True)) Then bDeclaring = True
            Else
                ' After that date, the player's own Declaring flag takes the place of the
                ' CreditsPot test. The rating and human-school test stays the same.
                If ((PlayerList(i).Declaring = True) Or (PlayerList(i).Experience >= 4)) And ((PlayerList(i).GetScoring(2) >= 40) Or (iScoringOVR >= 230) Or (bHumanSchool = True)) Then bDeclaring = True
            End If

            If bDeclaring = True Then
                With PlayerList(i)


                    ' A new list per player, because preparedInsert receives the whole list and
                    ' any leftover entries would duplicate parameter names.
                    insertParam = New List(Of insertParameterSQLite)
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FirstName",
                        .value = PlayerList(i).GetFirstName})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@LastName",
                        .value = PlayerList(i).GetLastName})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@Position",
                        .value = PlayerList(i).Position})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@Age",
                        .value = PlayerList(i).Age})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@CollegeYear",
                        .value = PlayerList(i).Experience})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@Photo",
                        .value = PlayerList(i).GetPhoto})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@Height",
                        .value = PlayerList(i).Height})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@DisplayHeight",
                        .value = PlayerList(i).GetDisplayHeight()})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@Weight",
                        .value = PlayerList(i).Weight})
                    ' Players with no team get the literal college "none" instead of a school
                    ' name. This is the same TeamID test used for bHumanSchool.
                    If .TeamID > 0 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@College",
                            .value = TeamList(PlayerList(i).TeamID).GetSchoolName})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@College",
                            .value = "none"})
                    End If

                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@Consistency",
                        .value = PlayerList(i).Consistency})
                    ' Greed, Loyalty and PlayForWinner are not read from the player. They are
                    ' rolled again on every run, so rerunning the dump changes them.
                    insertparam.add(New insertParameterSQLite() With {
                        .name = "@Greed",
                        .value = RandomRange(1, 100)})
                    insertparam.add(New insertParameterSQLite() With {
                        .name = "@Loyalty",
                        .value = RandomRange(1, 100)})
                    insertparam.add(New insertParameterSQLite() With {
                        .name = "@PlayForWinner",
                        .value = RandomRange(1, 100)})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@PlayingTime",
                        .value = PlayerList(i).PlayingTime})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@Personality",
                        .value = PlayerList(i).Personality})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@Durability",
                        .value = PlayerList(i).Durability})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@WorkEthic",
                        .value = PlayerList(i).WorkEthic})


                    ' Each current rating below 30 is stored as 30. For example, a scoring value
                    ' of 22 becomes 30, while 31 is kept. DrawFoul, Discipline and BballIQ are
                    ' written without this floor.
                    If .GetScoring(1) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Scoring",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Scoring",
                            .value = PlayerList(i).GetScoring(1)})
                    End If

                    If .GetPassing(1) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Passing",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Passing",
                            .value = PlayerList(i).GetPassing(1)})
                    End If

                    If .GetHandling(1) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Handling",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Handling",
                            .value = PlayerList(i).GetHandling(1)})
                    End If

                    If .GetOReb(1) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@OReb",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@OReb",
                            .value = PlayerList(i).GetOReb(1)})
                    End If

                    If .GetDReb(1) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@DReb",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@DReb",
                            .value = PlayerList(i).GetDReb(1)})
                    End If

                    If .GetBlock(1) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Block",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Block",
                            .value = PlayerList(i).GetBlock(1)})
                    End If

                    If .GetSteal(1) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Steal",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Steal",
                            .value = PlayerList(i).GetSteal(1)})
                    End If

                    If .GetDefender(1) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Defender",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Defender",
                            .value = PlayerList(i).GetDefender(1)})
                    End If

                    ' DrawFoul has no floor of 30, so the value from GetDrawFoul(1) is stored as
                    ' it is.
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@DrawFoul",
                        .value = PlayerList(i).GetDrawFoul(1)})

                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@Discipline",
                        .value = PlayerList(i).GetDiscipline(1)})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@BballIQ",
                        .value = PlayerList(i).GetBballIQ(1)})


                    ' The potential ratings use the same floor of 30 as the current ratings above,
                    ' and again DrawFoul, Discipline and BballIQ are excluded.
                    If .GetScoring(2) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Scoring_POT",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Scoring_POT",
                            .value = PlayerList(i).GetScoring(2)})
                    End If


                    If .GetPassing(2) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Passing_POT",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Passing_POT",
                            .value = PlayerList(i).GetPassing(2)})
                    End If

                    If .GetHandling(2) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Handling_POT",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Handling_POT",
                            .value = PlayerList(i).GetHandling(2)})
                    End If

                    If .GetOReb(2) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@OReb_POT",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@OReb_POT",
                            .value = PlayerList(i).GetOReb(2)})
                    End If

                    If .GetDReb(2) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@DReb_POT",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@DReb_POT",
                            .value = PlayerList(i).GetDReb(2)})
                    End If

                    If .GetBlock(2) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Block_POT",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Block_POT",
                            .value = PlayerList(i).GetBlock(2)})
                    End If

                    If .GetSteal(2) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Steal_POT",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Steal_POT",
                            .value = PlayerList(i).GetSteal(2)})
                    End If

                    If .GetDefender(2) < 30 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Defender_POT",
                            .value = "30"})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@Defender_POT",
                            .value = PlayerList(i).GetDefender(2)})
                    End If

                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@DrawFoul_POT",
                        .value = PlayerList(i).GetDrawFoul(2)})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@Discipline_POT",
                        .value = PlayerList(i).GetDiscipline(2)})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@BballIQ_POT",
                        .value = PlayerList(i).GetBballIQ(2)})

                    ' Stats are looked up in CurrentStatsList by the player's PlayerID, not by the
                    ' loop index i.
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@MPG",
                        .value = CurrentStatsList(PlayerList(i).PlayerID).MPG})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@PPG",
                        .value = CurrentStatsList(PlayerList(i).PlayerID).PPG})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@APG",
                        .value = CurrentStatsList(PlayerList(i).PlayerID).APG})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@RPG",
                        .value = CurrentStatsList(PlayerList(i).PlayerID).RPG})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@BPG",
                        .value = CurrentStatsList(PlayerList(i).PlayerID).BPG})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@SPG",
                        .value = CurrentStatsList(PlayerList(i).PlayerID).SPG})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@TOPG",
                        .value = CurrentStatsList(PlayerList(i).PlayerID).TOPG})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@PlayerID",
                        .value = PlayerList(i).PlayerID})


                    ' The three preferences are capped before matching: perimeter and post at 75,
                    ' jumper at 70. iTemplateID holds the chosen template PlayerID, and 0 means none
                    ' has been found.
                    iTemplateID = 0
                    iBestScore = -10000
                    iPerim = (PlayerList(i).PrefPerim)
                    If iPerim > 75 Then iPerim = 75
                    iPost = (PlayerList(i).PrefPost)
                    If iPost > 75 Then iPost = 75
                    iJumper = (PlayerList(i).PrefJumper)
                    If iJumper > 70 Then iJumper = 70

                    rstemp = g_playercreationDB.loadDataListSQL("SELECT * FROM Players")
                    ' Each template row must pass three location checks (paint, three-point and
                    ' midrange) before it is scored.
                    For Each dc As Dictionary(Of String, Object) In rstemp
                        ' All three flags are reset for each template row, so a row that passed
                        ' earlier cannot leak its result into the next one.
                        Dim bPaintOK, bMidrangeOK, bThreeOK As Boolean
                        bPaintOK = False
                        bMidrangeOK = False
                        bThreeOK = False


                        ' Dictionary values are Object, so these comparisons and sums rely on late
                        ' binding. A player with almost no post preference (1 or less) rejects
                        ' templates whose LocPaint is above 5. A player with 5 or less rejects
                        ' templates above 15.
                        If (iPost <= 1) And (dc("LocPaint") > 5) Then
                            bPaintOK = False
                        ElseIf (iPost <= 5) And (dc("LocPaint") > 15) Then
                            bPaintOK = False
                        Else
                            ' The paint window around iPost is ±40 when the perimeter preference
                            ' is 5 or less, and ±20 otherwise. For example, iPost 50 with iPerim
                            ' 30 accepts LocPaint 30 through 70, so a template at 65 passes.
                            If iPerim <= 5 Then
                                mindist = iPost - 40
                                maxdist = iPost + 40
                            Else
                                mindist = iPost - 20
                                maxdist = iPost + 20
                            End If
                            If (dc("LocPaint") >= mindist) And (dc("LocPaint") <= maxdist) Then
                                bPaintOK = True
                            Else
                                bPaintOK = False
                            End If
                        End If
                        ' The three-point check compares the template's LocCorner plus LocATB
                        ' against iPerim, using the same 5 and 15 cut-offs as the paint check.
                        If (iPerim <= 1) And (dc("LocCorner") + dc("LocATB") > 5) Then
                            bThreeOK = False
                        ElseIf (iPerim <= 5) And (dc("LocCorner") + dc("LocATB") > 15) Then
                            bThreeOK = False
                        Else
                            ' The window around iPerim widens to ±40 when the post preference is 5
                            ' or less. For example, iPerim 60 with iPost 3 accepts a
                            ' corner-plus-ATB sum from 20 through 100.
                            If iPost <= 5 Then
                                mindist = iPerim - 40
                                maxdist = iPerim + 40
                            Else
                                mindist = iPerim - 20
                                maxdist = iPerim + 20
                            End If
                            If (dc("LocCorner") + dc("LocATB") >= mindist) And (dc("LocCorner") + dc("LocATB") <= maxdist) Then
                                bThreeOK = True
                            Else
                                bThreeOK = False
                            End If
                        End If

                        ' The midrange window is always iJumper ±30. For example, a capped iJumper
                        ' of 70 accepts LocMidrange from 40 through 100.
                        mindist = iJumper - 30
                        maxdist = iJumper + 30
                        If (dc("LocMidrange") >= mindist) And (dc("LocMidrange") <= maxdist) Then
                            bMidrangeOK = True
                        Else
                            bMidrangeOK = False
                        End If
                        ' When both the perimeter and post preferences are 5 or less, any template
                        ' with LocMidrange of 60 or more passes all three checks. This overrides
                        ' any rejection made above.
                        If (iPerim <= 5) And (iPost <= 5) Then
                            If dc("LocMidrange") >= 60 Then
                                bPaintOK = True
                                bThreeOK = True
                                bMidrangeOK = True
                            End If
                        End If

                        If bPaintOK = True And bThreeOK = True And bMidrangeOK = True Then
                            ' The score starts with a random value from RandomRange(1, 30). Then,
                            ' for seven ratings, it adds the template's potential minus the
                            ' player's potential floored at 30. Handling, DrawFoul, Discipline and
                            ' BballIQ are left out. A score near zero means a close match plus a
                            ' small random offset.
                            iScore = RandomRange(1, 30)
                            iScoringOVR = PlayerList(i).GetScoring(2)
                            If iScoringOVR < 30 Then iScoringOVR = 30
                            iScore = iScore + dc("Scoring_POT") - iScoringOVR
                            iScoringOVR = PlayerList(i).GetPassing(2)
                            If iScoringOVR < 30 Then iScoringOVR = 30
                            iScore = iScore + dc("Passing_POT") - iScoringOVR
                            iScoringOVR = PlayerList(i).GetOReb(2)
                            If iScoringOVR < 30 Then iScoringOVR = 30
                            iScore = iScore + dc("OReb_POT") - iScoringOVR
                            iScoringOVR = PlayerList(i).GetDReb(2)
                            If iScoringOVR < 30 Then iScoringOVR = 30
                            iScore = iScore + dc("DReb_POT") - iScoringOVR
                            iScoringOVR = PlayerList(i).GetBlock(2)
                            If iScoringOVR < 30 Then iScoringOVR = 30
                            iScore = iScore + dc("Block_POT") - iScoringOVR
                            iScoringOVR = PlayerList(i).GetSteal(2)
                            If iScoringOVR < 30 Then iScoringOVR = 30
                            iScore = iScore + dc("Steal_POT") - iScoringOVR
                            iScoringOVR = PlayerList(i).GetDefender(2)
                            If iScoringOVR < 30 Then iScoringOVR = 30
                            iScore = iScore + dc("Defender_POT") - iScoringOVR

                            ' A different position multiplies the score by 20. This pushes the
                            ' template far from zero unless its score is already tiny. For
                            ' example, a mismatched score of 3 becomes 60 and loses to a
                            ' same-position score of 10. A score of 0 stays 0 even when the
                            ' positions differ.
                            If dc("Position") <> PlayerList(i).Position Then
                                iScore = iScore * 20
                            End If
                            ' The strict comparison keeps the earlier template on ties. Because
                            ' iBestScore starts at -10000, a candidate needs an absolute score under
                            ' 10000 to be taken at all.
                            If Math.Abs(iScore) < Math.Abs(iBestScore) Then
                                iBestScore = iScore
                                iTemplateID = dc("PlayerID")
                            End If
                        End If
                    Next
                    ' When no template passed the three checks, a random template ID from
                    ' RandomRange(1, 700) is used instead.
                    If iTemplateID = 0 Then
                        iTemplateID = RandomRange(1, 700)
                    End If

                    ' rstemp(0) is read directly below, so the chosen PlayerID must exist in the
                    ' Players table.
                    sql = "SELECT * FROM Players WHERE PlayerID =" & iTemplateID
                    rstemp = g_playercreationDB.loadDataListSQL(sql)

                    ' Only players with a positive PrefDunk take the template's DunkRate. All
                    ' others are stored with a DunkRate of 0.
                    If PlayerList(i).PrefDunk > 0 Then
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@DunkRate",
                            .value = rstemp(0)("DunkRate")})
                    Else
                        insertParam.Add(New insertParameterSQLite() With {
                            .name = "@DunkRate",
                            .value = "0"})
                    End If

                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@RARate",
                        .value = rstemp(0)("RARate")})

                    ' Each tendency from the template is shifted by RandomRange(0, 4) - 2 only
                    ' when it is above 5, so values of 5 or less pass through unchanged.
                    ' iTendencyTotal sums the shifted values for the Pass remainder.
                    iTendencyTotal = 0
                    ' Each shifted value is added to iTendencyTotal, so Pass can take up whatever
                    ' remains of 100.
                    If rstemp(0)("DriveKick") > 5 Then
                        iShift = RandomRange(0, 4) - 2
                    Else
                        iShift = 0
                    End If
                    iTendencyTotal = rstemp(0)("DriveKick") + iShift
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@DriveKick",
                        .value = rstemp(0)("DriveKick") + iShift})

                    If rstemp(0)("DriveShot") > 5 Then
                        iShift = RandomRange(0, 4) - 2
                    Else
                        iShift = 0
                    End If
                    iTendencyTotal = iTendencyTotal + rstemp(0)("DriveShot") + iShift
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@DriveShot",
                        .value = rstemp(0)("DriveShot") + iShift})

                    ' For PostUp, the shift is dropped when it would bring the value to 100 or
                    ' more. For example, 99 shifted by +2 stays 99.
                    If rstemp(0)("PostUp") > 5 Then
                        iShift = RandomRange(0, 4) - 2
                        If rstemp(0)("PostUp") + iShift >= 100 Then
                            iShift = 0
                        End If
                    Else
                        iShift = 0
                    End If
                    iTendencyTotal = iTendencyTotal + rstemp(0)("PostUp") + iShift
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@PostUp",
                        .value = rstemp(0)("PostUp") + iShift})

                    If rstemp(0)("PullUp") > 5 Then
                        iShift = RandomRange(0, 4) - 2
                    Else
                        iShift = 0
                    End If
                    iTendencyTotal = iTendencyTotal + rstemp(0)("PullUp") + iShift
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@PullUp",
                        .value = rstemp(0)("PullUp") + iShift})

                    If rstemp(0)("CS") > 5 Then
                        iShift = RandomRange(0, 4) - 2
                    Else
                        iShift = 0
                    End If
                    iTendencyTotal = iTendencyTotal + rstemp(0)("CS") + iShift
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@CS",
                        .value = rstemp(0)("CS") + iShift})

                    ' Pass is 100 minus the five shifted tendencies. For example, DriveKick 21,
                    ' DriveShot 13, PostUp 10, PullUp 15 and CS 21 sum to 80, which leaves a Pass
                    ' of 20. Because of the shifts, Pass can differ from the template's own value.
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@Pass",
                        .value = 100 - iTendencyTotal})


                    ' The four location shares are copied from the template without any shift.
                    ' These are the same columns that were used to pick the template.
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@LocATB",
                        .value = rstemp(0)("LocATB")})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@LocCorner",
                        .value = rstemp(0)("LocCorner")})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@LocMidrange",
                        .value = rstemp(0)("LocMidrange")})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@LocPaint",
                        .value = rstemp(0)("LocPaint")})

                    ' The rim and in-the-paint percentages come from the template. The midrange,
                    ' three-point and free-throw percentages come from the player's own ratings.
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FG_RA",
                        .value = rstemp(0)("FG_RA")})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FG_ITP",
                        .value = rstemp(0)("FG_ITP")})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FG_MID",
                        .value = PlayerList(i).GetFGJ(1)})
                    ' The corner three is set to the player's three-point value times 1.1,
                    ' truncated by Int. For example, 37 gives 40.7, which is stored as 40, while
                    ' the above-the-break column keeps 37.
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FG_COR",
                        .value = Int(PlayerList(i).GetFG3(1) * 1.1)})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FG_ATB",
                        .value = PlayerList(i).GetFG3(1)})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FT",
                        .value = PlayerList(i).GetFT(1)})


                    ' The potential shooting columns follow the same split as the current ones:
                    ' rim and paint from the template, and the rest from the player, with the
                    ' corner three again scaled by 1.1.
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FG_RA_POT",
                        .value = rstemp(0)("FG_RA_POT")})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FG_ITP_POT",
                        .value = rstemp(0)("FG_ITP_POT")})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FG_MID_POT",
                        .value = PlayerList(i).GetFGJ(2)})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FG_COR_POT",
                        .value = Int(PlayerList(i).GetFG3(2) * 1.1)})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FG_ATB_POT",
                        .value = PlayerList(i).GetFG3(2)})
                    insertParam.Add(New insertParameterSQLite() With {
                        .name = "@FT_POT",
                        .value = PlayerList(i).GetFT(2)})

                End With

                ' The columns and the @ placeholders appear in the same order. Each placeholder
                ' has a parameter with the same name in insertParam, and adding a column means
                ' adding both.
                sql2 = "INSERT INTO Rookies " &
                "(FirstName, LastName, Position, Age, CollegeYear, Photo, Height, DisplayHeight, Weight, College, Consistency, Greed, Loyalty, PlayForWinner, PlayingTime, Personality, Durability, WorkEthic, " &
                         "DunkRate, RARate, DriveKick, DriveShot, PostUp, PullUp, CS, Pass, LocATB, LocCorner, LocMidrange, LocPaint, " &
                         "FG_RA, FG_ITP, FG_MID, FG_COR, FG_ATB, FT, Scoring, Passing, Handling, OReb, DReb, Block, Steal, DrawFoul, " &
                         "Defender, Discipline, BballIQ, " &
                         "FG_RA_POT, FG_ITP_POT, FG_MID_POT, FG_COR_POT, FG_ATB_POT, FT_POT, Scoring_POT, Passing_POT, Handling_POT, " &
                         "OReb_POT, DReb_POT, Block_POT, Steal_POT, DrawFoul_POT, Defender_POT, Discipline_POT, BballIQ_POT, MPG, PPG, APG, RPG, BPG, SPG, TOPG, PlayerID) " &
                         "VALUES " &
                         "(@FirstName, @LastName, @Position, @Age, @CollegeYear, @Photo, @Height, @DisplayHeight, @Weight, @College, @Consistency, @Greed, @Loyalty, @PlayForWinner, @PlayingTime, @Personality, @Durability, @WorkEthic, " &
                         "@DunkRate, @RARate, @DriveKick, @DriveShot, @PostUp, @PullUp, @CS, @Pass, @LocATB, @LocCorner, @LocMidrange, @LocPaint, " &
                         "@FG_RA, @FG_ITP, @FG_MID, @FG_COR, @FG_ATB, @FT, @Scoring, @Passing, @Handling, @OReb, @DReb, @Block, @Steal, @DrawFoul, " &
                         "@Defender, @Discipline, @BballIQ, " &
                         "@FG_RA_POT, @FG_ITP_POT, @FG_MID_POT, @FG_COR_POT, @FG_ATB_POT, @FT_POT, @Scoring_POT, @Passing_POT, @Handling_POT, " &
                         "@OReb_POT, @DReb_POT, @Block_POT, @Steal_POT, @DrawFoul_POT, @Defender_POT, @Discipline_POT, @BballIQ_POT, @MPG, @PPG, @APG, @RPG, @BPG, @SPG, @TOPG, @PlayerID)"
                ' One row is written for each eligible player. Ineligible players skip the whole
                ' With block and produce no row.
                g_miscDB.preparedInsert(sql2, insertParam)
            End If
        Next
        BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/DDSCB24Pool.rkf")
        ' The handle is cleared so that no later code uses the pool connection that belongs to
        ' this run.
        g_miscDB = Nothing
    End Sub


End Module
