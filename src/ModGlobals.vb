Option Explicit On

Imports System.Runtime.InteropServices
Imports ElectricUI
Imports ElectricUI.Au.DataAccess

Partial Module ModGlobals

    '*****************************************************************'
    '* Multiplayer variables                                         *'
    '*****************************************************************'

    Public g_MaininForm As EUIAppForm = Nothing

    '*****************************************************************'
    '* Other variables                                               *'
    '*****************************************************************'

    Public g_AppState As New MyState

    Public WithEvents g_webUI As WebUI = Nothing

    Public Sub PSDoevents()
        ' g_webUI must be assigned before this is called.
        g_webUI.messagePumpAll(1)
    End Sub

    ''' <summary>
    ''' Sleeps first and then processes pending Windows Forms messages.
    ''' </summary>
    Public Sub MessagePumpSet(Optional sleep As Integer = 1)
        System.Threading.Thread.Sleep(sleep)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds.
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)>
    Public Sub Sleep(ByVal dwMilliseconds As Integer)
    End Sub

    '*****************************************************************'
    '* File search functions                                         *'
    '*****************************************************************'
    Public Function fileExists(strFullPath As String) As Boolean
        ' Both Nothing and an empty string compare equal to vbNullString, so either returns False
        ' without calling Dir.
        If Not strFullPath <> vbNullString Then
            fileExists = False
        Else
            ' Dir shares one search state across the app, so calling this during a Dir enumeration
            ' ends that enumeration.
            fileExists = Len(Dir(strFullPath, vbNormal)) <> 0
        End If
    End Function

    Public Sub ShowLeagueBanner(iConf As Integer, sHeading As String)
        Dim html = ""
        Dim c1 As String

        ' iConf 0 draws a grey banner with the default logo, and 1000 draws a blue banner with the
        ' league's logo and name. Any other value except -1 is treated as an index into
        ' ConferenceList and must be valid.
        If iConf = 0 Or iConf = 1000 Then
            If iConf = 0 Then
                c1 = "#333333"
            Else
                c1 = "#0f94db"
            End If
            sHeading = UCase(sHeading)
            ' The gradient fades the base color toward half-transparent black. The faded icon div
            ' and the grid's -118px margin stack inside this 114px header.
            html = "<div class='column' style='height:114px; width:1715px; border-radius: 10px 10px 0 0; margin:0px; background-color:" & (c1) & "; background-image: linear-gradient(to right, " & (c1) & ", rgba(0,0,0,0.5));'>"
            html = html & "<div style='overflow:hidden; position:relative; left:920px; top:-15px; width:600px; height:114px'>"
            html = html & "<img style='position:absolute; opacity:0.1; left:0px; top:-350px; width:600px' src=app://html/images/ddscb_icon.png>"
            html = html & "</div>"
            html = html & "<div class='ui two column grid' style='margin-top:-118px'>"


            If iConf = 1000 Then
                html = html & "<div class='column' style='width:120px'><img class='ui image' style='margin-top:-20px; max-height:75px; max-width:75px' src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "'></div>"
                html = html & "<div class='column' style='width:1595px; margin-top:-25px'>"
                html = html & "<font style='color:#ffffff; font-family:Sessions; font-size:80px; letter-spacing: 1px'><b>" & UCase(League.GetLeagueName()) & "</b> " & sHeading & " </font>"
            Else
                html = html & "<div class='column' style='width:120px'><img class='ui image' style='margin-top:-20px; margin-left:15px; max-height:75px; max-width:75px' src='disk://graphics/logos/assn/default.png'></div>"
                html = html & "<div class='column' style='width:1595px; margin-top:-25px'>"
                html = html & "<font style='color:#ffffff; font-family:Sessions; font-size:80px; letter-spacing: 1px'>" & sHeading & " </font>"
            End If

            html = html & "</div>"
            html = html & "</div>"
            html = html & "</div>"
        Else
            If iConf = -1 Then
                c1 = "#FF5F00"
                sHeading = UCase(sHeading)
                html = "<div class='column' style='height:114px; width:1715px; border-radius: 10px 10px 0 0; margin:0px; background-color:" & (c1) & "; background-image: linear-gradient(to right, " & (c1) & ", rgba(0,0,0,0.5));'>"
                html = html & "<div style='overflow:hidden; position:relative; left:920px; top:-15px; width:600px; height:114px'>"
                html = html & "<img style='position:absolute; opacity:0.1; left:0px; top:-250px; width:600px' src='exe://incomingrecruits/nxthoops.png'>"
                html = html & "</div>"
                html = html & "<div class='ui two column grid' style='margin-top:-118px'>"
                html = html & "<div class='column' style='width:120px'><img class='ui image' style='margin-top:-20px; margin-left:15px; max-height:75px; max-width:75px' src='exe://leaguemedia/nxthoops2.png'></div>"
                html = html & "<div class='column' style='width:1595px; margin-top:-25px'>"
                html = html & "<font style='color:#ffffff; font-family:Sessions; font-size:80px; letter-spacing: 1px'><b>" & sHeading & "</b></font>"
                html = html & "</div>"
                html = html & "</div>"
                html = html & "</div>"
            Else
                c1 = "#333333"
                sHeading = UCase(sHeading)
                html = "<div class='column' style='height:114px; width:1715px; border-radius: 10px 10px 0 0; margin:0px; background-color:" & (c1) & "; background-image: linear-gradient(to right, " & (c1) & ", rgba(0,0,0,0.5));'>"
                html = html & "<div style='overflow:hidden; position:relative; left:920px; top:-15px; width:600px; height:114px'>"
                html = html & "<img style='position:absolute; opacity:0.1; left:0px; top:-250px; width:600px' src=disk://graphics/logos/assn/" & (ConferenceList.Item(iConf).GetLogoPath) & ">"
                html = html & "</div>"
                html = html & "<div class='ui two column grid' style='margin-top:-118px'>"
                html = html & "<div class='column' style='width:120px'><img class='ui image' style='margin-top:-20px; margin-left:15px; max-height:75px; max-width:75px' src='disk://graphics/logos/assn/" & (ConferenceList.Item(iConf).GetLogoPath) & "'></div>"
                html = html & "<div class='column' style='width:1595px; margin-top:-25px'>"
                html = html & "<font style='color:#ffffff; font-family:Sessions; font-size:80px; letter-spacing: 1px'><b>" & UCase(ConferenceList.Item(iConf).GetConfName) & "</b> " & sHeading & " </font>"
                html = html & "</div>"
                html = html & "</div>"
                html = html & "</div>"
            End If
        End If

        ' Every branch writes to the same element, so this banner replaces any team banner.
        g_webUI.html("#leaguebanner", html & "")
    End Sub

    Public Sub ShowTeamBanner(iTeam As Integer, sHeading As String)

        ' iTeam must be a valid TeamList index.
        Dim oTeam As clsTeam = TeamList.Item(iTeam)
        Dim html = ""
        ' PrimeColor is an OLE color value. It is converted to an HTML #RRGGBB string for the CSS.
        Dim c1 = ColorTranslator.ToHtml(ColorTranslator.FromOle(oTeam.PrimeColor))

        sHeading = UCase(sHeading)
        html = "<div class='column' style='height:114px; width:1715px; border-radius: 10px 10px 0 0; margin:0px; background-color:" & (c1) & "; background-image: linear-gradient(to right, " & (c1) & ", rgba(0,0,0,0.5));'>"
        html = html & "<div style='overflow:hidden; position:relative; left:920px; top:-15px; width:600px; height:114px'>"
        html = html & "<img style='position:absolute; opacity:0.1; left:0px; top:-250px; width:600px' src=disk://graphics/logos/" & (oTeam.GetLogoPath) & ">"
        html = html & "</div>"
        html = html & "<div class='ui two column grid' style='margin-top:-118px'>"
        html = html & "<div class='column' style='width:120px'><img class='ui image' style='margin-top:-20px; margin-left:15px; max-height:75px; max-width:75px' src='disk://graphics/logos/" & (oTeam.GetLogoPath) & "'></div>"
        html = html & "<div class='column' style='width:1595px; margin-top:-25px'>"
        html = html & "<font style='color:#ffffff; font-family:Sessions; font-size:80px; letter-spacing: 1px'><b>" & UCase(oTeam.GetSchoolName() & " " & oTeam.GetMascotName()) & "</b> " & sHeading & " </font>"
        html = html & "</div>"
        html = html & "</div>"
        html = html & "</div>"
        oTeam = Nothing

        g_webUI.html("#leaguebanner", html & "")
    End Sub

    Public Sub ShowUserBanner(sHeading As String)

        ' The heading is uppercased first, so the comparisons below match any input casing.
        sHeading = UCase(sHeading)
        Dim html = ""
        Dim c1 = "#0f94db"
        Dim c2 = "#1F2125"
        Dim sName As String

        ' KEY DATES shows the game name instead of a coach or the commissioner.
        If sHeading = "KEY DATES" Then
            sName = "DDS:CB24"
        Else
            ' UserLoaded 0 means no coach is loaded, so the banner reads COMMISSIONER.
            If UserLoaded = 0 Then
                sName = "COMMISSIONER"
            Else
                sName = UCase(CoachList.Item(UserLoaded).GetFirstName & " " & CoachList.Item(UserLoaded).GetLastName())
            End If
        End If

        ' The background color is c2, but the gradient starting at c1 covers it.
        html = "<div class='column' style='height:114px; width:1715px; border-radius: 10px 10px 0 0; margin:0px; background-color:" & (c2) & "; background-image: linear-gradient(to right, " & (c1) & ", rgba(0,0,0,0.5));'>"
        html = html & "<div style='overflow:hidden; position:relative; left:920px; top:-15px; width:600px; height:114px'>"
        html = html & "<img style='position:absolute; opacity:0.1; left:0px; top:-350px; width:600px' src=app://html/images/ddscb_icon.png>"
        html = html & "</div>"
        html = html & "<div class='ui two column grid' style='margin-top:-118px'>"

        ' Headings not listed here get no icon column, and the name column moves to the left.
        If sHeading = "INBOX" Then
            html = html & "<div class='column' style='width:120px'><i class='envelope outline huge icon' style='color:white; margin-top:-15px; margin-left:15px'></i></div>"
        ElseIf sHeading = "OFFICE" Then
            html = html & "<div class='column' style='width:120px'><i class='briefcase huge icon' style='color:white; margin-top:-15px; margin-left:15px'></i></div>"
        ElseIf sHeading = "KEY DATES" Then
            html = html & "<div class='column' style='width:120px'><i class='calendar check huge icon' style='color:white; margin-top:-15px; margin-left:15px'></i></div>"
        ElseIf sHeading = "JOB SEARCH" Then
            html = html & "<div class='column' style='width:120px'><i class='money check alternate huge icon' style='color:white; margin-top:-15px; margin-left:15px'></i></div>"
        End If

        html = html & "<div class='column' style='width:1595px; margin-top:-25px'>"
        html = html & "<font style='color:#ffffff; font-family:Sessions; font-size:80px; letter-spacing: 1px'><b>" & sName & "</b> " & sHeading & " </font>"
        html = html & "</div>"
        html = html & "</div>"
        html = html & "</div>"

        ' This banner goes to #userbanner, while the league and team banners go to #leaguebanner.
        g_webUI.html("#userbanner", html & "")

    End Sub

    Public Sub AdvanceDate(iDays As Integer)

        ' These per-advance values are reset on every call, and PraiseMax is drawn anew each time.
        LinkedModalShown = False
        PraiseUsed = 0
        PraiseMax = RandomRange(3, 7)

        Dim i As Integer
        Dim j As Integer
        Dim x As Integer
        Dim z As Integer
        Dim k As Integer
        ' The count is taken once, so players added during the loop are not visited.
        Dim iNumPlayers = PlayerList.Count()

        'Loop through player objects
        For i = 1 To iNumPlayers
            Dim oPlayer As clsPlayer = PlayerList.Item(i)
            'If the player's injured...
            If oPlayer.TimeInjured > 0 Then
                'Determine how many days the injury should decrement
                Dim iTimeChange As Integer = iDays
                ' Players with no team heal exactly iDays. Team players start at iDays and may
                ' gain up to one extra day for each day elapsed, so a 3-day advance can take off
                ' anywhere from 3 to 6 days.
                If oPlayer.TeamID > 0 Then
                    'determine speed of injury heal based on team's wellness facilities and quality
                    Dim iWellnessSpeed As Integer = Int(TeamList.Item(oPlayer.TeamID).Facilities / 12 * 20) + Int((League.NumTeams + 1 - TeamList.Item(oPlayer.TeamID).FacWellnessRank) / League.NumTeams * 80)
                    'run that percentage against each day elapsed
                    For k = 1 To iDays
                        ' InjuryID 56 never earns bonus days and heals at exactly one day per day
                        ' elapsed.
                        If oPlayer.InjuryID <> 56 Then
                            ' Long injuries over 120 days roll against 250 instead of 110, so they
                            ' earn bonus days less often. With a speed of 90, a short injury gains
                            ' an extra day on about 90 of 110 rolls, and a long one on 90 of 250.
                            If oPlayer.TimeInjured > 120 Then x = RandomRange(1, 250) Else x = RandomRange(1, 110)
                            If x <= iWellnessSpeed Then
                                iTimeChange = iTimeChange + 1
                            End If
                        End If
                    Next
                End If
                'decrement the time injured
                oPlayer.TimeInjured = oPlayer.TimeInjured - iTimeChange
                'See if they are no longer injured
                If oPlayer.TimeInjured <= 0 Then
                    ' The decrement can overshoot, so the value is clamped back to zero before the
                    ' injury fields are cleared.
                    oPlayer.TimeInjured = 0
                    oPlayer.InjuryLength = 0
                    oPlayer.DayInjured = 0
                    'If they are out for season, but had no injury days...
                    If oPlayer.InjuryID = 55 And (oPlayer.TeamID > 0) Then
                        'Clear their injury so they can play again if they are retained next year
                        oPlayer.InjuryID = 0
                        'See if they are on the depth chart; if they are, move them to
                        'the bottom - even if they are top of the depth chart, that way
                        'the coach has to replace them.
                        For k = 1 To TeamList.Item(oPlayer.TeamID).NumPlayers
                            ' For each current player, this scans the depth chart and moves anyone
                            ' with InjuryID 55 or higher, or a redshirt, to the last slot. At this
                            ' point oPlayer's own InjuryID has already been set to 0.
                            For j = 1 To TeamList.Item(oPlayer.TeamID).NumPlayers
                                If TeamList.Item(oPlayer.TeamID).GetDepthChart(j) = TeamList.Item(oPlayer.TeamID).GetCurrentPlayers(k) And (PlayerList.Item(TeamList.Item(oPlayer.TeamID).GetCurrentPlayers(k)).InjuryID >= 55 Or PlayerList.Item(TeamList.Item(oPlayer.TeamID).GetCurrentPlayers(k)).Redshirt = True) Then
                                    ' Shifts every slot after j up by one, keeping their order.
                                    ' SetDepthChart takes the player first and the slot second.
                                    For z = j To TeamList.Item(oPlayer.TeamID).NumPlayers - 1
                                        TeamList.Item(oPlayer.TeamID).SetDepthChart(TeamList.Item(oPlayer.TeamID).GetDepthChart(z + 1), z)
                                    Next
                                    TeamList.Item(oPlayer.TeamID).SetDepthChart(TeamList.Item(oPlayer.TeamID).GetCurrentPlayers(k), TeamList.Item(oPlayer.TeamID).NumPlayers)
                                    ' Ends the scan for this player once they have been moved, so
                                    ' each player is moved at most once per pass of k.
                                    j = TeamList.Item(oPlayer.TeamID).NumPlayers
                                End If
                            Next
                        Next
                    Else
                        oPlayer.InjuryID = 0
                    End If
                End If

            End If

            'If the player's attitude is not currently 100%...
            If (oPlayer.AttitudeC < 100 Or oPlayer.AttitudeT < 100) And oPlayer.TeamID > 0 Then
                'Then see if a theoretical day decrement is between 1 and the team's wellness facilities' stat (which have been scaled)...
                'If so add 1 to both attitudes if either aren't 100%

                Dim iWellnessSpeed As Integer = Int(TeamList.Item(oPlayer.TeamID).Facilities / 12 * 20) + Int((League.NumTeams + 1 - TeamList.Item(oPlayer.TeamID).FacWellnessRank) / League.NumTeams * 80)
                ' The same wellness speed is cut to a tenth and used as a percent chance. A speed
                ' of 90 gives 9, a 9 in 100 chance. This roll happens once per AdvanceDate call,
                ' however many days iDays covers, and a hit raises each attitude under 100 by one.
                iWellnessSpeed = Int(iWellnessSpeed / 10)
                x = RandomRange(1, 100)
                If x <= iWellnessSpeed Then
                    If oPlayer.AttitudeC < 100 Then
                        oPlayer.AttitudeC = oPlayer.AttitudeC + 1
                    End If
                    If oPlayer.AttitudeT < 100 Then
                        oPlayer.AttitudeT = oPlayer.AttitudeT + 1
                    End If
                End If
            End If

            oPlayer = Nothing
        Next

        ' The roll happens every time, but it triggers an audit only when illegal recruiting is
        ' allowed, with a 25 in 100 chance.
        x = RandomRange(1, 100)
        If x <= 25 And League.AllowIllegalRec = True Then
            AuditTeam()
        End If
        ' SuggestionList is not created with New, so it must be assigned before AdvanceDate runs.
        Dim iNumSuggestions = SuggestionList.Count()
        For i = 1 To iNumSuggestions
            SuggestionList.Item(i).TimeExpired = SuggestionList.Item(i).TimeExpired + iDays
            ' UpdateSuggestion runs once, on the advance that takes TimeExpired up to or past
            ' Length.
            If SuggestionList.Item(i).TimeExpired >= SuggestionList.Item(i).Length And SuggestionList.Item(i).TimeExpired - iDays < SuggestionList.Item(i).Length Then UpdateSuggestion(i)
        Next

        League.GameDate = League.GameDate + iDays

        'We have reached the end of a year.  Reset
        If League.GameDate > 365 Then
            ' The date resets to 1 and does not carry leftover days. For example, 360 plus 10
            ' gives 1, not 5.
            League.GameDate = 1
        End If

        'check to see if date requires a save; if so AND auto-save is enabled, save
        If League.GameDate = 64 Or League.GameDate = 99 Or League.GameDate = 127 Or League.GameDate = 155 Or League.GameDate = 190 Or League.GameDate = 215 _
                Or League.GameDate = 246 Or League.GameDate = 277 Or League.GameDate = 305 Or League.GameDate = 336 Then
            ' Dates 64, 99 and 155 pass the test above but are excluded here. Auto-save therefore
            ' only happens on 127, 190, 215, 246, 277, 305 and 336, and only when the advance
            ' lands exactly on one of them.
            If Not (League.GameDate = 64 Or League.GameDate = 99 Or League.GameDate = 155) Then
                ' No auto-save happens during a transfer skip or a summer skip, even if auto-save
                ' is turned on.
                If League.AutoSave = True And TransferSkip = False And SummerSkip = False Then
                    autoSave()
                End If
            End If
        End If
        ' The league is marked unsaved after every advance, whether or not autoSave ran.
        IsSaved = False

    End Sub


    Public Sub LoadLimits()
        Dim filename As String
        ' The counters are reset so that calling LoadLimits again does not add to earlier totals.
        BlackEnd = 0
        WhiteEnd = 0
        AsianEnd = 0
        CoachEnd = 0
        ClothesEnd = 0


        Dim count As Integer

        filename = Dir(My.Application.Info.DirectoryPath & "\app\disk\graphics\players\fac\*.png")
        Do Until filename = ""
            ' The file name without ".png" is converted implicitly to an Integer. A name that is
            ' not numeric throws an exception here.
            count = filename.Substring(0, filename.Length - 4)

            ' Face IDs are grouped by range: under 1000, 1000 to 1999, and 2000 and up. The
            ' counters hold how many files are in each range, not the highest ID. For example,
            ' files 1 to 5 and 1001 to 1003 give 5 and 3.
            If count < 1000 Then
                BlackEnd = BlackEnd + 1
            ElseIf count < 2000 Then
                WhiteEnd = WhiteEnd + 1
            Else
                AsianEnd = AsianEnd + 1
            End If

            ' Dir() with no argument continues the last pattern. Any other Dir call between these
            ' steps, including fileExists, would restart the search.
            filename = Dir()
        Loop

        filename = Dir(My.Application.Info.DirectoryPath & "\app\disk\graphics\coaches\fac\*.png")
        Do Until filename = ""
            CoachEnd = CoachEnd + 1
            filename = Dir()
        Loop

        filename = Dir(My.Application.Info.DirectoryPath & "\app\disk\graphics\coaches\clothes\*.png")
        Do Until filename = ""
            ClothesEnd = ClothesEnd + 1
            filename = Dir()
        Loop

    End Sub

    Public Function RandomRange(low As Integer, high As Integer) As Integer
        ' A reversed range is collapsed to low..low instead of being passed on as given.
        If high < low Then high = low
        ' Only g_rand is used here. RandomClass is a separate generator.
        Dim rnd = g_rand.randomRange(low, high)
        Return rnd
    End Function


    '*****************************************************************'
    '* Game variables                                                *'
    '*****************************************************************'
    Public g_gameDB As SQLite = Nothing
    Public g_commishDB As SQLite = Nothing
    Public g_miscDB As SQLite = Nothing
    Public g_defaultDB As SQLite = Nothing
    Public g_playercreationDB As SQLite = Nothing
    ''' <summary>
    ''' Keyed by Short, so the keys must fit in a 16-bit range.
    ''' </summary>
    Public g_ownerDB As New Dictionary(Of Short, SQLite)

    Public g_IsDemo As Boolean
    Public g_iSound As Integer
    Public g_iProgress As Integer
    Public g_iStartSim As Integer
    Public g_UseDashboardName As Boolean
    Public g_rand As New MiscUtils.RandomGen

    Public SteamUnload As Boolean
    Public IsSaved As Boolean
    Public InProcessSaving As Boolean
    Public ExitCode As String
    Public MPCommishLogin As Boolean
    Public DaysToSim As Integer
    Public GamePlayedID As String
    Public GamePosition As Integer
    Public PlayType As String

    Public iProgress As Integer 'Loop progress meter
    Public iIncrements As Integer 'Uses to modify loop progress meter
    Public iProgress2 As Integer 'Loop progress meter for second loop
    Public iIncrements2 As Integer 'Uses to modify loop progress meter for second loop

    ''' <summary>
    ''' VB array bounds are upper indexes, so this holds slots 0 to 1800.
    ''' </summary>
    Public CardOrder(1800) As Integer
    Public CardLocation As Integer
    Public UseCardOrder As Boolean

    Public ConferenceLoaded As Integer 'simulation engine variable
    Public bSimAll As Boolean 'flag for whether or not to simulate all games, not just scheduled games
    Public StopForSelectionShow As Boolean 'flag to hold up sim engine for selection show
    Public SawRecruitMessage As Boolean 'has user seen the link to game video message popup
    Public LastRecView As Integer 'last recruit the user viewed in the recruits section
    Public LastSchedView As Integer 'last schedule (inbox or league inbox) the user looked at
    Public LastRegionView As Integer 'last region the user looked at in the inbox
    Public JustImported As Boolean 'flag used for new season v strenght of schedule when importing files
    Public EmailSelected As Integer
    Public b_MessageChoice As Boolean
    Public UserLoaded As Integer
    Public LastUser As Integer 'This holds the last coach that you simed to in a game
    Public CallLoaded As Integer
    Public SkipStage As Boolean 'Used to address a processing issue when missing stage processing
    Public EmailSoundPlay As Boolean 'Used to signal to play the sound of an email arriving...only once though
    Public ScoutAreaChosen As Integer
    Public TeamsLoaded(18) As Integer
    Public TempAIControl As Boolean
    Public SummerSkip As Boolean
    Public TransferSkip As Boolean
    Public EmptyBackStack As Boolean
    Public CanUsePriorSimDay As Boolean  'This is used to see if the games you played on immediately prior simming day is the one just simmed
    Public PraiseUsed As Integer
    Public PraiseMax As Integer
    Public BackToMags As Boolean

    Public Config As New clsConfig

    Public AwardList As New clsAwardList
    Public CoachList As New clsCoachList
    Public ConferenceList As New clsConferenceList
    Public InjuryList As New clsinjuryList
    Public League As New clsLeague
    Public PlayerList As New clsPlayerList
    ''' <summary>
    ''' Slots 0 to 142 stay Nothing until each one is assigned.
    ''' </summary>
    Public ScheduleList(142) As clsScheduleList
    Public CurrentStatsList As New clsStatsList
    Public TourneyStatsList As New clsStatsList
    Public DummyStatsList As New clsStatsList
    Public DummyTeamList As New clsTeamList
    Public TeamList As New clsTeamList
    Public TeamStatsList As New clsTeamStatsList
    Public TeamGameRecordList As New clsTeamRecordList
    Public TeamSeasonRecordList As New clsTeamRecordList
    Public TeamCareerRecordList As New clsTeamRecordList
    Public ConfGameRecordList As New clsTeamRecordList
    Public ConfSeasonRecordList As New clsTeamRecordList
    Public ConfCareerRecordList As New clsTeamRecordList
    Public LeagueGameRecord As New clsTeamRecord
    Public LeagueSeasonRecord As New clsTeamRecord
    Public LeagueCareerRecord As New clsTeamRecord
    Public RecruitReportList As New clsRecruitReportList
    Public TransferList As New clsTransferList
    Public RecruitList As New clsRecruitList
    Public PlayList As clsPlayList
    Public SuggestionList As clsSuggestionList
    Public ShortList As New clsRecruitList

    'Color limits
    Public WhiteEnd As Integer
    Public BlackEnd As Integer
    Public AsianEnd As Integer
    Public CoachEnd As Integer
    Public ClothesEnd As Integer

    'Temp variables for holding tournament information
    Public TournamentTemp As Boolean
    Public TournamentNumberTemp As Integer
    Public TournamentRegionTemp As Integer
    Public HomeTeamTemp As Integer
    Public HomeControlTemp As Integer
    Public HomeJerseyTemp As Integer
    Public AwayTeamTemp As Integer
    Public AwayControlTemp As Integer
    Public AwayJerseyTemp As Integer
    Public SimGame As New CSimEngine   'Game Engine (Simulates games)
    Public SimProceed As Boolean
    Public bKillSim As Boolean
    Public intCurrentDay As Integer
    Public bInjuryStop As Boolean
    Public bEmailStop As Boolean
    Public intDay4Sim As Integer
    Public HomeBonus As Integer
    Public AwayBonus As Integer
    Public QuizQuestion As Integer
    Public QuizRight As Integer
    Public QuestionUsed(50) As Boolean
    Public AsstCoachSide As Integer
    Public AsstCoachTeam As Integer
    Public AsstCoachOpp As Integer
    Public iLoadedQ As Integer
    Public iCorrectAnswer As Integer
    Public TMFile As String
    ' Team Mascot Variables
    Public iTMHome As Integer    'Temporary relocation variable used in recording all games function
    Public iTMAway As Integer    'Temporary relocation variable used in recording all games function
    Public iTMRegion As Integer   'Temporary relocation variable used in recording all games function
    Public iTMGameNumber As Integer ' Temporary relocation variable used in recording all games function
    Public iTMTeamsUsed As Integer 'Temporary relocation variable used in recording all games function
    Public RecapTeamLogo1(63) As String
    Public RecapTeamLogo2(63) As String
    Public RecapTeam1(63) As String
    Public RecapTeam2(63) As String
    Public iRecapPlayers(7) As Integer
    Public iRecapStats(7) As Integer
    Public iRecapMOP As Integer
    Public RecapChamp As String 'We don't actually get a :Champ because tournaments ends with :Final in game data

    'Championship alert box - simulations layer flags for direct posting of title winner board -1=officer, 1= player
    Public BoardChoice As Integer

    'recruiting arrays
    Public TaskPlayer(15) As Integer
    Public TaskID(15) As Integer
    Public RRCreds(363) As Integer
    Public RRTeam(363) As Integer
    Public RRRecruits(363) As Integer
    Public RRStars(363, 6) As Integer
    Public RRLastDate As Integer


    'Game Play varible
    Public GamePlayType As Integer
    Public AutoSub As Boolean
    Public GameSounds As Boolean
    Public PauseAtStops As Boolean
    Public ShowHalf As Boolean
    Public ExhibGame As Boolean
    Public sGameOver As String
    Public GameSimSpeed As Integer
    Public GamePaused As Boolean
    Public ShowingPopup As Boolean
    Public FastForward As Boolean
    Public bArePlayingGame As Boolean

    'Form managment variables
    '*****************************************************************'
    Public sActiveForm As String
    Public sLastForm As String
    Public FormsAreClosing As Boolean
    Public ExitState As Boolean
    Public ExitLoop As Integer
    Public ExitSkip As Boolean
    Public LinkedModalShown As Boolean

    Public MenuBottomTop As Integer

    Public CV_Mode As Integer  'Determines if league is online=true (1) or local only
    Public CV_CommPW As String 'Holds the commisisoner password if league is for online play
    Public CV_RosterSource As String
    Public CV_CustomFile As Boolean ' Flag for whether you need to use a custom name file or not
    Public CV_Academics As Integer ' Flag for how to run academics in game "0=all off, 1= recruit only, 2=in game with recruiting uninterupted, 3=in game and recruiting
    Public CV_CoachPoints As Integer ' Flag for how to run coaching awards off or on...Coach of the Year and coach of the decade

    Public dbFirstNames(4000) As String
    Public dbFirstNamesFreq(4000) As Integer
    Public dbLastNames(4000) As String
    Public dbLastNamesFreq(4000) As Integer
    Public dbTotalFNFreq As Long
    Public dbTotalLNFreq As Long

    Public dbHighSchools(14000) As String
    Public dbHometown(14000) As String
    Public dbState(14000) As String
    Public dbRegion(14000) As Integer
    Public dbSplitSchools(50, 1000) As String
    Public dbSplitTowns(50, 1000) As String
    Public dbSplitCounts(50) As Integer
    Public dbFirstNameCount As Integer
    Public dbLastNameCount As Integer
    Public dbHighSchoolCount As Integer

    Public g_SelectedPID As Integer
    Public g_SelectedCID As Integer
    Public g_SelectedRCID As Integer
    Public g_SelectedRPID As Integer
    Public g_SelectedTID As Integer
    Public g_SelectedBox As String
    Public g_SelectedScoutReport As Integer

    Public g_HomeScore As Integer
    Public g_AwayScore As Integer
    Public g_TopPlayers(6) As Integer
    Public g_TopLines(6) As String

    Public gameLoc1 As Integer
    Public gameLoc2 As Integer
    Public BoxCameFrom As String

    Public PowerBarTimer As Boolean
    Public TickerLocation As Integer
    Public RandomClass As New Random() 'Random Number generator

End Module
