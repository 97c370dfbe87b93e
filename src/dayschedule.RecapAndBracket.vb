' Runs the day-schedule page's roster check before a game, the recap after the tournament and the
' bracket markup. CheckForValidRosters tests both teams of one scheduled game and writes its
' outcome into the shared sMessage. loadShowRecap calls GetMOP first, then fills the shared Recap*
' and iRecap* arrays from ScheduleList and TourneyStatsList, and only then opens the recap page,
' which reads those arrays. loadDesignBracket builds bracket HTML for a view number, pushes it
' into the page's #bracket element, and returns the region to highlight, also kept in
' iRegionSelected.
Imports EVVITO.ModGlobals
Imports EVVITO.WSGV5
Imports ElectricUI
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports System.Net.WebSockets
Imports System.Data.SQLite
Imports PackType = QlmLicenseLib.Enumerations.LicensePackType

Partial Public Class dayschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Returns False if either team of game intGameChosen breaks a roster rule. Every check runs,
    ''' so bPass stays False once any fails, but iError holds only the code of the last failing
    ''' check in this order: injuries (7 home, 8 visitor), ineligible starters (5, 6), empty
    ''' depth-chart slots (1 visitor, 3 home), then sub-matrix gaps (2 visitor, 4 home). If the home
    ''' team has an injured starter and the visitor has an empty slot, only code 1 survives.
    ''' </summary>
    Private Function CheckForValidRosters(ByVal intGameChosen As Integer) As Boolean
        Dim thesetup As New CRosterSetup
        Dim x As Integer
        Dim y As Integer
        Dim iError As Integer
        Dim bPass As Boolean
        Dim AdjustedGameDate As Integer

        ' The checks index ScheduleList by League.GameDate minus 196, so a GameDate of 200 reads
        ' ScheduleList(4).
        AdjustedGameDate = League.GameDate - 196
        ' sMessage is shared state, reset to this prefix on every call; at most one reason is
        ' appended later.
        sMessage = "Invalid Roster Settings - "
        iError = 0
        bPass = True

        ' Only the five depth-chart slots are tested here, and a slot holding 0 is skipped; empty
        ' slots are caught by the later full-roster loop.
        For x = 1 To 5
            If TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Home).GetDepthChart(x) > 0 Then
                'Make sure that home team is not using injured players
                With PlayerList(TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Home).GetDepthChart(x))
                    If .InjuryID > 0 Then
                        If InjuryList(.InjuryID).InjuryCode >= 5 Then
                            ' A player fails only when InjuryCode is 5 or more and the ratio is at
                            ' least 0.1; TimeInjured 3 over InjuryLength 20 gives 0.15, so bPass
                            ' turns False.
                            If .TimeInjured / .InjuryLength >= 0.1 Then
                                bPass = False
                                iError = 7
                            End If
                        End If
                    End If
                End With
            End If
        Next x

        ' Same injury test as above for the visiting team, with code 8.
        For x = 1 To 5
            If TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Visitor).GetDepthChart(x) > 0 Then
                'Make sure that visiting team is not using injured players
                With PlayerList(TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Visitor).GetDepthChart(x))
                    If .InjuryID > 0 Then
                        If InjuryList(.InjuryID).InjuryCode >= 5 Then
                            If .TimeInjured / .InjuryLength >= 0.1 Then
                                bPass = False
                                iError = 8
                            End If
                        End If
                    End If
                End With
            End If
        Next x

        ' A starter is ineligible when Redshirt is True or InjuryID is 55 or higher, whatever the
        ' injury timing.
        For x = 1 To 5
            If TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Home).GetDepthChart(x) > 0 Then
                'Make sure that home team is not using ineligible players
                With PlayerList(TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Home).GetDepthChart(x))
                    ' VB's Or evaluates both operands; the result is the same as OrElse because
                    ' neither side has side effects.
                    If .Redshirt = True Or .InjuryID >= 55 Then
                        bPass = False
                        iError = 5
                    End If
                End With
            End If
        Next x

        For x = 1 To 5
            If TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Visitor).GetDepthChart(x) > 0 Then
                'Make sure that visiting team is not using ineligible players
                With PlayerList(TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Visitor).GetDepthChart(x))
                    If .Redshirt = True Or .InjuryID >= 55 Then
                        bPass = False
                        iError = 6
                    End If
                End With
            End If
        Next x

        ' Unlike the starter checks, this walks every slot up to NumPlayers, and any slot holding
        ' 0 fails the roster.
        For x = 1 To TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Visitor).NumPlayers
            If TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Visitor).GetDepthChart(x) = 0 Then
                bPass = False
                iError = 1
            End If
        Next x
        ' Every one of the 5 by 22 sub-matrix cells must be positive; a single zero or negative
        ' cell fails the check.
        For x = 1 To 5
            For y = 1 To 22
                If TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Visitor).GetSubMatrix(x, y) <= 0 Then
                    bPass = False
                    iError = 2
                End If
            Next y
        Next x

        ' Same full depth-chart and sub-matrix checks for the home team, codes 3 and 4.
        For x = 1 To TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Home).NumPlayers
            If TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Home).GetDepthChart(x) = 0 Then
                bPass = False
                iError = 3
            End If
        Next x
        For x = 1 To 5
            For y = 1 To 22
                If TeamList(ScheduleList(AdjustedGameDate).Item(intGameChosen).Home).GetSubMatrix(x, y) <= 0 Then
                    bPass = False
                    iError = 4
                End If
            Next y
        Next x


        ' With GameType 2, no text is added to sMessage; instead a CRosterSetup is initialized for
        ' the team that owns the surviving error code, and the function still returns False.
        If League.GameType = 2 Then
            ' Codes 1, 2, 6 and 8 come from the visitor checks; any other nonzero code (3, 4, 5,
            ' 7) belongs to the home team.
            If iError = 1 Or iError = 2 Or iError = 6 Or iError = 8 Then
                thesetup.Initialize(ScheduleList(intDay4Sim).Item(intGameChosen).Visitor, False)
            ElseIf iError > 0 Then
                thesetup.Initialize(ScheduleList(intDay4Sim).Item(intGameChosen).Home, False)
            End If
        Else
            ' Team names for the message come from ScheduleList(intDay4Sim), not the
            ' AdjustedGameDate row the checks used. Because iError holds a single code, only one
            ' of these lines ever fires.
            If iError = 1 Then sMessage = sMessage & " " & TeamList(ScheduleList(intDay4Sim).Item(intGameChosen).Visitor).GetSchoolName & " is missing a player on their depth chart."
            If iError = 2 Then sMessage = sMessage & " " & TeamList(ScheduleList(intDay4Sim).Item(intGameChosen).Visitor).GetSchoolName & " is missing a player in their sub matrix."

            If iError = 3 Then sMessage = sMessage & " " & TeamList(ScheduleList(intDay4Sim).Item(intGameChosen).Home).GetSchoolName & " is missing a player on their depth chart."
            If iError = 4 Then sMessage = sMessage & " " & TeamList(ScheduleList(intDay4Sim).Item(intGameChosen).Home).GetSchoolName & " is missing a player in their sub matrix."

            If iError = 5 Then sMessage = sMessage & " " & TeamList(ScheduleList(intDay4Sim).Item(intGameChosen).Home).GetSchoolName & " has an ineligible player in their starting lineup."
            If iError = 6 Then sMessage = sMessage & " " & TeamList(ScheduleList(intDay4Sim).Item(intGameChosen).Visitor).GetSchoolName & " has an ineligible player in their starting lineup."

            If iError = 7 Then sMessage = sMessage & " " & TeamList(ScheduleList(intDay4Sim).Item(intGameChosen).Home).GetSchoolName & " has a player that is too injured to play in their starting lineup."
            If iError = 8 Then sMessage = sMessage & " " & TeamList(ScheduleList(intDay4Sim).Item(intGameChosen).Visitor).GetSchoolName & " has a player that is too injured to play in their starting lineup."
        End If

        ' bPass can be False with sMessage still holding only the prefix when GameType is 2.
        Return bPass
    End Function

    ''' <summary>
    ''' Gathers the recap data and opens the recap cutscene page. The page draws on the shared
    ''' arrays, so every array is filled before GoToPage is called.
    ''' </summary>
    Function loadShowRecap(webui As ElectricUI.WebUI, jsonObj As Object)


        Dim z As Integer
        Dim highAst As Integer
        Dim highPts As Integer
        Dim highReb As Integer
        Dim highAstPlayerID As Integer
        Dim highPtsPlayerID As Integer
        Dim highRebPlayerID As Integer
        Dim gt As Integer
        Dim j As Integer


        ' GetMOP runs first and reads game 1 of ScheduleList(142), so that entry must already hold
        ' a final score.
        iRecapMOP = GetMOP()
        z = 0
        highPts = 0
        highAst = 0
        highReb = 0
        highPtsPlayerID = 0
        highAstPlayerID = 0
        highRebPlayerID = 0

        ' Scans ScheduleList entries 124 through 142 and uses only games whose TournamentNumber is
        ' 90; z numbers them from 1 in the order found, so the Recap arrays need room for every
        ' such game.
        For gt = 124 To 142
            For j = 1 To ScheduleList(gt).Count
                With ScheduleList(gt).Item(j)
                    If .TournamentNumber = 90 Then
                        'If game is a championship game then...
                        z = z + 1
                        ' Slot 1 of each pair gets the winner and slot 2 the loser. A tie falls to
                        ' the Else branch, which puts the home team in slot 1.
                        If .VisitorScore > .HomeScore Then
                            RecapTeamLogo1(z) = "disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath
                            ' Each line reads seed, school and score, e.g. a visitor seeded 3
                            ' scoring 71 gives "(3) School - 71".
                            RecapTeam1(z) = "(" & .VisitorSeed & ") " & TeamList.Item(.Visitor).GetSchoolName & " - " & .VisitorScore
                            RecapTeamLogo2(z) = "disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath
                            RecapTeam2(z) = "(" & .HomeSeed & ") " & TeamList.Item(.Home).GetSchoolName & " - " & .HomeScore
                        Else
                            RecapTeamLogo2(z) = "disk://graphics/logos/" & TeamList.Item(.Visitor).GetLogoPath
                            RecapTeam2(z) = "(" & .VisitorSeed & ") " & TeamList.Item(.Visitor).GetSchoolName & " - " & .VisitorScore
                            RecapTeamLogo1(z) = "disk://graphics/logos/" & TeamList.Item(.Home).GetLogoPath
                            RecapTeam1(z) = "(" & .HomeSeed & ") " & TeamList.Item(.Home).GetSchoolName & " - " & .HomeScore
                        End If

                        ' Single-game leaders across all matching games; a strict greater-than
                        ' keeps the first one found on ties, visitor before home and earlier dates
                        ' first. If no value beats 0, the player ID stays 0.
                        If .VisitorHighAssists > highAst Then
                            highAst = .VisitorHighAssists
                            highAstPlayerID = .VisitorHighAssistsPlayer
                        End If
                        If .VisitorHighPoints > highPts Then
                            highPts = .VisitorHighPoints
                            highPtsPlayerID = .VisitorHighPointsPlayer
                        End If
                        If .VisitorHighRebounds > highReb Then
                            highReb = .VisitorHighRebounds
                            highRebPlayerID = .VisitorHighReboundsPlayer
                        End If
                        If .HomeHighAssists > highAst Then
                            highAst = .HomeHighAssists
                            highAstPlayerID = .HomeHighAssistsPlayer
                        End If
                        If .HomeHighPoints > highPts Then
                            highPts = .HomeHighPoints
                            highPtsPlayerID = .HomeHighPointsPlayer
                        End If
                        If .HomeHighRebounds > highReb Then
                            highReb = .HomeHighRebounds
                            highRebPlayerID = .HomeHighReboundsPlayer
                        End If
                    End If
                End With
            Next j
        Next gt


        ' Slots 1 to 3 hold single-game highs for points, assists and rebounds, slot 7 holds the
        ' MOP with a stat of 0, and slots 4 to 6 are filled below.
        iRecapPlayers(1) = highPtsPlayerID
        iRecapPlayers(2) = highAstPlayerID
        iRecapPlayers(3) = highRebPlayerID
        iRecapPlayers(7) = iRecapMOP
        iRecapStats(1) = highPts
        iRecapStats(2) = highAst
        iRecapStats(3) = highReb
        iRecapStats(7) = 0

        ' Counters are cleared so the second pass measures tournament totals rather than
        ' single-game highs.
        highAst = 0
        highAstPlayerID = 0
        highPts = 0
        highPtsPlayerID = 0
        highReb = 0
        highRebPlayerID = 0

        ' Totals come from TourneyStatsList rows with TournamentID 1; ties again keep the earlier
        ' row.
        For j = 1 To TourneyStatsList.Count
            With TourneyStatsList.Item(j)
                If .TournamentID = 1 Then
                    If .Points > highPts Then
                        highPts = .Points
                        highPtsPlayerID = .PlayerID
                    End If
                    If .Assists > highAst Then
                        highAst = .Assists
                        highAstPlayerID = .PlayerID
                    End If
                    ' Rebounds are offensive plus defensive, e.g. 12 ORebs and 30 DRebs give 42.
                    If .ORebs + .DRebs > highReb Then
                        highReb = .ORebs + .DRebs
                        highRebPlayerID = .PlayerID
                    End If
                End If
            End With
        Next j

        iRecapPlayers(4) = highPtsPlayerID
        iRecapPlayers(5) = highAstPlayerID
        iRecapPlayers(6) = highRebPlayerID
        iRecapStats(4) = highPts
        iRecapStats(5) = highAst
        iRecapStats(6) = highReb

        ' Navigation comes last so the page finds the arrays already filled.
        webui.GoToPage("html/cutscenes/cs_recap.html", True)


        ' The function is untyped and hands back Nothing; the caller receives no payload.
        Return Nothing
    End Function

    ''' <summary>
    ''' Picks the top-rated player on the winning team of game 1 in ScheduleList(142) and returns
    ''' that player's ID.
    ''' </summary>
    Private Function GetMOP() As Integer
        Dim myList As clsSortedList
        Dim z As Integer
        Dim y As Integer
        Dim intTempStat As Integer
        Dim thestat As clsStat
        Dim TeamID As Integer

        myList = New clsSortedList
        myList.Clear()
        y = 1

        'Find winning team for last game
        If ScheduleList(142).Item(1).HomeScore > ScheduleList(142).Item(1).VisitorScore Then
            TeamID = ScheduleList(142).Item(1).Home
        Else
            ' A tie also reaches this branch, so the visiting team is treated as the winner.
            TeamID = ScheduleList(142).Item(1).Visitor
        End If

        ' Walks every player on the winning team. The stat row is read at the same index z as the
        ' player, so both lists must stay aligned by position.
        For z = 1 To PlayerList.Count
            If PlayerList.Item(z).TeamID = TeamID Then
                ' A row is skipped only when it has zero games and TournamentID 1; any row with
                ' games, or any other TournamentID, is rated.
                If Not (TourneyStatsList.Item(z).G = 0 And TourneyStatsList.Item(z).TournamentID = 1) Then
                    thestat = TourneyStatsList.Item(z)
                    ' The rating adds points, both rebound kinds, assists, blocks and steals,
                    ' minus half the turnovers. For 20 points, 5 plus 3 rebounds, 4 assists, 1
                    ' block, 2 steals and 3 turnovers: 35 minus 1.5 is 33.5, which VB rounds to
                    ' even, 34.
                    intTempStat = thestat.Points + thestat.ORebs + thestat.DRebs + thestat.Assists + thestat.Blocks + thestat.Steals _
                                    - (thestat.Turnovers / 2)
                    ' Zero or negative ratings are raised to 1.
                    If intTempStat <= 0 Then intTempStat = 1
                    ' Padding to five digits makes text order match numeric order for ratings
                    ' below 100000; "00034" sorts before "00120", where unpadded "34" would sort
                    ' after "120".
                    myList.Add(thestat.PlayerID, Format(intTempStat, "00000"))
                    thestat = Nothing
                    y = y + 1
                End If
            End If

        Next z

        PSDoevents()
        ' After sorting, the entry at position Count is taken and converted to an integer ID. With
        ' no rated player the count is 0 and Item(0) is requested.
        myList.Sort()
        z = myList.Count()
        Return CInt(CStr(myList.Item(z)))

    End Function

    ''' <summary>
    ''' Builds bracket HTML for the view number in jsonObj and writes it into #bracket. Views up to
    ''' 19 and from 90 up get the fixed bracket layout; views 20 to 89 get a conference bracket. The
    ''' result carries the region to highlight.
    ''' </summary>
    Function loadDesignBracket(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim jsonResponse As New Dictionary(Of String, Object)()
        ' If the lookup returns Nothing, CInt yields 0, and view 0 takes the fixed-bracket branch.
        Dim iView As Integer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iView", Nothing))
        Dim sBracket As String
        sBracket = ""

        ' Negative views also land in this branch because of the <= 19 test.
        If iView <= 19 Or iView >= 90 Then
            If iView >= 90 Then
                ' Views of 90 and above add a five-column row of region buttons, btnRegion1 to
                ' btnRegion4 plus btnRegionF, with the first button marked active.
                sBracket = "<div class='ui five column grid'>"
                ' View 90 labels its four region buttons with names from League.GetRegions(1 to
                ' 4).
                If iView = 90 Then
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid active ddscb-blue button' id='btnRegion1'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & League.GetRegions(1) & " Region"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion2'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & League.GetRegions(2) & " Region"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion3'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & League.GetRegions(3) & " Region"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion4'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & League.GetRegions(4) & " Region"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegionF'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & "Finals"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                ElseIf iView = 91 Or iView = 93 Then
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid active ddscb-blue button' id='btnRegion1'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & "East Region"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion2'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & "Midwest Region"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion3'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & "South Region"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion4'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & "West Region"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegionF'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & "Finals"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                Else
                    ' View 92 and anything above 93 show two regions and Finals, then add two
                    ' empty columns so the row still has five.
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid active ddscb-blue button' id='btnRegion1'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & "East Region"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegion2'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & "West Region"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRegionF'>"
                    sBracket = sBracket & "<i class='stream icon'></i>"
                    sBracket = sBracket & "Finals"
                    sBracket = sBracket & "</button>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "</div>"
                    sBracket = sBracket & "<div class='ui column'>"
                    sBracket = sBracket & "</div>"
                End If
                ' Closes the button grid before the bracket container starts.
                sBracket = sBracket & "</div>"
            End If
            ' The left half holds four first-round matchups, two second-round and one third-round,
            ' with ids WestR1_1 to WestR1_4, WestR2_1 and WestR2_2, and WestR3, so each slot can
            ' be addressed by id.
            sBracket = sBracket & "<div class='container'>"
            sBracket = sBracket & "<div class='split split-one'>"
            sBracket = sBracket & "<div class='round round-one current'>"
            sBracket = sBracket & "<div class='round-details' id='Conf2'></div>"
            sBracket = sBracket & "<ul class='matchup' id='WestR1_1'>"
            sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "</ul>"
            sBracket = sBracket & "<ul class='matchup' id='WestR1_2'>"
            sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "</ul>"
            sBracket = sBracket & "<ul class='matchup' id='WestR1_3'>"
            sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "</ul>"
            sBracket = sBracket & "<ul class='matchup' id='WestR1_4'>"
            sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "</ul>"
            sBracket = sBracket & "</div>"
            sBracket = sBracket & "<div class='round round-two current'>"
            sBracket = sBracket & "<div class='round-details'></div>"
            sBracket = sBracket & "<ul class='matchup' id='WestR2_1'>"
            sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "</ul>"
            ' The 83px spacer pushes the second matchup down so it lines up between the games that
            ' feed it.
            sBracket = sBracket & "<div style = 'height:83px' ></div>"
            sBracket = sBracket & "<ul class='matchup' id='WestR2_2'>"
            sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "</ul>"
            sBracket = sBracket & "</div>"
            sBracket = sBracket & "<div class='round round-three current'>"
            sBracket = sBracket & "<div class='round-details'></div>"
            sBracket = sBracket & "<ul class='matchup' id='WestR3'>"
            sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
            sBracket = sBracket & "</ul>"
            sBracket = sBracket & "</div>"
            sBracket = sBracket & "</div>"
            ' Only views 1, 2 and 90 get the Finals matchup and the mirrored right half; every
            ' other view shows just a champion logo after the left half.
            If iView = 1 Or iView = 2 Or iView = 90 Then
                sBracket = sBracket & "<div class='champion current'>"
                sBracket = sBracket & "<div class='final'>"
                If iView = 90 Then
                    ' View 90 uses main.png; views 1 and 2 take their logo from
                    ' League.GetTournLogo.
                    sBracket = sBracket & "<img src='disk://graphics/logos/assn/" & "main" & ".png' style='height:200px; width:200px'>"
                Else
                    sBracket = sBracket & "<img src='disk://graphics/logos/assn/" & League.GetTournLogo(iView) & "' style='height:200px; width:200px'>"
                End If
                sBracket = sBracket & "<div class='round-details'></div>"
                sBracket = sBracket & "<ul class='matchup championship' id='Finals'>"
                sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='vote-count'>&nbsp;</span></li>"
                sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='vote-count'>&nbsp;</span></li>"
                sBracket = sBracket & "</ul>"
                sBracket = sBracket & "</div>"
                sBracket = sBracket & "</div>"
                ' The right half repeats the left in reverse column order (round three, two, one)
                ' with East ids, so both halves meet at the Finals in the middle.
                sBracket = sBracket & "<div class='split split-two'>"
                sBracket = sBracket & "<div class='round round-three current'>"
                sBracket = sBracket & "<div class='round-details'></div>"
                sBracket = sBracket & "<ul class='matchup' id='EastR3'>"
                sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "</ul>"
                sBracket = sBracket & "</div>"
                sBracket = sBracket & "<div class='round round-two current'>"
                sBracket = sBracket & "<div class='round-details'></div>"
                sBracket = sBracket & "<ul class='matchup' id='EastR2_1'>"
                sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "</ul>"
                sBracket = sBracket & "<div style='height:83px'></div>"
                sBracket = sBracket & "<ul class='matchup' id='EastR2_2'>"
                sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "</ul>"
                sBracket = sBracket & "</div>"
                sBracket = sBracket & "<div class='round round-one current'>"
                sBracket = sBracket & "<div class='round-details' id='Conf1'></div>"
                sBracket = sBracket & "<ul class='matchup' id='EastR1_1'>"
                sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "</ul>"
                sBracket = sBracket & "<ul class='matchup' id='EastR1_2'>"
                sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "</ul>"
                sBracket = sBracket & "<ul class='matchup' id='EastR1_3'>"
                sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "</ul>"
                sBracket = sBracket & "<ul class='matchup' id='EastR1_4'>"
                sBracket = sBracket & "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
                sBracket = sBracket & "</ul>"
                sBracket = sBracket & "</div>"
                sBracket = sBracket & "</div>"
            Else
                'Show the champion
                sBracket = sBracket & "<div class='champion current'>"
                sBracket = sBracket & "<div class='final'>"
                ' Views 91 to 93 use the second, third and fourth images; the remaining views, 3
                ' to 19 and 94 upward, ask League.GetTournLogo for the file.
                If iView = 91 Then
                    sBracket = sBracket & "<img src='disk://graphics/logos/assn/" & "second" & ".png' style='height:200px; width:200px'>"
                ElseIf iView = 92 Then
                    sBracket = sBracket & "<img src='disk://graphics/logos/assn/" & "third" & ".png' style='height:200px; width:200px'>"
                ElseIf iView = 93 Then
                    sBracket = sBracket & "<img src='disk://graphics/logos/assn/" & "fourth" & ".png' style='height:200px; width:200px'>"
                Else
                    sBracket = sBracket & "<img src='disk://graphics/logos/assn/" & League.GetTournLogo(iView) & "' style='height:200px; width:200px'>"
                End If
                sBracket = sBracket & "</div>"
                sBracket = sBracket & "</div>"
            End If
            ' Closes the container opened for the fixed bracket, in both the full and the
            ' logo-only layout.
            sBracket = sBracket & "</div>"
        Else
            Dim myType As String
            ' Conference views are offset by 19, so view 25 reads ConferenceList item 6.
            myType = ConferenceList.Item(iView - 19).GetTournType
            ' Variant codes 8c, 11b, 12b and 13b are mapped to 8b, 11a, 12a and 13a, so each
            ' variant shares the bracket markup GetConfBrackets builds for the mapped code.
            If myType = "8c" Then myType = "8b"
            If myType = "11b" Then myType = "11a"
            If myType = "12b" Then myType = "12a"
            If myType = "13b" Then myType = "13a"
            sBracket = "<div class='ui two column grid'>"
            sBracket = sBracket & "<div class='ui column' style='width:140px'>"
            sBracket = sBracket & "<img src='disk://graphics/logos/assn/" & ConferenceList.Item(iView - 19).GetLogoPath & "' style='height:125px; width:125px'>"
            sBracket = sBracket & "</div>"
            sBracket = sBracket & "<div class='ui column' style='width:1000px'>"
            sBracket = sBracket & "<div class='vertical-center'><h2 style='color:#D5D6D7'>" & ConferenceList.Item(iView - 19).GetConfName & " Tournament</h2></div>"
            sBracket = sBracket & "</div>"
            sBracket = sBracket & "</div>"
            ' A header with the conference logo and name sits above the bracket from
            ' GetConfBrackets.
            sBracket = sBracket & GetConfBrackets(myType)
        End If


        ' The whole string replaces the contents of #bracket in one call.
        webui.html("#bracket", sBracket, False)

        ' Region choice applies only to views of 90 and above; every other view reports 0.
        If iView >= 90 Then
            ' Once League.GameDate reaches the threshold for the view (336 for 90, 332 for 91 and
            ' 93, 331 for 92), region 5 is chosen. View 94 or higher never meets a threshold, so
            ' it falls through to the later branches.
            If (iView = 90 And League.GameDate >= 336) Or (iView = 91 And League.GameDate >= 332) Or
                (iView = 92 And League.GameDate >= 331) Or (iView = 93 And League.GameDate >= 332) Then
                iRegionSelected = 5
            ElseIf LastRegionView >= 1 And LastRegionView <= 4 Then
                ' Otherwise the last region viewed is restored, but only if it lies in 1 to 4; any
                ' other value resets the choice to 1.
                iRegionSelected = LastRegionView
            Else
                iRegionSelected = 1
            End If
        Else
            ' The region is stored in the shared iRegionSelected as well as returned.
            iRegionSelected = 0
        End If

        ' The response holds a single key, region.
        jsonResponse.Add("region", iRegionSelected)

        Return jsonResponse
    End Function


End Class
