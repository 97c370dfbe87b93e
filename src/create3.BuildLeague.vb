' Creates a new league save on disk and fills it with a freshly set-up league. It makes the save
' folder and copies template databases into it, then copies rows from the default database into
' the new career file through an ATTACH. It runs the setup routines that fill the shared
' ModGlobals lists, blends team and conference prestige, and links coaches to mentors. It then
' opens the commissioner, owner and career databases held in ModGlobals and seeds welcome, budget
' and scheduling emails. The state is written to the .cbb binary, cleared, read back, rated and
' stored again, while JavaScript calls on the WebUI report progress from 1 to 100.
Imports System.IO
Imports Steamworks
Imports ElectricUI
Imports System.Windows.Forms
Imports ElectricUI.Au.DataAccess
Imports System.Media
Imports System.Data.SQLite

Partial Public Class create3
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Runs the whole creation in one pass and returns Nothing; jsonObj is never read. It needs
    ''' ModGlobals.League to already hold the save name, team count, season and multiplayer flag.
    ''' Afterwards ModGlobals holds the league as read back from the saved binary, and g_commishDB,
    ''' g_ownerDB and g_gameDB are open on the new save files.
    ''' </summary>
    Public Function loadBuildLeague(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim sDir As String
        Dim curFile As String
        ' i, j, z and K are loop counters reused across every section below. RosterCount is used
        ' twice, first as the player count and later as the open-scholarship count.
        Dim i, j, z, K, RosterCount, teamHold As Integer
        Dim rs As New CRosterSetup
        ' Scratch array for one conference's combined team prestige. Indexes 1 to 18 are used and
        ' slot 0 is ignored, so the sort below covers conferences of up to 18 teams.
        Dim teamCurrent(18) As Integer
        Dim TeamCurrentID As Integer
        Dim gRep As Integer
        Dim strText As String
        ' Reusable list of named parameters for preparedInsert. A new list is built before each
        ' insert, so parameters from an earlier email never carry over into the next one.
        Dim ReportList As New List(Of insertParameterSQLite)

        Dim cmd As SQLiteCommand
        Dim sql As SQLite
        Dim query As String
        Dim LoadPath As String

        ' Each updateProgress call passes a percentage and a label to the page script. The
        ' percentages only rise, from 1 here to 100 at the end.
        webui.executeJavaScript("updateProgress(1, 'Creating League')")

        '##MAKE THE LEAGUE DIRECTORY IF IT DOES NOT EXIST
        sDir = Dir(My.Application.Info.DirectoryPath & "/app/disk/saves/" & ModGlobals.League.GetSaveName(), FileAttribute.Directory)
        ' Dir returns an empty string when no folder of that name exists. Both the save folder and
        ' its gamelogs subfolder are made only in that case, so an existing folder with the same
        ' save name is reused as it stands.
        If sDir = "" Then
            MkDir(My.Application.Info.DirectoryPath & "/app/disk/saves/" & ModGlobals.League.GetSaveName())
            MkDir(My.Application.Info.DirectoryPath & "/app/disk/saves/" & ModGlobals.League.GetSaveName() & "/gamelogs")
        End If

        'Copy a new backup file in the disk location as the career db file
        FileCopy(My.Application.Info.DirectoryPath & "/app/data/career.db", My.Application.Info.DirectoryPath & "/app/disk/saves/" & ModGlobals.League.GetSaveName() & "/career.cbb")
        webui.executeJavaScript("updateProgress(5, 'Creating League')")
        'attach the league file
        curFile = My.Application.Info.DirectoryPath & "/app/disk/saves/" & ModGlobals.League.GetSaveName() & "/career.cbb"

        ' The career.cbb copied just above starts as a copy of the template career.db. default.db
        ' is opened as the main database so its tables can be read while the copy is attached
        ' under the alias other.
        sql = New SQLite(My.Application.Info.DirectoryPath & "/app/data/default.db", True, False)
        ' Single quotes in the path are doubled so the whole path stays one SQL string literal,
        ' even when a save name contains an apostrophe.
        sql.loadDataListSQL("ATTACH DATABASE '" & curFile.Replace("'", "''") & "' AS other")

        ' Each INSERT ... SELECT * copies every row of a default table into the same-named table
        ' of the attached file. Without a column list, columns are matched by position, so each
        ' pair of tables needs the same column count and order. All of these copies must run while
        ' other is still attached.
        sql.loadDataListSQL("INSERT INTO other.Awards SELECT * FROM Awards")
        sql.loadDataListSQL("INSERT INTO other.Bribes SELECT * FROM Bribes")
        sql.loadDataListSQL("INSERT INTO other.CoachHistory SELECT * FROM CoachHistory")
        sql.loadDataListSQL("INSERT INTO other.Champions SELECT * FROM Champions")
        sql.loadDataListSQL("INSERT INTO other.Ratings SELECT * FROM Ratings")
        sql.loadDataListSQL("INSERT INTO other.RatingsCoach SELECT * FROM RatingsCoach")
        sql.loadDataListSQL("INSERT INTO other.MediaNews SELECT * FROM MediaNews")
        sql.loadDataListSQL("INSERT INTO other.PastStandings SELECT * FROM PastStandings")
        sql.loadDataListSQL("INSERT INTO other.RetiredCoaches SELECT * FROM RetiredCoaches")
        sql.loadDataListSQL("INSERT INTO other.SeasonStats SELECT * FROM SeasonStats")
        sql.loadDataListSQL("INSERT INTO other.LastSeason SELECT * FROM LastSeason")
        sql.loadDataListSQL("INSERT INTO other.Signings SELECT * FROM Signings")
        sql.loadDataListSQL("INSERT INTO other.TeamsLast SELECT * FROM TeamsLast")
        sql.loadDataListSQL("INSERT INTO other.TeamPrestige SELECT * FROM TeamPrestige")
        sql.loadDataListSQL("INSERT INTO other.TourneyHistory SELECT * FROM TourneyHistory")
        sql.loadDataListSQL("INSERT INTO other.TourneyStats SELECT * FROM TourneyStats")
        sql.loadDataListSQL("INSERT INTO other.Transactions SELECT * FROM Transactions")
        sql.loadDataListSQL("INSERT INTO other.SeasonPrev SELECT * FROM SeasonPrev")
        sql.loadDataListSQL("INSERT INTO other.RecClass SELECT * FROM RecClass")
        sql.loadDataListSQL("INSERT INTO other.RecruitingHistory SELECT * FROM RecruitingHistory")
        sql.loadDataListSQL("INSERT INTO other.TransferPrev SELECT * FROM TransferPrev")
        sql.loadDataListSQL("INSERT INTO other.CampPrev SELECT * FROM CampPrev")

        'detach league
        sql.loadDataListSQL("DETACH other")

        ' A separate connection to gamesettings.db records the last save. It is opened, used for
        ' one update, then closed and disposed here rather than kept.
        cmd = New SQLiteCommand()
        cmd.Connection = New SQLiteConnection("Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db")
        cmd.Connection.Open()

        ' The UPDATE has no WHERE clause, so LastSave is written on every row of Settings.
        cmd.CommandText = "UPDATE Settings SET LastSave = @LastSave"
        ' The stored value is built with backslashes and ends in the save name plus .cbb. That
        ' names the same file StoreBinary writes further down, not the save folder made above.
        cmd.Parameters.AddWithValue("@LastSave", My.Application.Info.DirectoryPath & "\app\disk\saves\" & ModGlobals.League.GetSaveName() & ".cbb")

        cmd.ExecuteNonQuery()
        cmd.Connection.Close()
        cmd.Dispose()
        webui.executeJavaScript("updateProgress(10, 'Building Coach Database')")

        ' Config is replaced before the coach, player, recruit and team setup routines run. The
        ' progress messages between the calls mark each of those stages.
        ModGlobals.Config = New clsConfig
        SetupCoaches()
        webui.executeJavaScript("updateProgress(15, 'Building Player Database')")
        SetupPlayers()
        webui.executeJavaScript("updateProgress(20, 'Building Recruit Database')")
        SetupRecruits()
        webui.executeJavaScript("updateProgress(25, 'Initializing Teams')")
        SetupTeams()
        webui.executeJavaScript("updateProgress(30, 'Initializing League')")

        ' ChooseRegion is called once for each value from 1 to 4, after the teams have been set
        ' up.
        For i = 1 To 4
            modProcesses.ChooseRegion(i)
        Next

        ' Fresh season and tournament stat lists replace whatever ModGlobals held before.
        ModGlobals.CurrentStatsList = New clsStatsList
        ModGlobals.TourneyStatsList = New clsStatsList

        webui.executeJavaScript("updateProgress(35, 'Initializing League')")
        Dim stat As New clsStat
        ' PlayerList is read as 1-based here. Each player gets one season stat and one tournament
        ' stat, each a new clsStat carrying only the PlayerID, so the two lists never share an
        ' entry. With 4,000 players, each list ends with 4,000 entries in player order.
        RosterCount = ModGlobals.PlayerList.Count()
        For i = 1 To RosterCount
            stat = New clsStat
            stat.PlayerID = ModGlobals.PlayerList.Item(i).PlayerID
            ModGlobals.CurrentStatsList.Add(stat)
            stat = New clsStat
            stat.PlayerID = ModGlobals.PlayerList.Item(i).PlayerID
            ModGlobals.TourneyStatsList.Add(stat)
            ' The per-game stats list on each player is dropped, so a new league starts with no
            ' game stats held on any player.
            ModGlobals.PlayerList.Item(i).clsGameStatsList = Nothing
        Next
        webui.executeJavaScript("updateProgress(40, 'Initializing League')")

        ' One empty team stat is added for each of the first NumTeams teams, in TeamList order and
        ' keyed by the team's TeamID.
        ModGlobals.AwardList = New clsAwardList
        ModGlobals.TeamStatsList = New clsTeamStatsList
        Dim teamstats As New clsTeamStat
        For i = 1 To ModGlobals.League.NumTeams
            teamstats = New clsTeamStat
            teamstats.TeamID = ModGlobals.TeamList.Item(i).TeamID
            ModGlobals.TeamStatsList.Add(teamstats)
        Next

        webui.executeJavaScript("updateProgress(45, 'Preparing Almanac')")
        ' Nine record books are built the same way: team, conference and league books for single
        ' games, then for seasons, then for careers. Each clsTeamRecord holds categories 0 to 30,
        ' and each category holds entries 1 to 17, so one book has 31 x 17 = 527 entries. Every
        ' entry is blanked with single-space names and zero value, home, opponent, team and year.
        ModGlobals.TeamGameRecordList = New clsTeamRecordList
        Dim newTeamGameRecord As New clsTeamRecord
        Dim teamRecordInd As clsTeamRecordInd
        ' One book per team. Its TeamID is the loop position i, not TeamList.Item(i).TeamID, so
        ' book positions and their TeamIDs match one for one.
        For i = 1 To ModGlobals.League.NumTeams
            newTeamGameRecord = New clsTeamRecord
            For j = 0 To 30
                newTeamGameRecord.TeamID = i
                teamRecordInd = newTeamGameRecord.Item(j)
                ' Name fields are blanked with a single space rather than an empty string, and all
                ' numeric fields with 0.
                For z = 1 To 17
                    teamRecordInd.BinarySetFName(z, " ")
                    teamRecordInd.BinarySetLName(z, " ")
                    teamRecordInd.BinarySetValue(z, 0)
                    teamRecordInd.BinarySetHome(z, 0)
                    teamRecordInd.BinarySetOpp(z, 0)
                    teamRecordInd.BinarySetTeam(z, 0)
                    teamRecordInd.BinarySetYear(z, 0)
                Next
                teamRecordInd = Nothing
            Next
            ' Books are added in team order, so the ith book in the list belongs to the ith team.
            ModGlobals.TeamGameRecordList.Add(newTeamGameRecord)
        Next
        ' Conference books mirror the team books, one per conference in ConferenceList order, with
        ' TeamID set to the conference's position.
        ModGlobals.ConfGameRecordList = New clsTeamRecordList
        Dim newConfGameRecord As New clsTeamRecord
        For i = 1 To ModGlobals.ConferenceList.Count
            newConfGameRecord = New clsTeamRecord
            For j = 0 To 30
                newConfGameRecord.TeamID = i
                teamRecordInd = newConfGameRecord.Item(j)
                For z = 1 To 17
                    teamRecordInd.BinarySetFName(z, " ")
                    teamRecordInd.BinarySetLName(z, " ")
                    teamRecordInd.BinarySetValue(z, 0)
                    teamRecordInd.BinarySetHome(z, 0)
                    teamRecordInd.BinarySetOpp(z, 0)
                    teamRecordInd.BinarySetTeam(z, 0)
                    teamRecordInd.BinarySetYear(z, 0)
                Next
                teamRecordInd = Nothing
            Next
            ModGlobals.ConfGameRecordList.Add(newConfGameRecord)
        Next
        ' The league book is a single clsTeamRecord with TeamID 0, since it covers the whole
        ' league rather than one team or conference.
        ModGlobals.LeagueGameRecord = New clsTeamRecord
        With ModGlobals.LeagueGameRecord
            For j = 0 To 30
                .TeamID = 0
                teamRecordInd = .Item(j)
                For z = 1 To 17
                    teamRecordInd.BinarySetFName(z, " ")
                    teamRecordInd.BinarySetLName(z, " ")
                    teamRecordInd.BinarySetValue(z, 0)
                    teamRecordInd.BinarySetHome(z, 0)
                    teamRecordInd.BinarySetOpp(z, 0)
                    teamRecordInd.BinarySetTeam(z, 0)
                    teamRecordInd.BinarySetYear(z, 0)
                Next
                teamRecordInd = Nothing
            Next
        End With
        ' Season books use the same temporaries and blanking as the game books; only the target
        ' list differs. A new clsTeamRecord is created on each pass, so no two teams share a book.
        ModGlobals.TeamSeasonRecordList = New clsTeamRecordList
        For i = 1 To ModGlobals.League.NumTeams
            newTeamGameRecord = New clsTeamRecord
            For j = 0 To 30
                newTeamGameRecord.TeamID = i
                teamRecordInd = newTeamGameRecord.Item(j)
                For z = 1 To 17
                    teamRecordInd.BinarySetFName(z, " ")
                    teamRecordInd.BinarySetLName(z, " ")
                    teamRecordInd.BinarySetValue(z, 0)
                    teamRecordInd.BinarySetHome(z, 0)
                    teamRecordInd.BinarySetOpp(z, 0)
                    teamRecordInd.BinarySetTeam(z, 0)
                    teamRecordInd.BinarySetYear(z, 0)
                Next
                teamRecordInd = Nothing
            Next
            ModGlobals.TeamSeasonRecordList.Add(newTeamGameRecord)
        Next
        ' Conference season books, one per conference, with TeamID set to the conference's
        ' position.
        ModGlobals.ConfSeasonRecordList = New clsTeamRecordList
        For i = 1 To ModGlobals.ConferenceList.Count
            newConfGameRecord = New clsTeamRecord
            For j = 0 To 30
                newConfGameRecord.TeamID = i
                teamRecordInd = newConfGameRecord.Item(j)
                For z = 1 To 17
                    teamRecordInd.BinarySetFName(z, " ")
                    teamRecordInd.BinarySetLName(z, " ")
                    teamRecordInd.BinarySetValue(z, 0)
                    teamRecordInd.BinarySetHome(z, 0)
                    teamRecordInd.BinarySetOpp(z, 0)
                    teamRecordInd.BinarySetTeam(z, 0)
                    teamRecordInd.BinarySetYear(z, 0)
                Next
                teamRecordInd = Nothing
            Next
            ModGlobals.ConfSeasonRecordList.Add(newConfGameRecord)
        Next
        ' League season book, again a single book with TeamID 0.
        ModGlobals.LeagueSeasonRecord = New clsTeamRecord
        With ModGlobals.LeagueSeasonRecord
            For j = 0 To 30
                .TeamID = 0
                teamRecordInd = .Item(j)
                For z = 1 To 17
                    teamRecordInd.BinarySetFName(z, " ")
                    teamRecordInd.BinarySetLName(z, " ")
                    teamRecordInd.BinarySetValue(z, 0)
                    teamRecordInd.BinarySetHome(z, 0)
                    teamRecordInd.BinarySetOpp(z, 0)
                    teamRecordInd.BinarySetTeam(z, 0)
                    teamRecordInd.BinarySetYear(z, 0)
                Next
                teamRecordInd = Nothing
            Next
        End With

        ' Career books complete the set of nine, giving game, season and career records at team,
        ' conference and league level.
        ModGlobals.TeamCareerRecordList = New clsTeamRecordList
        For i = 1 To ModGlobals.League.NumTeams
            newTeamGameRecord = New clsTeamRecord
            For j = 0 To 30
                newTeamGameRecord.TeamID = i
                teamRecordInd = newTeamGameRecord.Item(j)
                For z = 1 To 17
                    teamRecordInd.BinarySetFName(z, " ")
                    teamRecordInd.BinarySetLName(z, " ")
                    teamRecordInd.BinarySetValue(z, 0)
                    teamRecordInd.BinarySetHome(z, 0)
                    teamRecordInd.BinarySetOpp(z, 0)
                    teamRecordInd.BinarySetTeam(z, 0)
                    teamRecordInd.BinarySetYear(z, 0)
                Next
                teamRecordInd = Nothing
            Next
            ModGlobals.TeamCareerRecordList.Add(newTeamGameRecord)
        Next
        ModGlobals.ConfCareerRecordList = New clsTeamRecordList
        For i = 1 To ModGlobals.ConferenceList.Count
            newConfGameRecord = New clsTeamRecord
            For j = 0 To 30
                newConfGameRecord.TeamID = i
                teamRecordInd = newConfGameRecord.Item(j)
                For z = 1 To 17
                    teamRecordInd.BinarySetFName(z, " ")
                    teamRecordInd.BinarySetLName(z, " ")
                    teamRecordInd.BinarySetValue(z, 0)
                    teamRecordInd.BinarySetHome(z, 0)
                    teamRecordInd.BinarySetOpp(z, 0)
                    teamRecordInd.BinarySetTeam(z, 0)
                    teamRecordInd.BinarySetYear(z, 0)
                Next
                teamRecordInd = Nothing
            Next
            ModGlobals.ConfCareerRecordList.Add(newConfGameRecord)
        Next
        ModGlobals.LeagueCareerRecord = New clsTeamRecord
        With ModGlobals.LeagueCareerRecord
            For j = 0 To 30
                .TeamID = 0
                teamRecordInd = .Item(j)
                For z = 1 To 17
                    teamRecordInd.BinarySetFName(z, " ")
                    teamRecordInd.BinarySetLName(z, " ")
                    teamRecordInd.BinarySetValue(z, 0)
                    teamRecordInd.BinarySetHome(z, 0)
                    teamRecordInd.BinarySetOpp(z, 0)
                    teamRecordInd.BinarySetTeam(z, 0)
                    teamRecordInd.BinarySetYear(z, 0)
                Next
                teamRecordInd = Nothing
            Next
        End With
        webui.executeJavaScript("updateProgress(50, 'Preparing Almanac')")

        'Begin Recruiting Box
        ModGlobals.RecruitReportList = New clsRecruitReportList
        ' Seven reports with IDs 1 to 7 are built. Each has slots 1 to 200 whose player, credits
        ' and rank are all set to 0, so every slot starts empty.
        Dim recReportHold As New clsRecruitReport
        For z = 1 To 7
            recReportHold = New clsRecruitReport
            recReportHold.ReportID = z
            For j = 1 To 200
                recReportHold.SetPlayer(0, j)
                recReportHold.SetCredits(0, j)
                recReportHold.SetRank(0, j)
            Next
            ModGlobals.RecruitReportList.Add(recReportHold)
        Next

        webui.executeJavaScript("updateProgress(55, 'Preparing For Season')")
        'Setup Transfer List
        ModGlobals.TransferList = New clsTransferList
        ModGlobals.SuggestionList = New clsSuggestionList
        ' ScheduleList is filled at indexes 1 to 142 with empty lists. The same range is cleared
        ' before the reload further down, so both loops need the same bounds.
        For z = 1 To 142
            ModGlobals.ScheduleList(z) = New clsScheduleList
        Next
        ModGlobals.PlayList = New clsPlayList

        ' Initialize is called once per team, by TeamID, on a single CRosterSetup that is reused
        ' for every team, always with True as the second argument.
        For i = 1 To ModGlobals.League.NumTeams
            'BINARY CONVERSION
            rs.Initialize(ModGlobals.TeamList.Item(i).TeamID, True)
        Next
        webui.executeJavaScript("updateProgress(60, 'Preparing For Season')")

        ' This ranking runs before the prestige blend below. It therefore sees the prestige
        ' produced by the setup routines, not the adjusted values.
        modProcesses.UpdateRankings() 'ranks teams by prestige

        ' Each team's prestige is scaled down and then topped up by a bonus drawn from its head
        ' coach, the coach in slot 1. GetCoachID(1) is used directly as a position in CoachList.
        For i = 1 To ModGlobals.TeamList.Count()
            ' Coach reputation is current plus historical reputation, turned into a bonus from 1
            ' to 5. A total of 85 or more gives 5, 75 to 84 gives 4, 60 to 74 gives 3, 40 to 59
            ' gives 2, and anything below 40 gives 1. For example, 45 + 27 = 72 gives 3.
            gRep = ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(i).GetCoachID(1)).CurrentRep + ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(i).GetCoachID(1)).HistoricalRep
            If gRep >= 85 Then
                gRep = 5
            ElseIf gRep >= 75 Then
                gRep = 4
            ElseIf gRep >= 60 Then
                gRep = 3
            ElseIf gRep >= 40 Then
                gRep = 2
            Else
                gRep = 1
            End If
            ' Teams whose current and historical prestige add up to exactly -10 keep both values
            ' untouched. Every other team is rescaled.
            If ModGlobals.TeamList.Item(i).CurrentPrestige + ModGlobals.TeamList.Item(i).HistoricalPrestige <> -10 Then
                ' Historical prestige is scaled to 75/80 of itself and current prestige to 15/20;
                ' Int rounds each result down before the bonus is added. With a bonus of 3,
                ' historical 64 becomes 64/80*75 = 60, plus 3, giving 63. Current 18 becomes 13.5,
                ' Int 13, plus 3, giving 16.
                ModGlobals.TeamList.Item(i).HistoricalPrestige = CInt(Int(ModGlobals.TeamList.Item(i).HistoricalPrestige / 80 * 75) + gRep)
                ModGlobals.TeamList.Item(i).CurrentPrestige = CInt(Int(ModGlobals.TeamList.Item(i).CurrentPrestige / 20 * 15) + gRep)
            End If

        Next

        ' Conference prestige is built from the combined prestige of its member teams, using the
        ' values after the blend above.
        For i = 1 To ModGlobals.ConferenceList.Count()
            ' A conference with the abbreviation Ind gets prestige 0 and skips the calculation
            ' entirely.
            If ModGlobals.ConferenceList.Item(i).GetConfAbbrev = "Ind" Then
                ModGlobals.ConferenceList.Item(i).Prestige = 0
            Else
                ' All 18 slots are cleared first. A small conference then leaves zeros in its
                ' unused slots, and those zeros still count in the top-five average.
                For j = 1 To 18
                    teamCurrent(j) = 0
                Next
                ' GetTeams(j) gives a TeamList position for the jth member. That team's current
                ' plus historical prestige fills slot j.
                For j = 1 To ModGlobals.ConferenceList.Item(i).NumTeams
                    teamCurrent(j) = ModGlobals.TeamList.Item(ModGlobals.ConferenceList.Item(i).GetTeams(j)).CurrentPrestige + ModGlobals.TeamList.Item(ModGlobals.ConferenceList.Item(i).GetTeams(j)).HistoricalPrestige
                Next
                ' A bubble sort in descending order. It makes NumTeams passes, each swapping
                ' adjacent slots when the left one is smaller, which leaves the highest prestige
                ' in slot 1. For example, 40, 90, 60 becomes 90, 60, 40.
                For j = 1 To ModGlobals.ConferenceList.Item(i).NumTeams
                    For K = 1 To ModGlobals.ConferenceList.Item(i).NumTeams - 1
                        If teamCurrent(K) < teamCurrent(K + 1) Then
                            TeamCurrentID = teamCurrent(K)
                            teamCurrent(K) = teamCurrent(K + 1)
                            teamCurrent(K + 1) = TeamCurrentID
                        End If
                    Next
                Next
                '############# set conference prestige #################
                'starts with top 5 teams making up 80% of conf prestige then the rest:
                teamHold = 0
                ' The top five values are summed and divided by 5 even when the conference has
                ' fewer teams, because the cleared slots add zeros.
                For j = 1 To 5
                    teamHold = teamHold + teamCurrent(j)
                Next
                ' With the top five at 90, 80, 70, 60 and 50, the sum is 350. 350/5 = 70, and
                ' 70/100*80 = 56.
                teamHold = Int(teamHold / 5 / 100 * 80)
                ModGlobals.ConferenceList.Item(i).Prestige = teamHold
                teamHold = 0
                ' If three more teams follow at 40, 30 and 20, their sum is 90, their average is
                ' 30, and 20 percent of that gives 6.
                For j = 6 To ModGlobals.ConferenceList.Item(i).NumTeams
                    teamHold = teamHold + teamCurrent(j)
                Next
                ' Averages the teams beyond the top five. With five or fewer the loop is empty,
                ' the divisor is held at 1, the sum is 0, and the result is 0.
                teamHold = Int(teamHold / Math.Max(ModGlobals.ConferenceList.Item(i).NumTeams - 5, 1) / 100 * 20)

                ' The two parts add up to 62 in the example. The 1.1 factor on the next line then
                ' gives Int(68.2) = 68.
                ModGlobals.ConferenceList.Item(i).Prestige = ModGlobals.ConferenceList.Item(i).Prestige + teamHold
                ModGlobals.ConferenceList.Item(i).Prestige = Int(ModGlobals.ConferenceList.Item(i).Prestige * 1.1)
            End If
        Next

        ' Protege links: each coach whose Mentor is above zero is written into the first free
        ' protege slot of that mentor. Mentor is used directly as a position in CoachList.
        Dim teamCoach As clsCoach
        For i = 1 To ModGlobals.CoachList.Count()
            If ModGlobals.CoachList.Item(i).Mentor > 0 Then
                ' Slots 1 to 100 are searched in order, and a value of 0 marks a free slot.
                For j = 1 To 100
                    teamCoach = ModGlobals.CoachList.Item(ModGlobals.CoachList.Item(i).Mentor)
                    If teamCoach.GetProteges(j) = 0 Then
                        teamCoach.SetProteges(ModGlobals.CoachList.Item(i).UniqueCID, j)
                        ' Setting j to 100 ends the search once the first free slot is filled, so
                        ' a coach is recorded only once with their mentor. If all 100 slots are
                        ' taken, the coach is not recorded at all.
                        j = 100
                    End If
                    teamCoach = Nothing
                Next
            End If
        Next

        ' load historical mentoring
        For i = 1 To ModGlobals.TeamList.Count()
            ' Coach slots 2 to 4 of every team get the slot-1 coach's UniqueCID as their Mentor,
            ' replacing any mentor set before. This runs after the protege loop, so these new
            ' links are not added to any protege slots here.
            For j = 2 To 4

                ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(i).GetCoachID(j)).Mentor = ModGlobals.CoachList.Item(ModGlobals.TeamList.Item(i).GetCoachID(1)).UniqueCID

            Next
        Next

        webui.executeJavaScript("updateProgress(70, 'Finalizing League Files')")

        ' Each human coach gets a copy of the user.db template named after the coach's first and
        ' last names, with a .coa extension.
        For i = 1 To ModGlobals.CoachList.Count()
            If ModGlobals.CoachList.Item(i).IsHuman = True Then
                FileCopy(My.Application.Info.DirectoryPath & "/app/data/user.db", My.Application.Info.DirectoryPath & "/app/disk/saves/" & ModGlobals.League.GetSaveName() & "/" & ModGlobals.CoachList.Item(i).GetFirstName() & " " & ModGlobals.CoachList.Item(i).GetLastName() & ".coa")
            End If

        Next

        ' One commissioner file, commish.coa, is copied from commish.db for every league, whether
        ' single-player or multiplayer.
        FileCopy(My.Application.Info.DirectoryPath & "/app/data/commish.db", My.Application.Info.DirectoryPath & "/app/disk/saves/" & ModGlobals.League.GetSaveName() & "/commish.coa")
        webui.executeJavaScript("updateProgress(80, 'Finalizing League Files')")

        Dim comDB As String = My.Application.Info.DirectoryPath & "/app/disk/saves/" & ModGlobals.League.GetSaveName() & "/commish.coa"
        ' g_commishDB stays open on the commissioner file after this method returns. The
        ' commissioner inserts below are written through it.
        ModGlobals.g_commishDB = New SQLite(comDB, True, False)

        ' g_ownerDB maps each human coach's CoachID to an open SQLite handle on that coach's .coa
        ' file. It must be filled before the email loops, which look coaches up by CoachID. Being
        ' a Dictionary, it throws if the same CoachID is added twice.
        ModGlobals.g_ownerDB = New Dictionary(Of Short, SQLite)
        For i = 1 To ModGlobals.CoachList.Count()
            If ModGlobals.CoachList.Item(i).IsHuman = True Then
                Dim coachDB As String = My.Application.Info.DirectoryPath & "/app/disk/saves/" & ModGlobals.League.GetSaveName() & "/" & ModGlobals.CoachList.Item(i).GetFirstName() & " " & ModGlobals.CoachList.Item(i).GetLastName() & ".coa"
                ModGlobals.g_ownerDB.Add(ModGlobals.CoachList.Item(i).CoachID, New SQLite(coachDB, True, False))
            End If

        Next
        Dim gameDB As String = My.Application.Info.DirectoryPath & "/app/disk/saves/" & ModGlobals.League.GetSaveName() & "/career.cbb"
        ' g_gameDB opens the career.cbb that the ATTACH filled earlier. The TeamPrestige rows
        ' written at the end go into this file.
        ModGlobals.g_gameDB = New SQLite(gameDB, True, False)

        webui.executeJavaScript("updateProgress(85, 'Finalizing League Files')")

        ' Multiplayer leagues get a Commish row and two commissioner emails. Both branches then
        ' send each human coach a welcome email, and coaches at Level 1 with a team also get
        ' budget and scheduling emails.
        If ModGlobals.League.IsMPLeague = True Then
            ReportList = New List(Of insertParameterSQLite)
            ' The commissioner password from CV_CommPW is stored in the Commish table of the
            ' commissioner file.
            ReportList.Add(New insertParameterSQLite With {.name = "@Password", .value = ModGlobals.CV_CommPW})
            ModGlobals.g_commishDB.preparedInsert("INSERT INTO Commish (Password) VALUES (@Password)", ReportList, Nothing)
            strText = "Welcome to Draft Day Sports: College Basketball 2024. This email box is only accessible by you, the league commissioner, and will be used to help advance your league along in certain stages. Make sure that your owners are always using the latest file to send in export files." & ControlChars.NewLine & _
                    ControlChars.NewLine & "Here's to a successful league!" & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & "Sam Rowley" & _
                    ControlChars.NewLine & "Developer of DDS: College Basketball 2024"
            ' Commissioner emails carry Day 0, CoachID 0 and TeamID 0, so they are tied to no
            ' coach or team.
            ReportList = New List(Of insertParameterSQLite)
            ReportList.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            ReportList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Welcome To DDS: College Basketball 2024!"})
            ReportList.Add(New insertParameterSQLite With {.name = "@Message", .value = strText})
            ReportList.Add(New insertParameterSQLite With {.name = "@Day", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@Type", .value = "welcome"})
            ' From is bracketed in the column list because FROM is an SQL keyword. Every email
            ' uses the same eleven columns, and each insert needs one parameter for every name in
            ' the VALUES list.
            query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            ModGlobals.g_commishDB.preparedInsert(query, ReportList, Nothing)

            ' The second commissioner email, of type reportsrun, explains how to advance through
            ' the stages.
            strText = "As Commissioner you have the ability to advance through the season by using the icons in the left side menu. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes or stages during the season. If this is a single player league you can advance through all the stages without entering the commissioner's office." & ControlChars.NewLine & ControlChars.NewLine & "To run the budget allocation stage click the advance button in the left side menu."
            ReportList = New List(Of insertParameterSQLite)
            ReportList.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            ReportList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Budget Allocation"})
            ReportList.Add(New insertParameterSQLite With {.name = "@Message", .value = strText})
            ReportList.Add(New insertParameterSQLite With {.name = "@Day", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            ReportList.Add(New insertParameterSQLite With {.name = "@Type", .value = "reportsrun"})
            query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            ModGlobals.g_commishDB.preparedInsert(query, ReportList, Nothing)

            ' Each human coach gets a welcome email in their own owner database, carrying that
            ' coach's CoachID and TeamID.
            For i = 1 To ModGlobals.CoachList.Count()
                If ModGlobals.CoachList.Item(i).IsHuman = True Then
                    strText = "Welcome to Draft Day Sports: College Basketball 2024. Be sure to check your email box often as you will receive news and information about your players and recruits and also may have special situations to deal with which will be handled by you making a selection from the boxes below." & _
                            ControlChars.NewLine & "Good luck to you in your coaching career!" & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & "Sam Rowley" & _
                            ControlChars.NewLine & "Developer of Draft Day Sports: College Basketball 2024"

                    ReportList = New List(Of insertParameterSQLite)
                    ReportList.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Welcome To DDS: College Basketball 2024!"})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Message", .value = strText})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Day", .value = 0})
                    ReportList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(i).CoachID})
                    ReportList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    ReportList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    ReportList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(i).TeamID})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Type", .value = "welcome"})
                    query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    ' The insert goes through the handle stored under this coach's CoachID, which
                    ' was added to g_ownerDB a few steps earlier.
                    ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(i).CoachID).preparedInsert(query, ReportList, Nothing)

                    ' Only coaches with a team and at Level 1 get the budget and scheduling
                    ' emails. Both conditions are always evaluated, because And does not
                    ' short-circuit.
                    If ModGlobals.CoachList.Item(i).TeamID > 0 And ModGlobals.CoachList.Item(i).Level = 1 Then
                        With ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(i).TeamID)
                            'check scholarships
                            RosterCount = 13
                            ' The open-scholarship count starts at 13. It drops by one for each
                            ' listed player who holds a scholarship and has Experience below 4,
                            ' and empty slots (0) are skipped, so 10 such players leave 3 open.
                            ' When NoScholYearsLeft is above zero, the count is forced to 0
                            ' regardless of the roster.
                            For j = 1 To .NumPlayers
                                If .GetCurrentPlayers(j) > 0 Then
                                    If ModGlobals.PlayerList.Item(.GetCurrentPlayers(j)).Scholarship = True Then
                                        If ModGlobals.PlayerList.Item(.GetCurrentPlayers(j)).Experience < 4 Then
                                            RosterCount = RosterCount - 1
                                        End If
                                    End If
                                End If
                            Next
                            If .NoScholYearsLeft > 0 Then
                                RosterCount = 0
                            End If
                        End With
                        ' Format with "0,000" groups thousands and pads to at least four digits,
                        ' so 1250000 shows as 1,250,000 and 750 shows as 0,750. OrigBudget is the
                        ' full figure; CurrentBudget is what the text describes as left after
                        ' assistant salaries.
                        strText = "Coach - the budget has been set this year at $" & Format(ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(i).TeamID).OrigBudget, "0,000") & " and you will have " & RosterCount & " scholarships open for next year." & ControlChars.NewLine _
                            & ControlChars.NewLine & "Assistant coach salaries come off the top leaving you with $" & Format(ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(i).TeamID).CurrentBudget, "0,000") & " that you can spend on any recruiting tools or activities you want. " & _
                            "Today you need to allocate money towards our facilities. You will be shown the amount required to spend to keep up with our level of facilities and you can choose to allocate that amount however you like. If you do not allocate enough money to our facilities they may deteriorate.  With the remaining budget you " & _
                            "can travel to summer camps to scout players and perform your year long recruiting tasks. You can always check on your budget by going to the School Info screen." & _
                            ControlChars.NewLine & "<br><br>" & ControlChars.NewLine & "Athletic Director" & ControlChars.NewLine & ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(i).TeamID).GetSchoolName()

                        ReportList = New List(Of insertParameterSQLite)
                        ReportList.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Basketball Budget For The " & ModGlobals.League.SeasonID & " Season"})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Message", .value = strText})
                        ' Budget and scheduling emails carry Day 14, while welcome emails carry
                        ' Day 0.
                        ReportList.Add(New insertParameterSQLite With {.name = "@Day", .value = 14})
                        ReportList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(i).CoachID})
                        ReportList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(i).TeamID})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Type", .value = "budget"})
                        query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(i).CoachID).preparedInsert(query, ReportList, Nothing)

                        ' The scheduling notice, of type schedule reminder, goes to the same owner
                        ' database as the budget email.
                        strText = "Coach - just wanted to let you know that I'm in the preliminary stages of putting together our non-conference schedule for this season. If you have any input on the type of " & _
                            "schedule you want feel free to talk with me by using the meetings link on the left side of the screen. Just do it before the end of August please. Once the schedule is set you will be able to make some changes to it but this is your chance for the most input." & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & _
                            "Athletic Director" & ControlChars.NewLine & ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(i).TeamID).GetSchoolName()

                        ReportList = New List(Of insertParameterSQLite)
                        ReportList.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Scheduling Notice"})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Message", .value = strText})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Day", .value = 14})
                        ReportList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(i).CoachID})
                        ReportList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(i).TeamID})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Type", .value = "schedule reminder"})
                        query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(i).CoachID).preparedInsert(query, ReportList, Nothing)
                    End If
                End If
            Next
        Else
            ' Single-player branch: no Commish row or commissioner emails are written, although
            ' commish.coa was still copied and opened above. The welcome text here also describes
            ' the options menu and the advance button.
            For i = 1 To ModGlobals.CoachList.Count()
                If ModGlobals.CoachList.Item(i).IsHuman = True Then
                    strText = "Welcome to Draft Day Sports: College Basketball 2024. Be sure to check your email box often as you will receive news and information about your players and recruits and also may have special situations to deal with which will be handled by you making a selection from the boxes below. Be sure to check out the options which can be found in the upper left menu. There you will find options for sim control and AI control of certain areas." & _
                        ControlChars.NewLine & ControlChars.NewLine & "You will notice the advance button in the left menu - when it is active you must use that button to activate the recruiting actions for the week (if applicable) and advance to the next week.  Good luck to you in your coaching career!" & _
                        ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & "Sam Rowley" & ControlChars.NewLine & "Developer of Draft Day Sports: College Basketball 2024"

                    ReportList = New List(Of insertParameterSQLite)
                    ReportList.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Welcome To DDS: College Basketball 2024!"})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Message", .value = strText})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Day", .value = 0})
                    ReportList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(i).CoachID})
                    ReportList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    ReportList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    ReportList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(i).TeamID})
                    ReportList.Add(New insertParameterSQLite With {.name = "@Type", .value = "welcome"})
                    query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(i).CoachID).preparedInsert(query, ReportList, Nothing)


                    ' From here on, the budget and scheduling emails match the multiplayer branch,
                    ' including the scholarship count.
                    If ModGlobals.CoachList.Item(i).TeamID > 0 And ModGlobals.CoachList.Item(i).Level = 1 Then
                        With ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(i).TeamID)
                            'check scholarships
                            RosterCount = 13
                            For j = 1 To .NumPlayers
                                If .GetCurrentPlayers(j) > 0 Then
                                    If ModGlobals.PlayerList.Item(.GetCurrentPlayers(j)).Scholarship = True Then
                                        If ModGlobals.PlayerList.Item(.GetCurrentPlayers(j)).Experience < 4 Then
                                            RosterCount = RosterCount - 1
                                        End If
                                    End If
                                End If
                            Next
                            If .NoScholYearsLeft > 0 Then
                                RosterCount = 0
                            End If
                        End With
                        strText = "Coach - the budget has been set this year at $" & Format(ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(i).TeamID).OrigBudget, "0,000") & " and you will have " & RosterCount & " scholarships open for next year." & ControlChars.NewLine _
                            & ControlChars.NewLine & "Assistant coach salaries come off the top leaving you with $" & Format(ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(i).TeamID).CurrentBudget, "0,000") & " that you can spend on any recruiting tools or activities you want. " & _
                            "Today you need to allocate money towards our facilities. You will be shown the amount required to spend to keep up with our level of facilities and you can choose to allocate that amount however you like. If you do not allocate enough money to our facilities they may deteriorate.  With the remaining budget you " & _
                            "can travel to summer camps to scout players and perform your year long recruiting tasks. You can always check on your budget by going to the School Info screen." & _
                            ControlChars.NewLine & "<br><br>" & ControlChars.NewLine & "Athletic Director" & ControlChars.NewLine & ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(i).TeamID).GetSchoolName()

                        ReportList = New List(Of insertParameterSQLite)
                        ReportList.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Basketball Budget For The " & ModGlobals.League.SeasonID & " Season"})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Message", .value = strText})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Day", .value = 14})
                        ReportList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(i).CoachID})
                        ReportList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(i).TeamID})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Type", .value = "budget"})
                        query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(i).CoachID).preparedInsert(query, ReportList, Nothing)

                        strText = "Coach - just wanted to let you know that I'm in the preliminary stages of putting together our non-conference schedule for this season. If you have any input on the type of " & _
                            "schedule you want feel free to talk with me by using the meetings link on the left side of the screen. Just do it before the end of August please. Once the schedule is set you will be able to make some changes to it but this is your chance for the most input." & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & _
                            "Athletic Director" & ControlChars.NewLine & ModGlobals.TeamList.Item(ModGlobals.CoachList.Item(i).TeamID).GetSchoolName()

                        ReportList = New List(Of insertParameterSQLite)
                        ReportList.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Scheduling Notice"})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Message", .value = strText})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Day", .value = 14})
                        ReportList.Add(New insertParameterSQLite With {.name = "@CoachID", .value = ModGlobals.CoachList.Item(i).CoachID})
                        ReportList.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        ReportList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = ModGlobals.CoachList.Item(i).TeamID})
                        ReportList.Add(New insertParameterSQLite With {.name = "@Type", .value = "schedule reminder"})
                        query = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        ModGlobals.g_ownerDB(ModGlobals.CoachList.Item(i).CoachID).preparedInsert(query, ReportList, Nothing)
                    End If
                End If
            Next
        End If

        webui.executeJavaScript("updateProgress(90, 'Finalizing League Files')")

        '########################doStorage######################
        curFile = ModGlobals.League.GetSaveName()

        ' Writes the in-memory league to the .cbb binary that sits next to the save folder.
        modBinary.StoreBinary(My.Application.Info.DirectoryPath & "/app/disk/saves/" & curFile & ".cbb")

        ' The save name is read into LoadPath before League is set to Nothing, because GetSaveName
        ' cannot be reached once League is gone.
        LoadPath = ModGlobals.League.GetSaveName()
        ' Every shared list is released, so the reload below starts from empty globals and the
        ' league exists only in the file just written.
        ModGlobals.Config = Nothing
        ModGlobals.PlayerList = Nothing
        ModGlobals.CoachList = Nothing
        ModGlobals.TeamList = Nothing
        ModGlobals.ConferenceList = Nothing
        ModGlobals.CurrentStatsList = Nothing
        ModGlobals.TourneyStatsList = Nothing
        ModGlobals.InjuryList = Nothing
        ' Clears the same 1 to 142 range that was filled earlier.
        For i = 1 To 142
            ModGlobals.ScheduleList(i) = Nothing
        Next
        ModGlobals.League = Nothing
        ModGlobals.TeamStatsList = Nothing
        ModGlobals.AwardList = Nothing
        ModGlobals.RecruitList = Nothing
        ModGlobals.TeamGameRecordList = Nothing
        ModGlobals.TeamSeasonRecordList = Nothing
        ModGlobals.TeamCareerRecordList = Nothing
        ModGlobals.ConfGameRecordList = Nothing
        ModGlobals.ConfSeasonRecordList = Nothing
        ModGlobals.ConfCareerRecordList = Nothing
        ModGlobals.LeagueGameRecord = Nothing
        ModGlobals.LeagueSeasonRecord = Nothing
        ModGlobals.LeagueCareerRecord = Nothing
        ModGlobals.PlayList = Nothing
        ModGlobals.SuggestionList = Nothing
        ModGlobals.RecruitReportList = Nothing
        ModGlobals.TransferList = Nothing

        'Clean Structure
        modBinary.CleanStructure()
        ' Reads the league back from the file just written. All later steps therefore run on the
        ' state as loaded from disk.
        modBinary.LoadGameBinary(My.Application.Info.DirectoryPath & "/app/disk/saves/" & LoadPath & ".cbb")

        webui.executeJavaScript("updateProgress(95, 'Finalizing League Files')")
        ' Single-player leagues rate only the human-owned teams, while multiplayer leagues rate
        ' every team. RatePlayers receives the team's TeamID as both of its arguments.
        If ModGlobals.League.IsMPLeague = False Then
            For i = 1 To ModGlobals.League.NumTeams
                If ModGlobals.TeamList.Item(i).HumanOwned = True Then
                    modRatePlayers.RatePlayers(ModGlobals.TeamList.Item(i).TeamID, ModGlobals.TeamList.Item(i).TeamID)
                End If
            Next
        Else
            For i = 1 To ModGlobals.League.NumTeams
                modRatePlayers.RatePlayers(ModGlobals.TeamList.Item(i).TeamID, ModGlobals.TeamList.Item(i).TeamID)
            Next
        End If

        ' Class ranking runs after the player ratings above.
        modProcesses.RankClasses()

        ' One TeamPrestige row per team is added to the career database for the current season. It
        ' holds current plus historical prestige as read back after the blend and reload.
        For i = 1 To ModGlobals.TeamList.Count()
            ReportList = New List(Of insertParameterSQLite)
            ReportList.Add(New insertParameterSQLite With {.name = "@TeamID", .value = ModGlobals.TeamList.Item(i).TeamID})
            ReportList.Add(New insertParameterSQLite With {.name = "@Prestige", .value = ModGlobals.TeamList.Item(i).CurrentPrestige + ModGlobals.TeamList.Item(i).HistoricalPrestige})
            ReportList.Add(New insertParameterSQLite With {.name = "@Season", .value = ModGlobals.League.SeasonID})
            query = "INSERT INTO TeamPrestige (TeamID, Prestige, Season) VALUES (@TeamID, @Prestige, @Season)"
            ModGlobals.g_gameDB.preparedInsert(query, ReportList, Nothing)
        Next
        curFile = ModGlobals.League.GetSaveName()
        ' The binary is stored a second time, so the file keeps the ratings and class rankings
        ' made after the reload.
        modBinary.StoreBinary(My.Application.Info.DirectoryPath & "/app/disk/saves/" & curFile & ".cbb")

        webui.executeJavaScript("updateProgress(100, 'Done')")


        ' prepareFinal is called on the page only after progress has reached 100.
        webui.executeJavaScript("prepareFinal()")


        ' The function declares no return type, so it returns Object, and Nothing is the only
        ' value it ever returns.
        Return Nothing

    End Function


End Class
