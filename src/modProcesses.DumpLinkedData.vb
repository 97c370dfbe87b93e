' Writes a snapshot of the in-memory league into a second SQLite file in the current save folder,
' and separately fast-forwards the calendar through offseason phases. DumpLinkedData reuses that
' file if it exists, or creates it by copying a template database. It empties six tables and
' refills them from the league header, ConferenceList, TeamList, ScheduleList, PlayerList with
' CurrentStatsList, and MediaNews rows read from g_gameDB. It then passes the connection to
' BackupAndClean. SkipSummer forces AutoOffseason on and calls AdvanceClick until GameDate passes
' a threshold chosen by iTime, then restores the flag, optionally autosaves and routes the UI to a
' page that depends on UserLoaded.
Imports Microsoft.VisualBasic.FileIO
Imports ElectricUI.Au.DataAccess
Imports System.Data.SQLite
Imports ElectricUI.engineUI
Imports System.Drawing
Imports System.IO.Compression
Imports edtFTPnet


Partial Module modProcesses
    ''' <summary>
    ''' Each run rebuilds the whole export from scratch, so the file always reflects only the
    ''' current in-memory state. All work goes through the shared g_miscDB, which is cleared again
    ''' at the end.
    ''' </summary>
    Public Sub DumpLinkedData()
        Dim y As Integer
        Dim z As Integer
        Dim backupExists As Boolean
        Dim backupLocation As String
        Dim q_params As New List(Of insertParameterSQLite)
        Dim q_query As String
        Dim fpg As Double
        Dim heightHTML As String
        Dim pot As Integer
        Dim miscDatas As New List(Of Dictionary(Of String, Object))
        g_miscDB = Nothing
        ' On the first run in a save folder the template linkeddata.db is copied in, so the table
        ' schema comes from that template. On later runs the existing DDSCBlink.dat is kept and
        ' backupExists drives the table wipe below.
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName() & "/DDSCBlink.dat") = True Then backupExists = True Else FileCopy(My.Application.Info.DirectoryPath & "/app/data/linkeddata.db", My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName() & "/DDSCBlink.dat") : backupExists = False
        backupLocation = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName() & "/DDSCBlink.dat"
        g_miscDB = New SQLite(backupLocation, True, False)
        ' A reused file still holds the previous dump's rows. Without these DELETEs every run
        ' would append a full duplicate set. The freshly copied template skips this step.
        If backupExists = True Then
            g_miscDB.executeSQL("DELETE FROM League", Nothing)
            g_miscDB.executeSQL("DELETE FROM ScheduleList", Nothing)
            g_miscDB.executeSQL("DELETE FROM ConferenceList", Nothing)
            g_miscDB.executeSQL("DELETE FROM TeamList", Nothing)
            g_miscDB.executeSQL("DELETE FROM PlayerList", Nothing)
            g_miscDB.executeSQL("DELETE FROM MediaNews", Nothing)
        End If

        ' The League table receives exactly one row per dump, with the save's name, logo path and
        ' current GameDate.
        q_params = New List(Of insertParameterSQLite) 'Need to setup parameters for the query.
        q_params.Add(New insertParameterSQLite With {.name = "@LeagueName", .value = League.GetLeagueName()})
        q_params.Add(New insertParameterSQLite With {.name = "@LeagueLogoPath", .value = League.GetLeagueLogoPath()})
        q_params.Add(New insertParameterSQLite With {.name = "@LeagueDate", .value = League.GameDate})
        q_query = "INSERT INTO League (LeagueName, LeagueLogoPath, LeagueDate) VALUES (@LeagueName, @LeagueLogoPath, @LeagueDate)"
        g_miscDB.preparedInsert(q_query, q_params, Nothing)

        ' The collections are read 1-based through Item(y). An empty collection makes the loop
        ' bound 0, so no rows are written.
        For y = 1 To ConferenceList.Count()
            q_params = New List(Of insertParameterSQLite)
            q_params.Add(New insertParameterSQLite With {.name = "@ConferenceID", .value = ConferenceList.Item(y).ConferenceID})
            q_params.Add(New insertParameterSQLite With {.name = "@ConfName", .value = ConferenceList.Item(y).GetConfName()})
            q_params.Add(New insertParameterSQLite With {.name = "@NumDiv", .value = ConferenceList.Item(y).NumDiv})
            ' Only the first two division names are exported, whatever NumDiv holds.
            q_params.Add(New insertParameterSQLite With {.name = "@DivName1", .value = ConferenceList.Item(y).GetDivName(1)})
            q_params.Add(New insertParameterSQLite With {.name = "@DivName2", .value = ConferenceList.Item(y).GetDivName(2)})
            q_params.Add(New insertParameterSQLite With {.name = "@LogoPath", .value = ConferenceList.Item(y).GetLogoPath()})
            q_query = "INSERT INTO ConferenceList (ConferenceID, ConfName, NumDiv, DivName1, DivName2, LogoPath) VALUES (@ConferenceID, @ConfName, @NumDiv, @DivName1, @DivName2, @LogoPath)"
            g_miscDB.preparedInsert(q_query, q_params, Nothing)
        Next y

        For y = 1 To TeamList.Count()
            q_params = New List(Of insertParameterSQLite) 'Need to setup parameters for the query.
            q_params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = TeamList.Item(y).TeamID})
            q_params.Add(New insertParameterSQLite With {.name = "@SchoolName", .value = TeamList.Item(y).GetSchoolName()})
            q_params.Add(New insertParameterSQLite With {.name = "@MascotName", .value = TeamList.Item(y).GetMascotName()})
            q_params.Add(New insertParameterSQLite With {.name = "@ConferenceID", .value = TeamList.Item(y).ConferenceID})
            q_params.Add(New insertParameterSQLite With {.name = "@DivisionID", .value = TeamList.Item(y).DivisionID})
            ' The parameter and column are both named GetLogoPath, matching the template's
            ' TeamList column.
            q_params.Add(New insertParameterSQLite With {.name = "@GetLogoPath", .value = TeamList.Item(y).GetLogoPath()})
            q_params.Add(New insertParameterSQLite With {.name = "@Wins", .value = TeamList.Item(y).Wins})
            q_params.Add(New insertParameterSQLite With {.name = "@Losses", .value = TeamList.Item(y).Losses})
            q_params.Add(New insertParameterSQLite With {.name = "@ConfWins", .value = TeamList.Item(y).ConfWins})
            q_params.Add(New insertParameterSQLite With {.name = "@ConfLosses", .value = TeamList.Item(y).ConfLosses})
            q_params.Add(New insertParameterSQLite With {.name = "@HomeWins", .value = TeamList.Item(y).HomeWins})
            q_params.Add(New insertParameterSQLite With {.name = "@HomeLosses", .value = TeamList.Item(y).HomeLosses})
            q_params.Add(New insertParameterSQLite With {.name = "@AwayWins", .value = TeamList.Item(y).AwayWins})
            q_params.Add(New insertParameterSQLite With {.name = "@AwayLosses", .value = TeamList.Item(y).AwayLosses})
            q_params.Add(New insertParameterSQLite With {.name = "@Rank", .value = TeamList.Item(y).Rank})
            q_params.Add(New insertParameterSQLite With {.name = "@RPI", .value = TeamList.Item(y).RPI})
            q_params.Add(New insertParameterSQLite With {.name = "@RPIRank", .value = TeamList.Item(y).RPIRank})
            q_query = "INSERT INTO TeamList (TeamID, SchoolName, MascotName, ConferenceID, DivisionID, GetLogoPath, Wins, Losses, ConfWins, ConfLosses, HomeWins, HomeLosses, AwayWins, AwayLosses, Rank, RPI, RPIRank) VALUES (@TeamID, @SchoolName, @MascotName, @ConferenceID, @DivisionID, @GetLogoPath, @Wins, @Losses, @ConfWins, @ConfLosses, @HomeWins, @HomeLosses, @AwayWins, @AwayLosses, @Rank, @RPI, @RPIRank)"
            g_miscDB.preparedInsert(q_query, q_params, Nothing)
        Next y

        ' The outer bound is fixed at 142 rather than taken from a count, so ScheduleList must
        ' hold entries 1 through 142. The index y is not written to the table, so rows keep no
        ' record of which list they came from.
        For y = 1 To 142
            For z = 1 To ScheduleList(y).Count()
                q_params = New List(Of insertParameterSQLite)
                q_params.Add(New insertParameterSQLite With {.name = "@Home", .value = ScheduleList(y).Item(z).Home})
                q_params.Add(New insertParameterSQLite With {.name = "@Visitor", .value = ScheduleList(y).Item(z).Visitor})
                q_params.Add(New insertParameterSQLite With {.name = "@HomeScore", .value = ScheduleList(y).Item(z).HomeScore})
                q_params.Add(New insertParameterSQLite With {.name = "@VisitorScore", .value = ScheduleList(y).Item(z).VisitorScore})
                q_query = "INSERT INTO ScheduleList (Home, Visitor, HomeScore, VisitorScore) VALUES (@Home, @Visitor, @HomeScore, @VisitorScore)"
                g_miscDB.preparedInsert(q_query, q_params, Nothing)
            Next z
        Next y


        ' BioLine is an HTML fragment combining size, class year, redshirt marker and injury icon.
        ' For example, GetDisplayHeight "6'2"" and Weight 185 start it as "6'2" - 185 lbs. ",
        ' followed by the bracketed year.
        For y = 1 To PlayerList.Count()
            With PlayerList.Item(y)
                heightHTML = .GetDisplayHeight() & " - " & CStr(.Weight) & " lbs. "
                ' There are three cases. RedshirtUsed with Redshirt adds the plain year plus a red
                ' t-shirt icon. RedshirtUsed without Redshirt puts "- (R)" inside the brackets.
                ' Without RedshirtUsed only the year is added.
                If .RedshirtUsed = True Then 'With redshirt.
                    If .Redshirt = True Then 'Redshirt in use.
                        heightHTML &= " [" & ConvertToYear(.Experience) & "]" & " <i class='tshirt red icon'></i>"
                    Else
                        heightHTML &= " [" & ConvertToYear(.Experience) & "  - (R)]" 'No redshirt in use.
                    End If
                Else
                    heightHTML &= " [" & ConvertToYear(.Experience) & "]" 'No redshirt.
                End If
                ' An InjuryID of 0 or less adds no icon. Values 1 through 54 get the injured icon,
                ' and 55 and above get the slash icon. Both branches also append a closing div
                ' tag.
                If .InjuryID > 0 Then
                    If .InjuryID < 55 Then
                        heightHTML &= " <i class='user injured red icon'></i></div>" 'injured.
                    Else
                        heightHTML &= " <i class='user alternate slash red icon'></i></div>" 'injured.
                    End If
                End If
                ' Exported potential is CreditsPot scaled by a random 90–100 percent and floored.
                ' With CreditsPot 80 and a roll of 95 it gives 76, and a roll of 93 gives 74.4,
                ' which becomes 74. Because of the roll, two dumps of the same save can show
                ' different values.
                pot = CInt(Int((RandomRange(90, 100) / 100) * .CreditsPot))
            End With
            q_params = New List(Of insertParameterSQLite)
            q_params.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(y).PlayerID})
            q_params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = PlayerList.Item(y).TeamID})
            q_params.Add(New insertParameterSQLite With {.name = "@FirstName", .value = PlayerList.Item(y).GetFirstName()})
            q_params.Add(New insertParameterSQLite With {.name = "@LastName", .value = PlayerList.Item(y).GetLastName()})
            q_params.Add(New insertParameterSQLite With {.name = "@Position", .value = PlayerList.Item(y).Position})
            q_params.Add(New insertParameterSQLite With {.name = "@BioLine", .value = heightHTML})
            q_params.Add(New insertParameterSQLite With {.name = "@Potential", .value = pot})
            ' CurrentStatsList is read with the same index y as PlayerList. The two collections
            ' must therefore line up position for position, and the stats list must be at least as
            ' long.
            q_params.Add(New insertParameterSQLite With {.name = "@GP", .value = CurrentStatsList.Item(y).G})
            q_params.Add(New insertParameterSQLite With {.name = "@MPG", .value = CurrentStatsList.Item(y).MPG})
            ' Made and attempted counts are joined into text, so 5 made of 12 attempted is stored
            ' as "5-12".
            q_params.Add(New insertParameterSQLite With {.name = "@FG", .value = CurrentStatsList.Item(y).FGM & "-" & CurrentStatsList.Item(y).FGA})
            q_params.Add(New insertParameterSQLite With {.name = "@FGPct", .value = CurrentStatsList.Item(y).FGPct})
            q_params.Add(New insertParameterSQLite With {.name = "@FG3", .value = CurrentStatsList.Item(y).FG3PM & "-" & CurrentStatsList.Item(y).FG3PA})
            q_params.Add(New insertParameterSQLite With {.name = "@FG3Pct", .value = CurrentStatsList.Item(y).FG3PPct})
            q_params.Add(New insertParameterSQLite With {.name = "@FT", .value = CurrentStatsList.Item(y).FTM & "-" & CurrentStatsList.Item(y).FTA})
            q_params.Add(New insertParameterSQLite With {.name = "@FTPct", .value = CurrentStatsList.Item(y).FTPct})
            q_params.Add(New insertParameterSQLite With {.name = "@ORPG", .value = CurrentStatsList.Item(y).ORPG})
            q_params.Add(New insertParameterSQLite With {.name = "@DRPG", .value = CurrentStatsList.Item(y).dRPG})
            q_params.Add(New insertParameterSQLite With {.name = "@RPG", .value = CurrentStatsList.Item(y).RPG})
            q_params.Add(New insertParameterSQLite With {.name = "@APG", .value = CurrentStatsList.Item(y).APG})
            q_params.Add(New insertParameterSQLite With {.name = "@SPG", .value = CurrentStatsList.Item(y).SPG})
            q_params.Add(New insertParameterSQLite With {.name = "@BPG", .value = CurrentStatsList.Item(y).BPG})
            q_params.Add(New insertParameterSQLite With {.name = "@TOPG", .value = CurrentStatsList.Item(y).TOPG})
            ' Fouls per game is computed here rather than read from the stats object. The G > 0
            ' guard stores 0 for players with no games instead of the NaN or Infinity a zero
            ' divisor would give. For example, 14 fouls over 7 games gives 2.
            If CurrentStatsList.Item(y).G > 0 Then
                fpg = CurrentStatsList.Item(y).Fouls / CurrentStatsList.Item(y).G
            Else
                fpg = 0
            End If
            q_params.Add(New insertParameterSQLite With {.name = "@FPG", .value = fpg})
            q_params.Add(New insertParameterSQLite With {.name = "@PPG", .value = CurrentStatsList.Item(y).PPG})
            q_query = "INSERT INTO PlayerList (PlayerID, TeamID, FirstName, LastName, Position, BioLine, Potential, GP, MPG, FG, FGPct, FG3, FG3Pct, FT, FTPct, ORPG, DRPG, RPG, APG, SPG, BPG, TOPG, FPG, PPG) VALUES (@PlayerID, @TeamID, @FirstName, @LastName, @Position, @BioLine, @Potential, @GP, @MPG, @FG, @FGPct, @FG3, @FG3Pct, @FT, @FTPct, @ORPG, @DRPG, @RPG, @APG, @SPG, @BPG, @TOPG, @FPG, @PPG)"
            g_miscDB.preparedInsert(q_query, q_params, Nothing)
        Next y

        ' News is read from the main game database, not the export file. Only stories with
        ' StoryValue of at least 10 are taken, newest Day first, and that order carries into the
        ' insert order.
        miscDatas = g_gameDB.loadDataListSQL("SELECT * FROM MediaNews WHERE StoryValue >= 10 ORDER BY Day DESC")
        For Each obj As Dictionary(Of String, Object) In miscDatas
            ' Stories without a positive MainTeam are dropped. The comparison works on the Object
            ' from the row dictionary through late binding.
            If obj("MainTeam") > 0 Then
                q_params = New List(Of insertParameterSQLite) 'Need to setup parameters for the query.
                q_params.Add(New insertParameterSQLite With {.name = "@Day", .value = obj("Day")})
                q_params.Add(New insertParameterSQLite With {.name = "@Title", .value = obj("Title")})
                q_params.Add(New insertParameterSQLite With {.name = "@Story", .value = obj("Story")})
                q_params.Add(New insertParameterSQLite With {.name = "@MainTeam", .value = obj("MainTeam")})
                q_query = "INSERT INTO MediaNews (Day, Title, Story, MainTeam) VALUES (@Day, @Title, @Story, @MainTeam)"
                g_miscDB.preparedInsert(q_query, q_params, Nothing)
            End If
        Next
        ' The finished connection and its file path are handed to BackupAndClean, and the global
        ' reference is released afterwards.
        BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName() & "/DDSCBlink.dat")
        g_miscDB = Nothing
    End Sub


    ''' <summary>
    ''' Holds two parallel integer arrays that start as Nothing. Initialize must run before any
    ''' element is used; ReDim(15) gives each array 16 slots, indices 0 to 15.
    ''' </summary>
    Private Structure Pitch_Type
        Dim MPTaskPlayer() As Integer
        Dim MPTaskID() As Integer

        Sub Initialize()
            ReDim MPTaskPlayer(15)
            ReDim MPTaskID(15)
        End Sub
    End Structure

    Private Structure Board_Type
        Dim TeamID As Integer
        Dim Request As Integer
    End Structure


    ''' <summary>
    ''' iTime picks the stopping point: 1 stops after GameDate passes 134, 2 after 148, and 3 after
    ''' 190. Any other value advances nothing but still restores the flags, autosaves if enabled and
    ''' navigates.
    ''' </summary>
    Public Sub SkipSummer(ByVal iTime As Integer)
        ' SummerSkip stays True only for the duration of the skip and is reset after the loops.
        SummerSkip = True

        ' The league's own AutoOffseason setting is parked in TempAIControl so the forced True can
        ' be undone once advancing ends.
        TempAIControl = League.AutoOffseason
        League.AutoOffseason = True

        g_webUI.executeJavaScript("vbSkipDisplay()")
        If iTime = 1 Then
            ' Each loop ends only because AdvanceClick moves GameDate forward. If a call leaves
            ' the date unchanged, the loop repeats. The resume date shown to the user is text only
            ' and differs from the loop threshold.
            While League.GameDate <= 134
                g_webUI.executeJavaScript("vbUpdateSkipDisplay('Simulating summer items for " & ConvertDate(League.GameDate) & " - game will resume on " & ConvertDate(141) & "')")
                AdvanceClick(g_webUI)
            End While
        ElseIf iTime = 2 Then 'To end of summer (sign recruits)
            While (League.GameDate <= 148)
                g_webUI.executeJavaScript("vbUpdateSkipDisplay('Simulating summer items for " & ConvertDate(League.GameDate) & " - game will resume on " & ConvertDate(155) & "')")
                AdvanceClick(g_webUI)
            End While
        ElseIf iTime = 3 Then 'End of training start of practice.
            While (League.GameDate <= 190)
                g_webUI.executeJavaScript("vbUpdateSkipDisplay('Simulating summer items for " & ConvertDate(League.GameDate) & " - game will resume on " & ConvertDate(197) & "')")
                AdvanceClick(g_webUI)
            End While
        End If

        ' The setting is restored only on this normal path. An exception from AdvanceClick would
        ' skip this line.
        League.AutoOffseason = TempAIControl
        SummerSkip = False

        ' Autosave runs once after the whole skip, not after each advanced day.
        If League.AutoSave = True Then
            autoSave()
        End If
        ' A positive UserLoaded indexes CoachList. A coach with a team goes to the dashboard, and
        ' one without goes to the office. UserLoaded 0 opens the commissioner page, and a negative
        ' value leaves the page unchanged.
        If UserLoaded > 0 Then
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                g_webUI.GoToPage("dashboard.html", True)
            Else
                g_webUI.GoToPage("office.html", True)
            End If
        ElseIf UserLoaded = 0 Then
            g_webUI.GoToPage("commishoffice.html", True)
        End If
    End Sub


End Module
