' Rolls a saved league over from one season to the next. It first snapshots every player's ratings
' under the finishing season, then calls the class's stat, player, rookie, team, move and recruit
' routines in a fixed order. Only after that does it move SeasonID forward by one and start the
' new season. Data flows from the in-memory PlayerList, CoachList and TeamList globals into the
' shared game database, each human coach's owner database and the commissioner database. It ends
' by recording team prestige for the new season, autosaving, resetting navigation state and
' opening the page that fits the loaded user.
Partial Public Class CEndSeason

    Public Sub InitializeEnd()

        Dim a As Integer
        Dim c As Integer
        ' Holds the open-scholarship count reported in each human coach's budget email.
        Dim j As Integer
        Dim lsql As String
        ' Reassigned to a fresh list before each insert, so parameters from one row never leak
        ' into the next.
        Dim params As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim datalist As New List(Of Dictionary(Of String, Object))
        Dim strmessage As String
        Dim pnum As Integer
        Dim cnum As Integer
        Dim dictrow As Dictionary(Of String, Object)

        ' Demo leagues leave here before anything is written, so the season never ends and no
        ' tables are touched.
        If ModGlobals.g_IsDemo = True Then
            Exit Sub
        End If
        pnum = PlayerList.Count
        ' PlayerList is indexed from 1 to Count here, and the same 1-based access is used for
        ' CoachList and TeamList below.
        For c = 1 To pnum
            ' A player whose first and last names are both the literal "rookie" gets no ratings
            ' row, while every other player gets exactly one row per call.
            If PlayerList.Item(c).GetFirstName = "rookie" And PlayerList.Item(c).GetLastName = "rookie" Then Continue For
            params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(c).UniquePID})
            ' The ratings are stored under the season that is ending, because SeasonID is only
            ' incremented further down; moving this loop after that increment would file the
            ' snapshot under the next season.
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@SeasonID", .value = ModGlobals.League.SeasonID})
            ' Each rating getter is read with argument 3, and the value is passed straight into
            ' the matching named parameter of the insert.
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@FGRA", .value = PlayerList.Item(c).GetFGD(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@FGITP", .value = PlayerList.Item(c).GetFGI(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@FGMID", .value = PlayerList.Item(c).GetFGJ(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@FGCOR", .value = PlayerList.Item(c).GetFG3(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@FGATB", .value = PlayerList.Item(c).GetFG3(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@FT", .value = PlayerList.Item(c).GetFT(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Scoring", .value = PlayerList.Item(c).GetScoring(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Passing", .value = PlayerList.Item(c).GetPassing(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Handling", .value = PlayerList.Item(c).GetHandling(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@OReb", .value = PlayerList.Item(c).GetOReb(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@DReb", .value = PlayerList.Item(c).GetDReb(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Block", .value = PlayerList.Item(c).GetBlock(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Steal", .value = PlayerList.Item(c).GetSteal(3)})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Defender", .value = PlayerList.Item(c).GetDefender(3)})

            lsql = "INSERT INTO Ratings (PlayerID, SeasonID, FGRA, FGITP, FGMID, FGCOR, FGATB, FT, Scoring, Passing, Handling, OReb, DReb, Block, Steal, Defender) " _
            & "VALUES (@PlayerID, @SeasonID, @FGRA, @FGITP, @FGMID, @FGCOR, @FGATB, @FT, @Scoring, @Passing, @Handling, @OReb, @DReb, @Block, @Steal, @Defender)"
            ' One insert per player goes to the shared game database, and no existing Ratings row
            ' is checked, so running this twice for the same season adds duplicate rows.
            g_gameDB.preparedInsert(lsql, params)
        Next c

        ' These steps run in this order and all before any table is cleared or the season number
        ' changes, so each one still sees the finishing season's data and SeasonID.
        Call UpdateStats()
        Call UndeclarePlayers()
        Call DumpRookies()
        ' Linked leagues get two extra steps between dumping rookies and updating players; other
        ' leagues skip straight to UpdatePlayers.
        If ModGlobals.League.IsLinkedLeague = True Then
            Call DumpDDSPBRookies()
            Call DumpLinkedData()

        End If
        Call UpdatePlayers()
        Call UpdateTeams()

        ' These four tables in the shared game database are emptied outright, with no season
        ' filter.
        g_gameDB.executeSQL("DELETE FROM MediaNews")
        g_gameDB.executeSQL("DELETE FROM SeasonPrev")
        g_gameDB.executeSQL("DELETE FROM CampPrev")
        g_gameDB.executeSQL("DELETE FROM Signings")
        ' Only human coaches have their own owner database cleared, which is looked up by CoachID
        ' in g_ownerDB; AI coaches are skipped.
        cnum = ModGlobals.CoachList.Count
        For c = 1 To cnum
            If ModGlobals.CoachList.Item(c).IsHuman = True Then
                ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(c).CoachID).executeSQL("DELETE FROM Emails")
                ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(c).CoachID).executeSQL("DELETE FROM RecruitNotes")
                ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(c).CoachID).executeSQL("DELETE FROM RecruitSkills")
                ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(c).CoachID).executeSQL("DELETE FROM Scouted")
                ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(c).CoachID).executeSQL("DELETE FROM ScoutReport")
            End If
        Next c
        ' The commissioner's inbox is emptied as well, before the new-season message to the
        ' commissioner is inserted below.
        ModGlobals.g_commishDB.executeSQL("DELETE FROM Emails")

        ' Replaced with a new empty clsSuggestionList, so suggestions from the old season do not
        ' carry over.
        ModGlobals.SuggestionList = Nothing
        ModGlobals.SuggestionList = New clsSuggestionList

        '   delete expired bribes
        datalist = ModGlobals.g_gameDB.loadDataListSQL("SELECT * FROM Bribes")
        For Each dictrow In datalist
            ' A bribe expires once nine seasons have passed since the season it was made in. For
            ' example, one from season 5 is deleted when SeasonID is 14 (5 + 9 <= 14) and kept
            ' while SeasonID is 13.
            If (dictrow("SeasonID") + 9) <= ModGlobals.League.SeasonID Then
                ModGlobals.g_gameDB.executeSQL("DELETE FROM Bribes WHERE ID = " & dictrow("ID"))
            End If
        Next dictrow

        ' MoveTeams runs after the tables are cleared and before stats are cleared and new
        ' recruits are made, all still under the old SeasonID.
        Call MoveTeams()

        '   clean-up
        Call ClearStats()
        Call NewRecruits()

        ' This is the only place the season number advances. Everything below, including email
        ' subjects and TeamPrestige rows, uses the new value.
        ModGlobals.League.SeasonID = ModGlobals.League.SeasonID + 1

        Call ModGlobals.AdvanceDate(1)

        ' StartNewSeason runs after both the season increment and the one-day date advance, so it
        ' sees the new season.
        Call StartNewSeason()

        For c = 1 To ModGlobals.CoachList.Count
            ' Only human coaches with a team and a Level of 1 receive the budget and scheduling
            ' emails.
            If ModGlobals.CoachList.Item(c).IsHuman = True AndAlso (ModGlobals.CoachList.Item(c).TeamID > 0 And ModGlobals.CoachList.Item(c).Level = 1) Then
                With ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(c).TeamID)
                    ' The count starts at 13 and drops by one for each rostered scholarship player
                    ' with Experience below 4. For example, 10 such players leave 3 open; an empty
                    ' slot (ID 0) or a player with Experience 4 or more costs nothing.
                    j = 13
                    For a = 1 To .NumPlayers
                        If .GetCurrentPlayers(a) > 0 Then
                            If ModGlobals.PlayerList.Item(.GetCurrentPlayers(a)).Scholarship = True Then
                                If ModGlobals.PlayerList.Item(.GetCurrentPlayers(a)).Experience < 4 Then
                                    j = j - 1
                                End If
                            End If
                        End If
                    Next a
                    ' Any remaining NoScholYearsLeft forces the open count to 0, whatever the
                    ' roster holds.
                    If .NoScholYearsLeft > 0 Then j = 0
                End With
                '  send emails
                strmessage = "Coach - the budget has been set this year at $" & Format(ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(c).TeamID).OrigBudget, "0,000") & " and you will have " & j & " scholarships open for next year.<br><br>" _
                    & "Assistant coach salaries come off the top leaving you with $" & Format(ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(c).TeamID).CurrentBudget, "0,000") & " that you can spend on any recruiting tools or activities you want. " _
                    & "Today you need to allocate money towards our facilities. You will be shown the amount required to spend to keep up with our level of facilities and you can choose to allocate that amount however you like. " _
                    & "If you do not allocate enough money to our facilities they may deteriorate.  With the remaining budget you can travel to summer camps to scout players and perform your year long recruiting tasks. " _
                    & "You can always check on your budget by going to the School Info screen." _
                    & "<br><br><br>Athletic Director" _
                    & "<br>" & ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(c).TeamID).GetSchoolName

                params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@From", .value = "Athletic Director"})
                ' The subject embeds the already incremented SeasonID, so it names the season
                ' being started.
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Subject", .value = "Basketball Budget For The " & ModGlobals.League.SeasonID & " Season"})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Message", .value = strmessage})
                ' Day 1 with Read, ActionNeeded and ActionTaken at 0 inserts the message as unread
                ' and needing no response.
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = 1})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(c).CoachID})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionNeeded", .value = 0})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Read", .value = 0})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Player", .value = 0})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(c).TeamID})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Type", .value = "budget"})

                lsql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) " _
                        & "VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                ' The email goes into that coach's own owner database, which was emptied of older
                ' emails earlier in this method.
                ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(c).CoachID).preparedInsert(lsql, params)

                ' Reuses strmessage and rebuilds params from scratch for the second email to the
                ' same coach.
                strmessage = "Coach - just wanted to let you know that I'm in the preliminary stages of putting together our non-conference schedule for this season. " _
                    & "If you have any input on the type of schedule you want feel free to talk with me by using the meetings link on the left side of the screen. Just do it before the end of August please. " _
                    & "Once the schedule is set you will be able to make some changes to it but this is your chance for the most input." _
                    & "<br><br><br>Athletic Director" _
                    & "<br>" & ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(c).TeamID).GetSchoolName

                params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@From", .value = "Athletic Director"})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Subject", .value = "Scheduling Notice"})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Message", .value = strmessage})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = 1})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(c).CoachID})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionNeeded", .value = 0})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Read", .value = 0})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Player", .value = 0})
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(c).TeamID})
                ' The Type value sets this row apart from the budget email even though both go to
                ' the same Emails table.
                params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Type", .value = "schedule reminder"})

                lsql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) " _
                        & "VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(c).CoachID).preparedInsert(lsql, params)

                ' The email sound plays at most once per coach, and only for the coach currently
                ' loaded in the interface.
                If ModGlobals.CoachList.Item(c).CoachID = ModGlobals.League.CoachLoaded Then modAudio.PlayNonLoopSound("app\sound\email.wav")

            End If
        Next c

        strmessage = "As Commissioner you have the ability to advance through the season by using the icons in the left side menu. " _
                & "Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes or stages during the season. " _
                & "If this is a single player league you can advance through all the stages without entering the commissioner's office." _
                & "<br><br>To run the budget allocation stage click the advance button in the left side menu."

        ' The commissioner message is written once, whatever the number of coaches, with CoachID,
        ' TeamID and Day all 0.
        params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@From", .value = "DDS:CB 2024 Developer"})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Subject", .value = "Budget Allocation"})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Message", .value = strmessage})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Day", .value = 0})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@CoachID", .value = 0})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionNeeded", .value = 0})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@ActionTaken", .value = 0})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Read", .value = 0})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Player", .value = 0})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = 0})
        params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Type", .value = "reportsrun"})

        lsql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) " _
                    & "VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
        ' It goes to the commissioner database, separate from the owner databases used above.
        ModGlobals.g_commishDB.preparedInsert(lsql, params)
        ' Each team gets one prestige row for the new season. Its value is current plus historical
        ' prestige, so 40 and 35 store 75.
        For c = 1 To ModGlobals.TeamList.Count
            params = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@TeamID", .value = ModGlobals.TeamList.Item(c).TeamID})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Prestige", .value = ModGlobals.TeamList.Item(c).CurrentPrestige + ModGlobals.TeamList.Item(c).HistoricalPrestige})
            params.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite() With {.name = "@Season", .value = ModGlobals.League.SeasonID})

            lsql = "INSERT INTO TeamPrestige (TeamID, Prestige, Season) " _
                    & "VALUES (@TeamID, @Prestige, @Season)"
            ModGlobals.g_gameDB.preparedInsert(lsql, params)
        Next c

        ' The autosave runs only after all database writes and the season advance, so the save
        ' reflects the finished rollover.
        Call autoSave()

        ModGlobals.EmptyBackStack = True
        ModGlobals.sActiveForm = "NO"
        ' sActiveForm has just been set to "NO", so sLastForm becomes "NO" too.
        ModGlobals.sLastForm = ModGlobals.sActiveForm
        ModGlobals.LastSchedView = 0
        ModGlobals.LastRegionView = 1

        ' A UserLoaded above 0 is used as a CoachList index. A coach with a team opens the
        ' dashboard, and one without a team opens the office page.
        If ModGlobals.UserLoaded > 0 Then
            If ModGlobals.CoachList.Item(ModGlobals.UserLoaded).TeamID > 0 Then
                ModGlobals.g_webUI.GoToPage("html/dashboard.html", True)
            Else
                ModGlobals.g_webUI.GoToPage("html/office.html", True)
            End If
        Else
            ' A UserLoaded of 0 opens the commissioner office; any other value opens no page.
            If UserLoaded = 0 Then
                ModGlobals.g_webUI.GoToPage("html/commishoffice.html", True)
            End If
        End If

    End Sub


End Class
