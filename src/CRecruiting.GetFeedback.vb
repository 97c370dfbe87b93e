' Turns one recruiting contact into a written note and, for a positive contact, into new readings
' of what the recruit and his parents care about. GetFeedback first looks for a human coach on the
' team, and every later read and write goes to that coach's own database through g_ownerDB. A
' positive contact makes sure a RecruitSkills row exists for the recruit and reads it back. It
' then rolls whether the parents or the player reveal something, rebuilds every updatable column
' as a named parameter and saves them all with one UPDATE. Any contact that reaches a human coach
' ends with the chosen sentence stored in RecruitNotes under League.GameDate.
Imports System.Data.SQLite

Partial Public Class CRecruiting
    ''' <summary>
    ''' Builds the feedback for team iTeam contacting recruit iRecruit. When bPositive is False, the
    ''' method only produces a fixed cold sentence and skips all RecruitSkills work. Nothing is
    ''' written unless one of the two checked coaches is human, because iUserCoachID otherwise stays
    ''' 0 and the whole body is skipped. The method returns nothing: its results are the rows it
    ''' inserts or updates. It reads from RecruitList, TeamList and CoachList, and takes its chance
    ''' rolls from RandomRange.
    ''' </summary>
    Private Sub GetFeedback(ByVal bPositive As Boolean, ByVal iTeam As Integer, ByVal iRecruit As Integer)
        ' sSQL holds the feedback sentence, not a query. Whatever it holds when the method ends
        ' becomes the Note column of the RecruitNotes row.
        Dim sSQL As String
        ' sTemp is set to "parent" or "parents" from NumParents. It is only set and only used
        ' inside the branch where the parents speak.
        Dim sTemp As String
        ' tdy has two jobs. It is first the percent chance that the parents speak. Later, in the
        ' player branch, it is a number from 1 to 5 that picks one of five wordings for a
        ' sentence.
        Dim tdy As Integer
        Dim sArea As String
        ' iRating is reused for three rolls in turn. The first is 1 to 100 for the parent check.
        ' Then comes either 1 to 10 for the parents' topic or 1 to 14 for the player's topic. In
        ' both topic rolls the values 1 to 7 map to the same seven areas.
        Dim iRating As Integer
        ' iHighest and iHighArea serve the top-concern search; iHighest is also the counter when
        ' top-school lists are scanned. lArea is both a loop counter and the reading written to
        ' the chosen column.
        Dim iHighest As Integer, iHighArea As Integer, lArea As Integer
        ' bMatch becomes True when iTeam appears anywhere in the list being scanned. It is reset
        ' to False before each scan.
        Dim bMatch As Boolean
        ' After the scan below, bUserCoached is True only when this coach's database has no
        ' RecruitSkills row for iRecruit. That is the condition that triggers the blank insert.
        Dim bUserCoached As Boolean
        ' iUserCoachID selects the per-coach database that g_ownerDB returns. A value of 0 means
        ' neither checked coach is human, and then every read and write in the method is skipped.
        Dim iUserCoachID As Integer = 0
        ' vsParams collects the named parameters for preparedInsert. A new list is created before
        ' each statement, so entries meant for the INSERT never reach the UPDATE or the note
        ' insert.
        Dim vsParams As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim sSaveSQL As String
        ' listRecords holds query results as one dictionary per row, keyed by column name. It
        ' first holds the whole RecruitSkills table, and later only the rows for iRecruit.
        Dim listRecords As New List(Of Dictionary(Of String, Object))


        'Generates feedback on how a recruiting approach went


        If TeamList(iTeam).GetCoachID(1) > 0 AndAlso CoachList(TeamList(iTeam).GetCoachID(1)).IsHuman = True Then
            ' The coach returned by GetCoachID(1) is tried first. The id must be greater than zero
            ' before CoachList is indexed, and AndAlso stops the lookup when it is not.
            iUserCoachID = CoachList(TeamList(iTeam).GetCoachID(1)).CoachID
        ElseIf TeamList(iTeam).GetCoachID(TeamList(iTeam).GetAssignedCoach(1)) > 0 AndAlso CoachList(TeamList(iTeam).GetCoachID(TeamList(iTeam).GetAssignedCoach(1))).IsHuman = True Then
            ' If the first coach is missing or not human, the method tries the coach at the slot
            ' that GetAssignedCoach(1) returns, with the same positive-id guard. If both checks
            ' fail, iUserCoachID keeps 0.
            iUserCoachID = CoachList(TeamList(iTeam).GetCoachID(TeamList(iTeam).GetAssignedCoach(1))).CoachID
        End If

        ' Everything below needs a human coach, because every read and write goes through
        ' g_ownerDB(iUserCoachID).
        If iUserCoachID > 0 Then
            ' bUserCoached starts True, and the scan clears it on any matching row. When the scan
            ' ends it therefore means that no skill row exists for this recruit yet.
            bUserCoached = True

            '*** Check/enter new skill record
            'First check if coaches have entered ability point
            'range readings on this recruit before
            listRecords = g_ownerDB(iUserCoachID).loadDataListSQL("SELECT * FROM RecruitSkills")
            ' The scan walks every row of the table and does not stop at the first match. Any
            ' single match sets the flag False, so several rows for one recruit give the same
            ' result as one.
            For Each row As Dictionary(Of String, Object) In listRecords
                ' row.Item returns Object, so this equality is a late-bound comparison with the
                ' Integer iRecruit. That compiles only with Option Strict Off.
                If row.Item("RecruitID") = iRecruit Then
                    bUserCoached = False
                End If
            Next

            ' sSQL is reset here so every path starts from an empty sentence. A path that matches
            ' none of the sentence branches below stores an empty note.
            sSQL = ""
            If bPositive = False Then
                ' A negative contact produces only this sentence. No RecruitSkills row is created
                ' or changed and TimesContacted is not raised, but the note is still written at
                ' the end.
                sSQL = RecruitList(iRecruit).GetFirstName & " says he has very little interest in coming to our school."
            Else
                ' A first positive contact creates the row with every reading at 0 and
                ' PARInfoUnlocked False. This gives the SELECT and the Item(0) reads that follow a
                ' row to work on.
                If bUserCoached = True Then       'record for recruit not found so create blank record
                    vsParams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    ' Each placeholder in the INSERT text below has an entry here with the same
                    ' name. A column added to the statement needs a matching entry in this list.
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@RecruitID",
                        .value = iRecruit})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@TimesScouted",
                            .value = 0})
                    ' The skill columns from Scoring through Athletic start at 0, as does
                    ' TimesScouted. This method never changes them; they are only filled so the
                    ' new row is complete.
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Scoring",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Passing",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Handling",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Rebounding",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Defense",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Blocking",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Stealing",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@InShooting",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@OutShooting",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@FTShooting",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Athletic",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Academics",
                            .value = 0})
                    ' Academics through Facilities hold the player's readings for seven areas, and
                    ' the _PAR columns hold the parents' readings for the same areas. Here 0 means
                    ' no reading yet; the topic branches later write readings from 1 to 10.
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@TeamPrestige",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Discipline",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@PlayingTime",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Location",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@ConfPrestige",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Facilities",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@Academics_PAR",
                        .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@TeamPrestige_PAR",
                        .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Discipline_PAR",
                            .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@PlayingTime_PAR",
                        .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@Location_PAR",
                        .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@ConfPrestige_PAR",
                        .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@Facilities_PAR",
                        .value = 0})
                    ' PARControl starts at 0 and goes up by one each time the parents speak.
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@PARControl",
                        .value = 0})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@TimesContacted",
                            .value = 0})
                    ' PARInfoUnlocked starts False. The update below either sets it True or writes
                    ' the stored value back, so this method never turns it back to False.
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@PARInfoUnlocked",
                        .value = False})
                    ' The column list, the VALUES list and the parameters above must stay in step:
                    ' thirty columns, thirty placeholders and thirty named entries.
                    sSaveSQL = "INSERT INTO RecruitSkills " &
                        "(RecruitID, TimesScouted, Scoring, Passing, Handling, Rebounding, Defense, Blocking, Stealing, " &
                        "InShooting, OutShooting, FTShooting, Athletic, Academics, TeamPrestige, Discipline, PlayingTime, " &
                        "Location, ConfPrestige, Facilities, Academics_PAR, TeamPrestige_PAR, Discipline_PAR, PlayingTime_PAR, " &
                        "Location_PAR, ConfPrestige_PAR, Facilities_PAR, PARControl, TimesContacted, PARInfoUnlocked) " &
                        "VALUES " &
                        "(@RecruitID, @TimesScouted, @Scoring, @Passing, @Handling, @Rebounding, @Defense, @Blocking, @Stealing, " &
                        "@InShooting, @OutShooting, @FTShooting, @Athletic, @Academics, @TeamPrestige, @Discipline, @PlayingTime, " &
                        "@Location, @ConfPrestige, @Facilities, @Academics_PAR, @TeamPrestige_PAR, @Discipline_PAR, @PlayingTime_PAR, " &
                        "@Location_PAR, @ConfPrestige_PAR, @Facilities_PAR, @PARControl, @TimesContacted, @PARInfoUnlocked)"
                    ' preparedInsert runs this INSERT, the UPDATE and the note insert alike. Every
                    ' call here passes Nothing as the third argument.
                    g_ownerDB(iUserCoachID).preparedInsert(sSaveSQL, vsParams, Nothing)
                End If

                ' The row is read back after any insert, so a fresh row and an existing row follow
                ' the same path from here. iRecruit is an Integer, so the concatenation gives a
                ' plain number in the WHERE clause. Only Item(0) is used, so if several rows
                ' match, the first row returned supplies every stored value below.
                listRecords = g_ownerDB(iUserCoachID).loadDataListSQL("SELECT * FROM RecruitSkills WHERE RecruitID = " & iRecruit)

                '*** Update RecruitSkills Record
                vsParams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                ' TimesContacted is the stored value plus one, so a row holding 4 is saved as 5.
                ' The addition of an Object and an Integer is late bound, like the comparison in
                ' the scan.
                vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@TimesContacted",
                        .value = listRecords.Item(0).Item("TimesContacted") + 1})

                ' ParentInfluence sets tdy, the percent chance that the parents speak. A value of
                ' 2 gives 10, 3 gives 30, 4 gives 60, and anything above 4 gives 90.
                If RecruitList(iRecruit).ParentInfluence >= 2 Then
                    If RecruitList(iRecruit).ParentInfluence = 2 Then
                        tdy = 10
                    ElseIf RecruitList(iRecruit).ParentInfluence = 3 Then
                        tdy = 30
                    ElseIf RecruitList(iRecruit).ParentInfluence = 4 Then
                        tdy = 60
                    Else
                        tdy = 90
                    End If
                Else
                    ' Below 2, tdy is -1, so any roll of 1 or more fails the parent test and the
                    ' parents never speak for such a recruit.
                    tdy = -1
                End If
                ' One roll decides both the parent branch and the unlock. With ParentInfluence 3,
                ' tdy is 30: a roll of 25 lets the parents speak and unlocks their info, while a
                ' roll of 31 does neither unless the contact count already qualifies.
                iRating = RandomRange(1, 100)
                ' The count tested here is the value read before this contact's increment. A row
                ' holding 5, which is saved as 6 this time, unlocks whatever the roll. Unlike
                ' OrElse, Or evaluates both sides.
                If iRating <= tdy Or listRecords.Item(0).Item("TimesContacted") >= 5 Then
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@PARInfoUnlocked",
                            .value = True})
                Else
                    ' Otherwise the stored flag is written back unchanged, so once it is True it
                    ' stays True.
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                             .name = "@PARInfoUnlocked",
                             .value = listRecords.Item(0).Item("PARInfoUnlocked")})
                End If

                ' This repeats the first half of the unlock test with the same roll. The branch
                ' therefore runs only when the roll unlocked the parents' info, never when the
                ' contact count alone did.
                If iRating <= tdy Then
                    ' A NumParents of 1 gives the singular; any other value gives the plural.
                    If RecruitList(iRecruit).NumParents = 1 Then sTemp = "parent" Else sTemp = "parents"
                    ' PARControl rises by one each time the parents speak. The seven player
                    ' readings that follow are copied back unchanged, because this branch reveals
                    ' nothing about the player.
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@PARControl",
                        .value = listRecords.Item(0).Item("PARControl") + 1})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Academics",
                            .value = listRecords.Item(0).Item("Academics")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@TeamPrestige",
                            .value = listRecords.Item(0).Item("TeamPrestige")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Discipline",
                            .value = listRecords.Item(0).Item("Discipline")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@PlayingTime",
                            .value = listRecords.Item(0).Item("PlayingTime")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Location",
                            .value = listRecords.Item(0).Item("Location")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@ConfPrestige",
                            .value = listRecords.Item(0).Item("ConfPrestige")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Facilities",
                            .value = listRecords.Item(0).Item("Facilities")})

                    ' A second roll picks what the parents talk about. Values 1 to 7 name one of
                    ' the seven areas, 8 reveals their top concern, and 9 or 10 say whether the
                    ' team is among their top five schools.
                    iRating = RandomRange(1, 10)
                    ' The roll is used three ways: it picks the area name, it is the index passed
                    ' to GetParentWants, and it picks the _PAR column that receives lArea. All
                    ' three must keep the same order.
                    If iRating <= 7 Then
                        If iRating = 1 Then
                            ' The words in sArea go straight into the sentence, so changing a name
                            ' here changes only the text shown, not what is stored.
                            sArea = "academics"
                        ElseIf iRating = 2 Then
                            sArea = "prestige"
                        ElseIf iRating = 3 Then
                            sArea = "discipline"
                        ElseIf iRating = 4 Then
                            sArea = "playing time"
                        ElseIf iRating = 5 Then
                            sArea = "playing close to home"
                        ElseIf iRating = 6 Then
                            sArea = "conference prestige"
                        Else
                            sArea = "facilities"
                        End If
                        ' The parents' real want is stored as a fuzzy reading. Wants of 1 and 10
                        ' are stored exactly. Wants of 2 to 3, 4 to 7 and 8 to 9 are replaced by a
                        ' random value from the same band. For example, a want of 6 gives the
                        ' "factor but not a major one" sentence and stores a value from 4 to 7.
                        If RecruitList(iRecruit).GetParentWants(iRating) = 1 Then
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s " & sTemp & " said that " & sArea & " is of no matter to them whatsoever."
                            lArea = 1
                        ElseIf RecruitList(iRecruit).GetParentWants(iRating) <= 3 Then
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s " & sTemp & " said that " & sArea & " is not a major concern of theirs."
                            ' A want of 0 or below also fails the test above and lands in this 2
                            ' to 3 band.
                            lArea = RandomRange(2, 3)
                        ElseIf RecruitList(iRecruit).GetParentWants(iRating) <= 7 Then
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s " & sTemp & " said that " & sArea & " is a factor but not a major one to them."
                            lArea = RandomRange(4, 7)
                        ElseIf RecruitList(iRecruit).GetParentWants(iRating) <= 9 Then
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s " & sTemp & " said that " & sArea & " is a big factor in where their son will go to school."
                            lArea = RandomRange(8, 9)
                        ElseIf RecruitList(iRecruit).GetParentWants(iRating) = 10 Then
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s " & sTemp & " said that " & sArea & " is a top priority in selecting a school for their son."
                            lArea = 10
                        End If
                        ' Only the column for the area the parents discussed takes lArea. Each of
                        ' the seven cases writes that one _PAR column and copies the other six
                        ' from the stored row, so every _PAR parameter is added exactly once on
                        ' this path.
                        If iRating = 1 Then
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige_PAR",
                                .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline_PAR",
                                .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime_PAR",
                                .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location_PAR",
                                .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige_PAR",
                                .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities_PAR",
                                .value = listRecords.Item(0).Item("Facilities_PAR")})
                        ElseIf iRating = 2 Then
                            ' Case 2 pairs the word "prestige" with TeamPrestige_PAR.
                            ' ConfPrestige_PAR belongs to case 6.
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige_PAR",
                                    .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics_PAR",
                                    .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Discipline_PAR",
                                    .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@PlayingTime_PAR",
                                    .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Location_PAR",
                                    .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ConfPrestige_PAR",
                                    .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Facilities_PAR",
                                    .value = listRecords.Item(0).Item("Facilities_PAR")})
                        ElseIf iRating = 3 Then
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics_PAR",
                                    .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige_PAR",
                                    .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@PlayingTime_PAR",
                                    .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Location_PAR",
                                    .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ConfPrestige_PAR",
                                    .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Facilities_PAR",
                                    .value = listRecords.Item(0).Item("Facilities_PAR")})
                        ElseIf iRating = 4 Then
                            ' Case 4, playing time, stores lArea in PlayingTime_PAR and copies the
                            ' rest.
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics_PAR",
                                    .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige_PAR",
                                    .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Discipline_PAR",
                                    .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Location_PAR",
                                    .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ConfPrestige_PAR",
                                    .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Facilities_PAR",
                                    .value = listRecords.Item(0).Item("Facilities_PAR")})
                        ElseIf iRating = 5 Then
                            ' Case 5 uses the words "playing close to home" but stores the reading
                            ' in Location_PAR.
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics_PAR",
                                    .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige_PAR",
                                    .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Discipline_PAR",
                                    .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@PlayingTime_PAR",
                                    .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ConfPrestige_PAR",
                                    .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Facilities_PAR",
                                    .value = listRecords.Item(0).Item("Facilities_PAR")})
                        ElseIf iRating = 6 Then
                            ' Case 6 stores conference prestige in ConfPrestige_PAR, separate from
                            ' the team prestige of case 2.
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics_PAR",
                                    .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige_PAR",
                                    .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Discipline_PAR",
                                    .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@PlayingTime_PAR",
                                    .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Location_PAR",
                                    .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Facilities_PAR",
                                    .value = listRecords.Item(0).Item("Facilities_PAR")})
                        ElseIf iRating = 7 Then
                            ' Case 7 is the only value from 1 to 7 left at this point. It matches
                            ' the Else that named the area facilities above.
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics_PAR",
                                    .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige_PAR",
                                    .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Discipline_PAR",
                                    .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@PlayingTime_PAR",
                                    .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Location_PAR",
                                    .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ConfPrestige_PAR",
                                    .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                        End If
                    ElseIf iRating = 8 Then
                        'Parents top appeal
                        iHighest = 0
                        ' The top-concern search uses a strict greater-than, so the first area
                        ' wins a tie. For example, wants of 9 for both discipline (3) and
                        ' facilities (7) report discipline. If all seven wants are 0 or less,
                        ' iHighest stays 0 and the Else below reports facilities with a reading of
                        ' 0.
                        iHighArea = 0
                        For lArea = 1 To 7
                            If RecruitList(iRecruit).GetParentWants(lArea) > iHighArea Then
                                iHighArea = RecruitList(iRecruit).GetParentWants(lArea)
                                iHighest = lArea
                            End If
                        Next
                        ' lArea has served as the loop counter and now takes the exact top want,
                        ' with no banding. The top-concern reading is stored as the real value.
                        lArea = iHighArea
                        ' iHighest chooses both the area name and which _PAR column gets the exact
                        ' value. The other six columns are copied from the stored row.
                        If iHighest = 1 Then
                            sArea = "academics"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige_PAR",
                                .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline_PAR",
                                .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime_PAR",
                                .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location_PAR",
                                .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige_PAR",
                                .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities_PAR",
                                .value = listRecords.Item(0).Item("Facilities_PAR")})
                        ElseIf iHighest = 2 Then
                            ' For iHighest 2 the word is again "prestige", which maps to
                            ' TeamPrestige_PAR, matching the topic case above.
                            sArea = "prestige"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics_PAR",
                                .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline_PAR",
                                .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime_PAR",
                                .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location_PAR",
                                .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige_PAR",
                                .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities_PAR",
                                .value = listRecords.Item(0).Item("Facilities_PAR")})
                        ElseIf iHighest = 3 Then
                            sArea = "discipline"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics_PAR",
                                .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige_PAR",
                                .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime_PAR",
                                .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location_PAR",
                                .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige_PAR",
                                .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities_PAR",
                                .value = listRecords.Item(0).Item("Facilities_PAR")})
                        ElseIf iHighest = 4 Then
                            sArea = "playing time"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics_PAR",
                                .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige_PAR",
                                .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline_PAR",
                                .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location_PAR",
                                .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige_PAR",
                                .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities_PAR",
                                .value = listRecords.Item(0).Item("Facilities_PAR")})
                        ElseIf iHighest = 5 Then
                            ' For iHighest 5 the location reading is written, with the same
                            ' wording the topic branch uses.
                            sArea = "playing close to home"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics_PAR",
                                .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige_PAR",
                                .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline_PAR",
                                .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime_PAR",
                                .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige_PAR",
                                .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities_PAR",
                                .value = listRecords.Item(0).Item("Facilities_PAR")})
                        ElseIf iHighest = 6 Then
                            sArea = "conference prestige"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics_PAR",
                                .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige_PAR",
                                .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline_PAR",
                                .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime_PAR",
                                .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location_PAR",
                                .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities_PAR",
                                .value = listRecords.Item(0).Item("Facilities_PAR")})
                        Else
                            ' The Else covers iHighest 7 and also the all-low case where the
                            ' search left iHighest at 0.
                            sArea = "facilities"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities_PAR",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics_PAR",
                                .value = listRecords.Item(0).Item("Academics_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige_PAR",
                                .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline_PAR",
                                .value = listRecords.Item(0).Item("Discipline_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime_PAR",
                                .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location_PAR",
                                .value = listRecords.Item(0).Item("Location_PAR")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige_PAR",
                                .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                        End If
                        ' The sentence is built once after the column choice, so one line serves
                        ' all seven cases. It uses sTemp and sArea, which were both set earlier on
                        ' this path.
                        sSQL = RecruitList(iRecruit).GetFirstName & "'s " & sTemp & " said that " & sArea & " is their top concern about any school."
                    Else
                        ' Rolls 9 and 10 check the parents' list. GetParentsTop is read at
                        ' positions 1 to 5 and any hit counts; the position itself is not
                        ' reported.
                        bMatch = False
                        For iHighest = 1 To 5
                            If RecruitList(iRecruit).GetParentsTop(iHighest) = iTeam Then
                                bMatch = True
                            End If
                        Next
                        If bMatch = True Then   '*** POSITIVE RESULT!!!
                            ' A hit gives the warm answer and a miss the cold one. Neither changes
                            ' a stored reading.
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s " & sTemp & " said that they would love to send their son to play in our program."
                        Else
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s " & sTemp & " said that they felt we were not the right school for their son."
                        End If
                        ' Only the sentence carries news here, so all seven _PAR readings are
                        ' written back as stored.
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Academics_PAR",
                            .value = listRecords.Item(0).Item("Academics_PAR")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@TeamPrestige_PAR",
                            .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Discipline_PAR",
                            .value = listRecords.Item(0).Item("Discipline_PAR")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@PlayingTime_PAR",
                            .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Location_PAR",
                            .value = listRecords.Item(0).Item("Location_PAR")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@ConfPrestige_PAR",
                            .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Facilities_PAR",
                            .value = listRecords.Item(0).Item("Facilities_PAR")})
                    End If
                Else
                    '*** Parents are no help so leave their values alone
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                        .name = "@PARControl",
                        .value = listRecords.Item(0).Item("PARControl")})
                    ' When the parents stay silent, PARControl and all seven _PAR readings are
                    ' written back unchanged. The player columns are filled by the topic branches
                    ' below.
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Academics_PAR",
                            .value = listRecords.Item(0).Item("Academics_PAR")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@TeamPrestige_PAR",
                            .value = listRecords.Item(0).Item("TeamPrestige_PAR")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Discipline_PAR",
                            .value = listRecords.Item(0).Item("Discipline_PAR")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@PlayingTime_PAR",
                            .value = listRecords.Item(0).Item("PlayingTime_PAR")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Location_PAR",
                            .value = listRecords.Item(0).Item("Location_PAR")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@ConfPrestige_PAR",
                            .value = listRecords.Item(0).Item("ConfPrestige_PAR")})
                    vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Facilities_PAR",
                            .value = listRecords.Item(0).Item("Facilities_PAR")})
                    ' The player roll runs from 1 to 14. Values 1 to 7 name an area, 8 gives his
                    ' top concern, 9 to 10 say whether the team is in his top ten, 11 covers
                    ' personality, 12 durability and 13 to 14 work ethic. Only values 1 to 8
                    ' change a player reading.
                    iRating = RandomRange(1, 14)
                    ' tdy can be reused because the parent test is already decided. Each sentence
                    ' group below has five wordings keyed by tdy values 1 to 5, and the choice of
                    ' wording has no effect on what is stored.
                    tdy = RandomRange(1, 5)  '*** Used to pick a version of each type of quote
                    If iRating <= 7 Then
                        If iRating = 1 Then
                            sArea = "academics"
                        ElseIf iRating = 2 Then
                            sArea = "prestige"
                        ElseIf iRating = 3 Then
                            sArea = "discipline"
                        ElseIf iRating = 4 Then
                            sArea = "playing time"
                        ElseIf iRating = 5 Then
                            sArea = "playing close to home"
                        ElseIf iRating = 6 Then
                            sArea = "conference prestige"
                        Else
                            sArea = "facilities"
                        End If
                        ' The player readings use the same bands as the parent readings: a want of
                        ' 1 stores 1, 2 to 3 stores a random 2 or 3, 4 to 7 a random 4 to 7, 8 to
                        ' 9 a random 8 or 9, and 10 stores 10. For example, a want of 9 with tdy 3
                        ' gives the "top priority to him" sentence and stores 8 or 9.
                        If RecruitList(iRecruit).GetPlayerWants(iRating) = 1 Then
                            If tdy = 1 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that " & sArea & " is of no matter to him whatsoever."
                            ElseIf tdy = 2 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that he doesn't care at all about " & sArea & "."
                            ElseIf tdy = 3 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " did not seem interested at all in talking about " & sArea & "."
                            ElseIf tdy = 4 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " had nothing to say about the importance of " & sArea & " to him."
                            ElseIf tdy = 5 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that " & sArea & " is the least of his concerns."
                            End If
                            ' The extreme bands store exact values, so a 1 or a 10 in the table is
                            ' always the real want. The bands in between are only approximate.
                            lArea = 1
                        ElseIf RecruitList(iRecruit).GetPlayerWants(iRating) <= 3 Then
                            If tdy = 1 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that " & sArea & " is not a major concern of his."
                            ElseIf tdy = 2 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that " & sArea & " is a very small factor in his decision."
                            ElseIf tdy = 3 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " didn't seem to care much when asked about " & sArea & "."
                            ElseIf tdy = 4 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " seemed pretty uninterested in " & sArea & "."
                            ElseIf tdy = 5 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that " & sArea & " is not going to be a deciding factor for him."
                            End If
                            lArea = RandomRange(2, 3)
                        ElseIf RecruitList(iRecruit).GetPlayerWants(iRating) <= 7 Then
                            If tdy = 1 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that " & sArea & " is a factor but not a major one to him."
                            ElseIf tdy = 2 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that " & sArea & " will play at least a small role in his decision."
                            ElseIf tdy = 3 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " gave some indication that " & sArea & " would be a factor for him."
                            ElseIf tdy = 4 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " was willing to talk about " & sArea & " for a bit. Seems like that is of at least some importance."
                            ElseIf tdy = 5 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " told us that " & sArea & " is something that is somewhat important to him."
                            End If
                            lArea = RandomRange(4, 7)
                        ElseIf RecruitList(iRecruit).GetPlayerWants(iRating) <= 9 Then
                            If tdy = 1 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that " & sArea & " is a big factor in where he will go to school."
                            ElseIf tdy = 2 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " told us that " & sArea & " is very important to him."
                            ElseIf tdy = 3 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " was very clear that " & sArea & " is a top priority to him."
                            ElseIf tdy = 4 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " continued to mention how important " & sArea & " is to him."
                            ElseIf tdy = 5 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " made it clear that " & sArea & " is a huge factor for him."
                            End If
                            lArea = RandomRange(8, 9)
                        ElseIf RecruitList(iRecruit).GetPlayerWants(iRating) = 10 Then
                            If tdy = 1 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that " & sArea & " is a top priority in selecting a school."
                            ElseIf tdy = 2 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said there was nothing more important than " & sArea & " to him."
                            ElseIf tdy = 3 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " told us that " & sArea & " is his biggest factor in picking a school."
                            ElseIf tdy = 4 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " was extremely interested and willing to talk about " & sArea & "."
                            ElseIf tdy = 5 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that " & sArea & " is the number one factor for him."
                            End If
                            lArea = 10
                        End If
                        ' Exactly one player column takes lArea, chosen by the same roll that
                        ' chose the area. The other six are copied back, so each of the seven
                        ' player parameters is added once on this path.
                        If iRating = 1 Then
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige",
                                .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline",
                                .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime",
                                .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location",
                                .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige",
                                .value = listRecords.Item(0).Item("ConfPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities",
                                .value = listRecords.Item(0).Item("Facilities")})
                        ElseIf iRating = 2 Then
                            ' Case 2 writes TeamPrestige, matching the word "prestige"; conference
                            ' prestige is case 6.
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige",
                                    .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics",
                                    .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Discipline",
                                    .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@PlayingTime",
                                    .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Location",
                                    .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ConfPrestige",
                                    .value = listRecords.Item(0).Item("ConfPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Facilities",
                                    .value = listRecords.Item(0).Item("Facilities")})
                        ElseIf iRating = 3 Then
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics",
                                    .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige",
                                    .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@PlayingTime",
                                    .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Location",
                                    .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ConfPrestige",
                                    .value = listRecords.Item(0).Item("ConfPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Facilities",
                                    .value = listRecords.Item(0).Item("Facilities")})
                        ElseIf iRating = 4 Then
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics",
                                    .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige",
                                    .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Discipline",
                                    .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Location",
                                    .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ConfPrestige",
                                    .value = listRecords.Item(0).Item("ConfPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Facilities",
                                    .value = listRecords.Item(0).Item("Facilities")})
                        ElseIf iRating = 5 Then
                            ' Case 5, playing close to home, is stored in the Location column.
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics",
                                    .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige",
                                    .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Discipline",
                                    .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@PlayingTime",
                                    .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ConfPrestige",
                                    .value = listRecords.Item(0).Item("ConfPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Facilities",
                                    .value = listRecords.Item(0).Item("Facilities")})
                        ElseIf iRating = 6 Then
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics",
                                    .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige",
                                    .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Discipline",
                                    .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@PlayingTime",
                                    .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Location",
                                    .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Facilities",
                                    .value = listRecords.Item(0).Item("Facilities")})
                        ElseIf iRating = 7 Then
                            ' Case 7, facilities, is the last of the seven area cases.
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Academics",
                                    .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@TeamPrestige",
                                    .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Discipline",
                                    .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@PlayingTime",
                                    .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@Location",
                                    .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                    .name = "@ConfPrestige",
                                    .value = listRecords.Item(0).Item("ConfPrestige")})
                        End If
                    ElseIf iRating = 8 Then
                        'player's top appeal
                        iHighest = 0
                        ' This is the same first-wins search as the parents' version, now over
                        ' GetPlayerWants. For example, wants of 7, 10, 10, 4, 2, 8 and 5 give
                        ' iHighest 2, prestige, with a stored reading of 10.
                        iHighArea = 0
                        For lArea = 1 To 7
                            If RecruitList(iRecruit).GetPlayerWants(lArea) > iHighArea Then
                                iHighArea = RecruitList(iRecruit).GetPlayerWants(lArea)
                                iHighest = lArea
                            End If
                        Next
                        ' The exact want is stored, unlike the banded topic readings, so a
                        ' top-concern reading holds whatever value GetPlayerWants returned.
                        lArea = iHighArea
                        If iHighest = 1 Then
                            sArea = "academics"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige",
                                .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline",
                                .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime",
                                .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location",
                                .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige",
                                .value = listRecords.Item(0).Item("ConfPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities",
                                .value = listRecords.Item(0).Item("Facilities")})
                        ElseIf iHighest = 2 Then
                            sArea = "prestige"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics",
                                .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline",
                                .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime",
                                .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location",
                                .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige",
                                .value = listRecords.Item(0).Item("ConfPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities",
                                .value = listRecords.Item(0).Item("Facilities")})
                        ElseIf iHighest = 3 Then
                            sArea = "discipline"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics",
                                .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige",
                                .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime",
                                .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location",
                                .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige",
                                .value = listRecords.Item(0).Item("ConfPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities",
                                .value = listRecords.Item(0).Item("Facilities")})
                        ElseIf iHighest = 4 Then
                            sArea = "playing time"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics",
                                .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige",
                                .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline",
                                .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location",
                                .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige",
                                .value = listRecords.Item(0).Item("ConfPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities",
                                .value = listRecords.Item(0).Item("Facilities")})
                        ElseIf iHighest = 5 Then
                            sArea = "playing close to home"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics",
                                .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige",
                                .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline",
                                .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime",
                                .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige",
                                .value = listRecords.Item(0).Item("ConfPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities",
                                .value = listRecords.Item(0).Item("Facilities")})
                        ElseIf iHighest = 6 Then
                            sArea = "conference prestige"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics",
                                .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige",
                                .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline",
                                .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime",
                                .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location",
                                .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities",
                                .value = listRecords.Item(0).Item("Facilities")})
                        Else
                            ' The Else catches iHighest 7 and also the case where no want was
                            ' above 0, which leaves iHighest at 0.
                            sArea = "facilities"
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Facilities",
                                .value = lArea})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Academics",
                                .value = listRecords.Item(0).Item("Academics")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@TeamPrestige",
                                .value = listRecords.Item(0).Item("TeamPrestige")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Discipline",
                                .value = listRecords.Item(0).Item("Discipline")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@PlayingTime",
                                .value = listRecords.Item(0).Item("PlayingTime")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@Location",
                                .value = listRecords.Item(0).Item("Location")})
                            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                                .name = "@ConfPrestige",
                                .value = listRecords.Item(0).Item("ConfPrestige")})
                        End If
                        ' The sentence is built after the column choice, so one line serves all
                        ' seven top-concern cases.
                        sSQL = RecruitList(iRecruit).GetFirstName & " said that " & sArea & " is his top concern about any school."
                    ElseIf iRating <= 10 Then
                        '*** Say what the player's top ten is
                        bMatch = False
                        ' GetPlayerTop is read at positions 1 to 10, and bMatch only records
                        ' whether the team appears. iHighest is free to reuse because the
                        ' top-concern branch did not run on this roll.
                        For iHighest = 1 To 10
                            If RecruitList(iRecruit).GetPlayerTop(iHighest) = iTeam Then
                                bMatch = True
                            End If
                        Next
                        If bMatch = True Then
                            If tdy = 1 Then
                                ' All five wordings say the same thing and tdy only varies the
                                ' text. Positions are never revealed.
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that he is considering our program."
                            ElseIf tdy = 2 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " told us that we're in the running for him."
                            ElseIf tdy = 3 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " hinted that we've at least got a shot at him."
                            ElseIf tdy = 4 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said we're in his top ten but didn't say where."
                            ElseIf tdy = 5 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that we're on his short list."
                            End If
                        Else
                            ' The miss answers are also picked by tdy and leave every reading as
                            ' stored; the block after this chain writes them back.
                            If tdy = 1 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " said that he's looking at a few other schools ahead of us."
                            ElseIf tdy = 2 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " told us that we're not in the running right now."
                            ElseIf tdy = 3 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " didn't give us any indication that he's even considering us."
                            ElseIf tdy = 4 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " basically said we're wasting our time calling right now."
                            ElseIf tdy = 5 Then
                                sSQL = RecruitList(iRecruit).GetFirstName & " made it clear we are not in his top ten right now."
                            End If
                        End If
                    ElseIf iRating = 11 Then
                        ' Rolls 11 to 14 report a hidden trait through the recruit's coach. Each
                        ' trait uses the same cut points: 30 or less gets the poor sentence, above
                        ' 30 up to 70 the middle one, and above 70 the strong one. A Personality
                        ' of 70 gets the middle sentence and 71 the top one.
                        If RecruitList(iRecruit).Personality <= 30 Then
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s basketball coach said he's had some attitude and discipline problems with him."
                        ElseIf RecruitList(iRecruit).Personality <= 70 Then
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s basketball coach said he's not a leader but doesn't cause problems either."
                        Else
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s basketball coach said he's a great leader on and off the court."
                        End If
                    ElseIf iRating = 12 Then
                        ' Durability uses the same thresholds. Nothing about the trait is stored;
                        ' only the sentence is.
                        If RecruitList(iRecruit).Durability <= 30 Then
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s basketball coach said he's been known to have some recurring injury problems."
                        ElseIf RecruitList(iRecruit).Durability <= 70 Then
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s basketball coach said he doesn't have many problems with injuries."
                        Else
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s basketball coach said he rarely ever missed even a day of practice."
                        End If
                    ElseIf iRating <= 14 Then
                        ' Two of the fourteen roll values land here, against one each for
                        ' personality and durability.
                        If RecruitList(iRecruit).WorkEthic <= 30 Then
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s basketball coach said he's a talented player but could work harder."
                        ElseIf RecruitList(iRecruit).WorkEthic <= 70 Then
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s basketball coach said he's a hard working kid."
                        Else
                            sSQL = RecruitList(iRecruit).GetFirstName & "'s basketball coach said he's got a tremendous work ethic."
                        End If
                    End If

                    ' Rolls 9 to 14 set no player column in the chain above, so all seven are
                    ' written back here. Rolls 1 to 8 have already added them, and adding them
                    ' again would repeat parameter names.
                    If iRating > 8 Then
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Academics",
                            .value = listRecords.Item(0).Item("Academics")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@TeamPrestige",
                            .value = listRecords.Item(0).Item("TeamPrestige")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Discipline",
                            .value = listRecords.Item(0).Item("Discipline")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@PlayingTime",
                            .value = listRecords.Item(0).Item("PlayingTime")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Location",
                            .value = listRecords.Item(0).Item("Location")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@ConfPrestige",
                            .value = listRecords.Item(0).Item("ConfPrestige")})
                        vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                            .name = "@Facilities",
                            .value = listRecords.Item(0).Item("Facilities")})
                    End If

                End If
                ' RecruitID is added last because only the WHERE clause uses it. By now every path
                ' has supplied each of the other seventeen parameters once.
                vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                    .name = "@RecruitID",
                    .value = iRecruit})
                ' The UPDATE touches only the seven player readings, the seven parent readings,
                ' PARControl, TimesContacted and PARInfoUnlocked. The skill columns and
                ' TimesScouted keep their values. A column added here needs a matching parameter
                ' in every branch above.
                sSaveSQL = "UPDATE RecruitSkills SET " &
                    "Academics = @Academics, " &
                    "TeamPrestige = @TeamPrestige, " &
                    "Discipline = @Discipline, " &
                    "PlayingTime = @PlayingTime, " &
                    "Location = @Location, " &
                    "ConfPrestige = @ConfPrestige, " &
                    "Facilities = @Facilities, " &
                    "Academics_PAR = @Academics_PAR, " &
                    "TeamPrestige_PAR = @TeamPrestige_PAR, " &
                    "Discipline_PAR = @Discipline_PAR, " &
                    "PlayingTime_PAR = @PlayingTime_PAR, " &
                    "Location_PAR = @Location_PAR, " &
                    "ConfPrestige_PAR = @ConfPrestige_PAR, " &
                    "Facilities_PAR = @Facilities_PAR, " &
                    "PARControl = @PARControl, " &
                    "TimesContacted = @TimesContacted, " &
                    "PARInfoUnlocked = @PARInfoUnlocked " &
                    "WHERE RecruitID = @RecruitID"
                ' The write goes to the same per-coach database the row was read from, so the
                ' copied values return to where they came from.
                g_ownerDB(iUserCoachID).preparedInsert(sSaveSQL, vsParams, Nothing)
            End If

            '*** Write new RecruitNote record ***
            vsParams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
            ' The note is written for positive and negative contacts alike, with whatever sentence
            ' sSQL holds at this point.
            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                    .name = "@RecruitID",
                    .value = iRecruit})
            ' The note is dated with League.GameDate rather than the system clock.
            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                     .name = "@Date",
                     .value = League.GameDate})
            vsParams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {
                    .name = "@Note",
                    .value = sSQL})
            ' Each call adds a new RecruitNotes row. Nothing here looks for an earlier note, so
            ' repeated contacts build up a history for the recruit.
            sSaveSQL = "INSERT INTO RecruitNotes (RecruitID, Date, Note) VALUES (@RecruitID, @Date, @Note)"
            ' This insert runs after any RecruitSkills update and inside the human-coach check, so
            ' a team without a human coach leaves no note.
            g_ownerDB(iUserCoachID).preparedInsert(sSaveSQL, vsParams, Nothing)
        End If

    End Sub

End Class
