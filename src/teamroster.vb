' Serves the team roster page: it fills a summary card and a scholarship grid, builds two player
' tables (ratings and bio), and carries out cut, redshirt and scholarship-offer actions on the
' loaded team. The page calls returnItems to get the colour and coach flag, which also renders the
' summary card and grid. The table loaders rebuild the intPIDs slots and CardOrder from the team's
' current players. loadSetButtons stores the selected player in CurrentID and intPlayerToCut, so
' it must run before the cut, redshirt or offer calls, which read those fields. Each accepted
' change mutates TeamList/PlayerList and then reloads teamroster.html.
Imports System.Text
Imports ElectricUI

Public Class teamroster : Inherits BasePageHandler : Implements ICustomPageBackground
    ''' <summary>
    ''' HTML colour string for the card background. returnItems fills it lazily the first time it is
    ''' empty; after that, later calls on the same handler reuse it.
    ''' </summary>
    Private sColor As String
    ''' <summary>
    ''' Set in OnLoadEnd and passed to the page by returnItems. It is True when no user is loaded or
    ''' when the loaded user is the team's first coach ID.
    ''' </summary>
    Private bAllowCoach As Boolean
    ''' <summary>
    ''' Player IDs of the team in roster order. Only slots 1 to 15 are used, and 0 marks an empty
    ''' slot; both table loaders reset and refill it.
    ''' </summary>
    Private intPIDs(15) As Integer
    ''' <summary>
    ''' Position of the player in the matching intPIDs slot. The value 100 is written into slots
    ''' that have no player.
    ''' </summary>
    Private intPos(15) As Integer
    ''' <summary>
    ''' Player count taken from the team when a table is built. It bounds the row loop, so slots
    ''' past it are never rendered.
    ''' </summary>
    Private iTotalPlayers As Integer
    Private sTransaction As String
    ''' <summary>
    ''' ID of the player last selected on the page, read from the "iPlayer" value in loadSetButtons.
    ''' The cut dialog, the redshirt request and loadOfferScholarship all act on it.
    ''' </summary>
    Private CurrentID As Integer
    ''' <summary>
    ''' Player waiting to be cut. It is cleared in OnLoadEnd, set from CurrentID in loadSetButtons
    ''' and loadCutPlayer, and consumed by loadAcceptCutPlayer.
    ''' </summary>
    Private intPlayerToCut As Integer
    ''' <summary>
    ''' Player waiting to be redshirted. loadRedshirt copies it from CurrentID and
    ''' loadAcceptRedshirtPlayer acts on it.
    ''' </summary>
    Private intPlayerToRedshirt As Integer


    ''' <summary>
    ''' Records the previous form before marking this one active. It also turns on card ordering,
    ''' which the table loaders then fill through CardOrder.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "Roster"
        UseCardOrder = True
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
    End Sub

    ''' <summary>
    ''' Puts the league name in the centre of the title bar, with the logo only when the logo file
    ''' exists, and today's date on the right. It then decides whether the current user may coach
    ''' this team.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim leaguename As String = League.GetLeagueName
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & leaguename)
        Else
            webui.setCenterWindowRegion(leaguename)
        End If

        Dim strTodayDate As String = GetToday()
        webui.setRightWindowRegion(strTodayDate)

        ' Clears any pending cut left over from before the page loaded.
        intPlayerToCut = 0

        ' With no user loaded, coaching is allowed and the coach-ID check is skipped.
        If UserLoaded = 0 Then
            bAllowCoach = True
            Exit Sub
        End If

        If TeamList.Item(League.TeamLoaded).GetCoachID(1) = UserLoaded Then
            bAllowCoach = True
        Else
            bAllowCoach = False
        End If
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
    End Sub

    ''' <summary>
    ''' Renders two blocks into the page through g_webUI. #rosterlimits gets the count of players
    ''' out of 15 roster spots and the redshirt count. #rostershowing gets a grid of scholarship
    ''' players counted by position (columns PG to C, indices 1 to 5) and class (rows FR to SR,
    ''' indices 1 to 4). It reads sColor, so returnItems sets the colour before calling it.
    ''' </summary>
    Private Sub ShowRosterOptions()
        Dim sHTML As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim iNumLimits(5, 4) As Integer
        Dim sTemp As String
        Dim iPosition As Integer
        Dim iExperience As Integer
        Dim iPID As Integer
        Dim iPIDToUse As Integer
        Dim sTypeCode As String
        Dim sPosition As String

        sHTML = "<div class='ui column' style='width:200px; height:175px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sColor, 0.15) & "'>"
        sHTML = sHTML & "<div class='ui one column grid'>"
        sHTML = sHTML & "<div class='ui column'>"

        sHTML = sHTML & "<h5 class='ui header' style='color:#F2F2F4; margin-top:-5px; margin-left:10px'>"
        sHTML = sHTML & "<i class='users icon'></i>"
        sHTML = sHTML & "<div class='content'>"
        sHTML = sHTML & "ROSTER"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</h5>"
        sHTML = sHTML & "</div>"

        sHTML = sHTML & "<div class='ui column' style='margin-top:-10px; margin-left:45px'>"
        sHTML = sHTML & "<div class='ui mini statistic'><div class='value' style='color:white'>" & TeamList.Item(League.TeamLoaded).NumPlayers & "/" & 15 & "</div><div class='label' style='color:white'>ROSTER SPOTS</div><div class='label' style='color:#CCCCCC'>12 REQUIRED</div></div>"
        sHTML = sHTML & "</div>"

        sHTML = sHTML & "<div class='ui column' style='margin-top:-20px; margin-left:38px'>"
        sHTML = sHTML & "<div class='ui mini statistic' style='font-size:9pt'><div class='value' style='color:white'>" & TeamList.Item(League.TeamLoaded).NumRedshirt & "</div><div class='label' style='color:white'>REDSHIRTED PLAYERS</div></div>"
        sHTML = sHTML & "</div>"

        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</div>"

        g_webUI.html("#rosterlimits", sHTML, False)

        For j = 1 To 5
            For k = 1 To 4
                iNumLimits(j, k) = 0
            Next
        Next

        ' Only scholarship players are counted; walk-ons never appear in the grid.
        For i = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
            If TeamList.Item(League.TeamLoaded).GetCurrentPlayers(i) > 0 Then
                With PlayerList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(i))
                    If .Scholarship = True Then
                        ' Any Experience above 3 falls into the SR row. For example, a scholarship
                        ' player with Position 2 and Experience 5 adds one to iNumLimits(2, 4),
                        ' which shows in the SG column of the SR row.
                        If .Experience <= 3 Then
                            iNumLimits(.Position, .Experience) = iNumLimits(.Position, .Experience) + 1
                        Else
                            iNumLimits(.Position, 4) = iNumLimits(.Position, 4) + 1
                        End If
                    End If
                End With
            End If
        Next
        ' Six columns: the first row is an empty corner cell followed by the five position labels.
        ' Each later row starts with its class label, so the cells wrap into a 5-by-4 table.
        sHTML = "<div class='ui six column grid' style='margin-top:-20px'>"

        sHTML = sHTML & "<div class='ui column'>"
        sHTML = sHTML & "</div>"

        sHTML = sHTML & "<div class='ui column'>"
        sHTML = sHTML & "<div class='ui grey mini label' style='width:25px'>PG</div>"
        sHTML = sHTML & "</div>"

        sHTML = sHTML & "<div class='ui column'>"
        sHTML = sHTML & "<div class='ui grey mini label' style='width:25px'>SG</div>"
        sHTML = sHTML & "</div>"

        sHTML = sHTML & "<div class='ui column'>"
        sHTML = sHTML & "<div class='ui grey mini label' style='width:25px'>SF</div>"
        sHTML = sHTML & "</div>"

        sHTML = sHTML & "<div class='ui column'>"
        sHTML = sHTML & "<div class='ui grey mini label' style='width:25px'>PF</div>"
        sHTML = sHTML & "</div>"

        sHTML = sHTML & "<div class='ui column'>"
        sHTML = sHTML & "<div class='ui grey mini label' style='width:25px'><center>C</center></div>"
        sHTML = sHTML & "</div>"

        For k = 1 To 4
            If k = 1 Then
                sPosition = "FR"
            ElseIf k = 2 Then
                sPosition = "SO"
            ElseIf k = 3 Then
                sPosition = "JR"
            Else
                sPosition = "SR"
            End If
            sHTML = sHTML & "<div class='ui column' style='margin-top:-25px'>"
            sHTML = sHTML & "<div class='ui grey mini label' style='width:25px'>" & sPosition & "</div>"
            sHTML = sHTML & "</div>"
            ' A non-zero count gets the colour of its position column; a zero shows a black "-".
            For j = 1 To 5
                sHTML = sHTML & "<div class='ui column' style='margin-top:-25px'>"
                If iNumLimits(j, k) > 0 Then
                    If j = 1 Then
                        sHTML = sHTML & "<div class='ui red mini label' style='width:25px'><center>" & iNumLimits(j, k) & "</center></div>"
                    ElseIf j = 2 Then
                        sHTML = sHTML & "<div class='ui orange mini label' style='width:25px'><center>" & iNumLimits(j, k) & "</center></div>"
                    ElseIf j = 3 Then
                        sHTML = sHTML & "<div class='ui green mini label' style='width:25px'><center>" & iNumLimits(j, k) & "</center></div>"
                    ElseIf j = 4 Then
                        sHTML = sHTML & "<div class='ui blue mini label' style='width:25px'><center>" & iNumLimits(j, k) & "</center></div>"
                    Else
                        sHTML = sHTML & "<div class='ui purple mini label' style='width:25px'><center>" & iNumLimits(j, k) & "</center></div>"
                    End If
                Else
                    sHTML = sHTML & "<div class='ui black mini label' style='width:25px'><center>-</center></div>"
                End If
                sHTML = sHTML & "</div>"
            Next
        Next

        sHTML = sHTML & "</div>"

        g_webUI.html("#rostershowing", sHTML, False)
    End Sub

    Public Overrides Function GetBackgroundURL() As String
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Entry point the page calls for its initial data. It resolves the team colour, renders the
    ''' roster summary and grid as a side effect, and returns the coach flag and colour in a
    ''' dictionary.
    ''' </summary>
    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim params As New Dictionary(Of String, Object)
        ' An empty string, a single space or Nothing all count as unset. The team's PrimeColor is
        ' stored as an OLE colour and converted to HTML form; with no team loaded the colour is
        ' black.
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            If League.TeamLoaded > 0 Then
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If
        ShowRosterOptions()
        params.Add("allowcoach", bAllowCoach)
        params.Add("color", sColor)
        Return params
    End Function

    ''' <summary>
    ''' Builds the head and body of the ratings table as one HTML string. Each row holds the player
    ''' ID, number, position, decorated name, the rating columns, and star codes for overall and
    ''' potential.
    ''' </summary>
    Public Function loadShowRatings(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim strHTML As New StringBuilder()
        Dim i As Integer
        Dim strName As String
        Dim strDisplayRating As String
        Dim strPotential As String
        Dim iScore As Integer
        Dim iPotScore As Integer
        Dim strStarCode As String
        Dim strPotCode As String

        ' CardOrder is cleared first and then refilled row by row below, so it follows this
        ' table's row order.
        ClearCardOrder()

        ' Reset all slots so that nothing from an earlier, larger roster remains past the current
        ' count.
        For i = 1 To 15
            intPIDs(i) = 0
            intPos(i) = 100
        Next i

        iTotalPlayers = TeamList.Item(League.TeamLoaded).NumPlayers

        For i = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
            intPIDs(i) = TeamList.Item(League.TeamLoaded).GetCurrentPlayers(i)
            intPos(i) = PlayerList.Item(intPIDs(i)).Position
        Next

        strHTML.Append("<thead><tr><th>pid</th><th>#</th><th>POS</th><th>PLAYER</th><th>FGI</th><th>FGJ</th><th>FG3</th><th>FT</th><th>SCR</th><th>PAS</th><th>HDL</th><th>ORB</th><th>DRB</th><th>DEF</th><th>BLK</th><th>STL</th><th>DFL</th><th>DI</th><th>IQ</th><th>ATH</th><th>OVERALL</th><th>POTENTIAL</th></tr></thead>")
        strHTML.Append("<tbody>")

        For i = 1 To iTotalPlayers
            If intPIDs(i) > 0 Then
                With PlayerList.Item(intPIDs(i))
                    ' Slot i in CardOrder gets this row's player, matching the row order.
                    CardOrder(i) = .PlayerID
                    strName = .GetFirstName & " " & .GetLastName
                    ' A player redshirting this season gets a red shirt icon. One who used a
                    ' redshirt earlier gets "(R)" after the class. A player without a scholarship
                    ' also gets a walking icon.
                    If .RedshirtUsed Then
                        If .Redshirt Then
                            strName = strName & " [" & ConvertToYear(.Experience) & "] <i class='tshirt red icon'></i>"
                        Else
                            strName = strName & " [" & ConvertToYear(.Experience) & "  - (R)]"
                        End If
                    Else
                        strName = strName & " [" & ConvertToYear(.Experience) & "]"
                    End If
                    If .Scholarship = False Then
                        strName = strName & "<i class='walking icon'></i>"
                    End If
                    ' Injury IDs from 1 to 54 look up the injury type; higher IDs use a different
                    ' icon. The percentage in the tooltip reduces to Int(EffEndurance / 2) +
                    ' Int(EffScoring / 2). For example, EffEndurance 85 and EffScoring 60 give 42
                    ' + 30 = 72%.
                    If .InjuryID > 0 Then
                        If .InjuryID < 55 Then
                            If InjuryList.Item(.InjuryID).InjuryCode <= 4 Then
                                strName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (" & (Int(100 * (InjuryList.Item(.InjuryID).EffEndurance / 100) / 2) + Int(InjuryList.Item(.InjuryID).EffScoring / 2)) & "% - " & .TimeInjured & " days)' data-position='top left'>" & strName & " <i class='user injured red icon'></i></div>"
                            ElseIf CDbl(.TimeInjured / .InjuryLength) >= 0.1 Then
                                strName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (OUT - " & .TimeInjured & " days)' data-position='top left'>" & strName & " <i class='user injured red icon'></i></div>"
                            Else
                                strName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (" & (Int(100 * (InjuryList.Item(.InjuryID).EffEndurance / 100) / 2) + Int(InjuryList.Item(.InjuryID).EffScoring / 2)) & "% - " & .TimeInjured & " days)' data-position='top left'>" & strName & " <i class='user injured red icon'></i></div>"
                            End If
                        Else
                            strName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (" & (Int(100 * (InjuryList.Item(.InjuryID).EffEndurance / 100) / 2) + Int(InjuryList.Item(.InjuryID).EffScoring / 2)) & "% - " & .TimeInjured & " days)' data-position='top left'>" & strName & " <i class='user alternate slash red icon'></i></div>"
                        End If
                    End If
                    ' Ratings are shown only when the scoring value at index 3 is positive;
                    ' otherwise the rating cells show 0 and the star cells are empty.
                    If .GetScoring(3) > 0 Then
                        iScore = GetRating(.PlayerID)
                        iPotScore = GetRatingPot(.PlayerID)
                        ' Potential is never shown below the current rating. For example, a
                        ' current rating of 70 with a potential of 65 displays 70 in both columns.
                        If iScore > iPotScore Then
                            iPotScore = iScore
                        End If
                        strDisplayRating = GetRatingSmallStarCode(iScore)
                        strPotential = GetRatingSmallStarCode(iPotScore)
                        ' The data-sort attributes give the table raw values to sort on (position
                        ' number, last name, numeric rating) rather than the displayed markup.
                        strHTML.Append("<tr><td>" & .PlayerID & "</td><td>" & .JerseyNum & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & strName & "</a></td><td>" & .GetFGI(3) & "</td><td>" & .GetFGJ(3) & "</td><td>" & .GetFG3(3) & "</td><td>" & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetDrawFoul(3) & "</td><td>" & .GetDiscipline(3) & "</td><td>" & .GetBballIQ(3) & "</td><td>" & .GetAthletic(3) & "</td><td data-sort=" & iScore & ">" & strDisplayRating & "</td><td data-sort=" & iPotScore & ">" & strPotential & "</td></tr>")
                    Else
                        strHTML.Append("<tr><td>" & .PlayerID & "</td><td>" & .JerseyNum & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & strName & "</a></td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td>" & 0 & "</td><td></td><td></td></tr>")
                    End If

                End With
            End If
        Next

        strHTML.Append("</tbody>")
        Return (strHTML.ToString())
    End Function

    ''' <summary>
    ''' Builds the bio table in the same way as loadShowBio's sibling loadShowRatings, resetting
    ''' CardOrder and the slots first. Its columns are height, weight, age, flag, school, hometown,
    ''' GPA, a mood icon, full-size star ratings and a type code.
    ''' </summary>
    Public Function loadShowBio(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim strHTML As New StringBuilder()
        Dim i As Integer
        Dim strName As String
        Dim strDisplayRating As String
        Dim strPotential As String
        Dim iScore As Integer
        Dim iPotScore As Integer
        Dim strStarCode As String
        Dim strPotCode As String
        Dim strFlag As String
        Dim strBioString1 As String
        Dim strBioString2 As String
        Dim strMood As String
        Dim strType As String

        ClearCardOrder()

        For i = 1 To 15
            intPIDs(i) = 0
            intPos(i) = 100
        Next i

        iTotalPlayers = TeamList.Item(League.TeamLoaded).NumPlayers

        For i = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
            intPIDs(i) = TeamList.Item(League.TeamLoaded).GetCurrentPlayers(i)
            intPos(i) = PlayerList.Item(intPIDs(i)).Position
        Next

        strHTML.Append("<thead><tr><th>pid</th><th>NUM</th><th>POS</th><th>PLAYER</th><th>HT</th><th>WT</th><th>AGE</th><th>FROM</th><th>HIGH SCHOOL</th><th>HOMETOWN</th><th>GPA</th><th>MOOD</th><th>OVERALL</th><th>POTENTIAL</th><th>TYPE</th></tr></thead>")
        strHTML.Append("<tbody>")

        For i = 1 To iTotalPlayers
            If intPIDs(i) > 0 Then
                With PlayerList.Item(intPIDs(i))
                    CardOrder(i) = .PlayerID
                    strName = .GetFirstName & " " & .GetLastName
                    If .RedshirtUsed Then
                        If .Redshirt Then
                            strName = strName & " [" & ConvertToYear(.Experience) & "] <i class='tshirt red icon'></i>"
                        Else
                            strName = strName & " [" & ConvertToYear(.Experience) & "  - (R)]"
                        End If
                    Else
                        strName = strName & " [" & ConvertToYear(.Experience) & "]"
                    End If
                    If .Scholarship = False Then
                        strName = strName & "<i class='walking icon'></i>"
                    End If
                    ' Only the icon depends on the injury ID here; unlike the ratings table, there
                    ' is no OUT case.
                    If .InjuryID > 0 Then
                        If .InjuryID < 55 Then
                            strName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (" & (Int(100 * (InjuryList.Item(.InjuryID).EffEndurance / 100) / 2) + Int(InjuryList.Item(.InjuryID).EffScoring / 2)) & "% - " & .TimeInjured & " days)' data-position='top left'>" & strName & " <i class='user injured red icon'></i></div>"
                        Else
                            strName = "<div data-tooltip='" & InjuryList.Item(.InjuryID).GetInjuryName & " (" & (Int(100 * (InjuryList.Item(.InjuryID).EffEndurance / 100) / 2) + Int(InjuryList.Item(.InjuryID).EffScoring / 2)) & "% - " & .TimeInjured & " days)' data-position='top left'>" & strName & " <i class='user alternate slash red icon'></i></div>"
                        End If
                    End If

                    ' When Country is 1, the table shows the high school plus "town, state". For
                    ' any other country the school cell is blank and only GetHomeState is shown.
                    If .Country = 1 Then
                        strBioString1 = .GetHighSchool
                        strBioString2 = .GetHomeTown & ", " & .GetHomeState
                    Else
                        strBioString1 = ""
                        strBioString2 = .GetHomeState
                    End If
                    strFlag = GetFlagCode(.PlayerID, 1)
                    strType = GetTypeCode(.PlayerID, "roster", "#000000")
                    ' Mood depends on both attitudes, and a single low attitude is enough to lower
                    ' it. With Experience above 1, the limits are at most 50 for angry and below
                    ' 80 for meh. For example, AttitudeC 45 and AttitudeT 90 give angry.
                    If .Experience > 1 Then
                        If .AttitudeC <= 50 Or .AttitudeT <= 50 Then
                            strMood = "<i class='angry red icon'></i>"
                        ElseIf .AttitudeC < 80 Or .AttitudeT < 80 Then
                            strMood = "<i class='meh yellow icon'></i>"
                        Else
                            strMood = "<i class='smile green icon'></i>"
                        End If
                    Else
                        ' Players with Experience of 1 or less use looser limits. From GameDate
                        ' 246 on, angry means at most 10. Before that date, a player is angry only
                        ' when both attitudes are 0. In both cases, below 40 means meh.
                        If League.GameDate >= 246 Then
                            If .AttitudeC <= 10 Or .AttitudeT <= 10 Then
                                strMood = "<i class='angry red icon'></i>"
                            ElseIf .AttitudeC < 40 Or .AttitudeT < 40 Then
                                strMood = "<i class='meh yellow icon'></i>"
                            Else
                                strMood = "<i class='smile green icon'></i>"
                            End If
                        Else
                            If .AttitudeC = 0 And .AttitudeT = 0 Then
                                strMood = "<i class='angry red icon'></i>"
                            ElseIf .AttitudeC < 40 Or .AttitudeT < 40 Then
                                strMood = "<i class='meh yellow icon'></i>"
                            Else
                                strMood = "<i class='smile green icon'></i>"
                            End If
                        End If
                    End If
                    If .GetScoring(3) > 0 Then
                        iScore = GetRating(.PlayerID)
                        iPotScore = GetRatingPot(.PlayerID)
                        If iScore > iPotScore Then
                            iPotScore = iScore
                        End If
                        strDisplayRating = GetRatingStarCode(iScore)
                        strPotential = GetRatingStarCode(iPotScore)
                        strHTML.Append("<tr><td>" & .PlayerID & "</td><td>" & .JerseyNum & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & strName & "</a></td><td data-sort=" & .Height & ">" & .GetDisplayHeight & "</td><td>" & .Weight & " lbs</td><td>" & .Age & "</td><td>" & strFlag & "</td><td>" & strBioString1 & "</td><td>" & strBioString2 & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & strMood & "</td><td data-sort=" & iScore & ">" & strDisplayRating & "</td><td data-sort=" & iPotScore & ">" & strPotential & "</td><td>" & strType & "</td></tr>")
                    Else
                        ' Without a positive scoring value, the rating cells sort as 0 and stay
                        ' empty, and the type cell is blank.
                        strHTML.Append("<tr><td>" & .PlayerID & "</td><td>" & .JerseyNum & "</td><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & "><a playerID=" & .PlayerID & " class='player-link'>" & strName & "</a></td><td data-sort=" & .Height & ">" & .GetDisplayHeight & "</td><td>" & .Weight & " lbs</td><td>" & .Age & "</td><td>" & strFlag & "</td><td>" & strBioString1 & "</td><td>" & strBioString2 & "</td><td>" & Format(.GPA, "0.0") & "</td><td>" & strMood & "</td><td data-sort=0></td><td data-sort=0></td><td> </td></tr>")
                    End If
                End With
            End If
        Next

        strHTML.Append("</tbody>")
        Return (strHTML.ToString())
    End Function

    ''' <summary>
    ''' Reads the selected player from the JavaScript object and returns which of the cut, redshirt
    ''' and offer buttons should be enabled. Every action stays disabled when no player is selected
    ''' or when the loaded coach is neither 0 nor the team's first coach.
    ''' </summary>
    Public Function loadSetButtons(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim params As New Dictionary(Of String, Object)
        Dim bCutOK As Boolean
        Dim bRedshirtOK As Boolean
        Dim bOfferOK As Boolean
        Dim iCnt As Integer
        Dim iSchol As Integer

        CurrentID = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iPlayer", Nothing)
        ' The selection also becomes the pending cut, so a cut dialog opened next already targets
        ' this player.
        intPlayerToCut = CurrentID

        If CurrentID > 0 Then
            If League.CoachLoaded = 0 Or League.CoachLoaded = TeamList.Item(League.TeamLoaded).GetCoachID(1) Then
                ' Cutting is allowed while GameDate is at most 308.
                If League.GameDate <= 308 Then
                    bCutOK = True
                Else
                    bCutOK = False
                End If
                ' Up to GameDate 190, any player with Experience of 2 or less who has never
                ' redshirted may redshirt. After that date, it is allowed only if the team has
                ' played at most 5 games and the player is injured, has never redshirted, and has
                ' TimeInjured of at least CInt((308 - 58) / 2) = 125.
                If League.GameDate <= 190 Then
                    If PlayerList.Item(CurrentID).Experience <= 2 And PlayerList.Item(CurrentID).RedshirtUsed = False Then
                        bRedshirtOK = True
                    Else
                        bRedshirtOK = False
                    End If
                Else
                    If TeamList.Item(League.TeamLoaded).Wins + TeamList.Item(League.TeamLoaded).Losses <= 5 Then
                        If PlayerList.Item(CurrentID).RedshirtUsed = False And PlayerList.Item(CurrentID).InjuryID > 0 And PlayerList.Item(CurrentID).TimeInjured >= CInt((308 - 58) / 2) Then
                            bRedshirtOK = True
                        Else
                            bRedshirtOK = False
                        End If
                    Else
                        bRedshirtOK = False
                    End If
                End If
                ' A scholarship can be offered only to a player without one. The team must have
                ' fewer than 13 scholarship players on the roster and NoScholYearsLeft must be at
                ' most 0.
                If PlayerList.Item(CurrentID).Scholarship Then
                    bOfferOK = False
                Else
                    iSchol = 0
                    For iCnt = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
                        If PlayerList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(iCnt)).Scholarship Then
                            iSchol = iSchol + 1
                        End If
                    Next

                    If iSchol < 13 And TeamList.Item(League.TeamLoaded).NoScholYearsLeft <= 0 Then
                        bOfferOK = True
                    Else
                        bOfferOK = False
                    End If
                End If
            Else
                bCutOK = False
                bRedshirtOK = False
                bOfferOK = False
            End If
        Else
            bCutOK = False
            bRedshirtOK = False
            bOfferOK = False
        End If

        ' A team with 2 or more redshirted players can never redshirt another, whatever was
        ' decided above. Assigning 0 converts to False.
        If TeamList.Item(League.TeamLoaded).NumRedshirt >= 2 Then
            bRedshirtOK = 0
        End If

        params.Add("cutok", bCutOK)
        params.Add("redshirtok", bRedshirtOK)
        params.Add("offerok", bOfferOK)

        Return params
    End Function

    ''' <summary>
    ''' Fills the cut confirmation text and reports whether the page may accept the cut.
    ''' Single-player leagues, sessions with no user, and high school leagues get "Y". Otherwise the
    ''' text sends the user to the commissioner and "N" is returned.
    ''' </summary>
    Public Function loadCutPlayer(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim params As New Dictionary(Of String, Object)
        intPlayerToCut = CurrentID

        If League.IsMPLeague = False Or UserLoaded = 0 Or League.GameType = SchoolType.iHighSchool Then
            ' There are three wordings: one for a walk-on, a strong warning during the window
            ' where the penalty applies, and a general scholarship warning. The window test must
            ' stay the same as the penalty test in loadAcceptCutPlayer.
            If PlayerList.Item(intPlayerToCut).Scholarship = False Then
                webui.html("#cutplayertext", "<div Class='description'>If you wish to cut " & PlayerList.Item(CurrentID).GetFirstName & " " & PlayerList.Item(CurrentID).GetLastName & ", press <b><i>Accept</i></b>. If you wish to cancel this operation, press <b><i>Cancel</i></b>.</div>", False)
            ElseIf League.GameDate < 56 And League.SeasonID <> League.FirstYear And League.UseTransferPortal = True Then
                webui.html("#cutplayertext", "<div Class='description'>Caution : this player is on scholarship and cutting him at this point of the year is a bad look for the program because it will appear you are trying to cut players to benefit from the transfer portal. You will face a major prestige hit and lose the trust of your other players. If you wish to cut " & PlayerList.Item(CurrentID).GetFirstName & " " & PlayerList.Item(CurrentID).GetLastName & ", press <b><i>Accept</i></b>. If you wish to cancel this operation, press <b><i>Cancel</i></b>.</div>", False)
            Else
                webui.html("#cutplayertext", "<div Class='description'>Caution : this player is on scholarship so cutting him may cause a prestige hit to your school. If you wish to cut " & PlayerList.Item(CurrentID).GetFirstName & " " & PlayerList.Item(CurrentID).GetLastName & ", press <b><i>Accept</i></b>. If you wish to cancel this operation, press <b><i>Cancel</i></b>.</div>", False)
            End If
            params.Add("active", "Y")
        Else
            If PlayerList.Item(intPlayerToCut).Scholarship = False Then
                webui.html("#cutplayertext", "<div Class='description'>If you wish to cut " & PlayerList.Item(CurrentID).GetFirstName & " " & PlayerList.Item(CurrentID).GetLastName & ", please email your commissioner and ask him to cut this player. If you wish to cancel this operation, press <b><i>Cancel</i></b>.</div>", False)
            ElseIf League.GameDate < 56 And League.SeasonID <> League.FirstYear And League.UseTransferPortal = True Then
                webui.html("#cutplayertext", "<div Class='description'>Caution : this player is on scholarship and cutting him at this point of the year is a bad look for the program because it will appear you are trying to cut players to benefit from the transfer portal. You will face a major prestige hit and lose the trust of your other players. If you wish to cut " & PlayerList.Item(CurrentID).GetFirstName & " " & PlayerList.Item(CurrentID).GetLastName & ", please email your commissioner and ask him to cut this player. If you wish to cancel this operation, press <b><i>Cancel</i></b>.</div>", False)
            Else
                webui.html("#cutplayertext", "<div Class='description'>Caution : this player is on scholarship so cutting him may cause a prestige hit to your school. If you wish to cut " & PlayerList.Item(CurrentID).GetFirstName & " " & PlayerList.Item(CurrentID).GetLastName & ", please email your commissioner and ask him to cut this player. If you wish to cancel this operation, press <b><i>Cancel</i></b>.</div>", False)
            End If
            params.Add("active", "N")
        End If

        Return params
    End Function

    ''' <summary>
    ''' Removes intPlayerToCut from the loaded team. It closes the gap in the current-player list
    ''' and the depth chart, clears the player's substitution slots, updates counts, prestige and
    ''' attitudes, releases the player, and reloads the page.
    ''' </summary>
    Public Function loadAcceptCutPlayer(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim i As Integer
        Dim j As Integer
        Dim objROS As New CRosterSetup

        CurrentID = intPlayerToCut

        ' When the player is found at slot i, every later entry shifts left by one and slot 15 is
        ' zeroed. For example, cutting the player in slot 3 of 12 moves slots 4 to 15 into 3 to
        ' 14. The depth chart is searched within the same loop and shifted the same way.
        For i = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
            If TeamList.Item(League.TeamLoaded).GetCurrentPlayers(i) = intPlayerToCut Then
                For j = i To 14
                    TeamList.Item(League.TeamLoaded).SetCurrentPlayers(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(j + 1), j)
                Next
                TeamList.Item(League.TeamLoaded).SetCurrentPlayers(0, 15)
            End If

            If TeamList.Item(League.TeamLoaded).GetDepthChart(i) = intPlayerToCut Then
                For j = i To 14
                    TeamList.Item(League.TeamLoaded).SetDepthChart(TeamList.Item(League.TeamLoaded).GetDepthChart(j + 1), j)
                Next
                TeamList.Item(League.TeamLoaded).SetDepthChart(0, 15)
            End If
        Next

        ' The 5-by-22 substitution matrix is not compacted; matching cells are set to 0 in place.
        For i = 1 To 5
            For j = 1 To 22
                If TeamList.Item(League.TeamLoaded).GetSubMatrix(i, j) = intPlayerToCut Then
                    TeamList.Item(League.TeamLoaded).SetSubMatrix(0, i, j)
                End If
            Next
        Next

        ' The player count is lowered only after the lists are shifted, because the loop above
        ' must visit the original number of slots.
        TeamList.Item(League.TeamLoaded).NumPlayers = TeamList.Item(League.TeamLoaded).NumPlayers - 1
        ' Only a scholarship player with Experience below 4 gives a scholarship back to the pool,
        ' and only when NoScholYearsLeft is at most 0. This is the counterpart of the decrement in
        ' loadOfferScholarship.
        If PlayerList.Item(intPlayerToCut).Scholarship = True And PlayerList.Item(intPlayerToCut).Experience < 4 Then
            If TeamList.Item(League.TeamLoaded).NoScholYearsLeft <= 0 Then
                TeamList.Item(League.TeamLoaded).ScholarshipsAvail = TeamList.Item(League.TeamLoaded).ScholarshipsAvail + 1
            End If
            PlayerList.Item(intPlayerToCut).Scholarship = False

            ' Cutting inside the window gives prestige Int(p * 0.75) - 2, floored at 0. For
            ' example, 40 becomes 28, and 2 becomes Int(1.5) - 2 = -1, which is clamped to 0.
            ' Every remaining player also loses 20 AttitudeC, floored at 0. The loop uses the
            ' count already lowered, so the cut player is not included.
            If League.GameDate < 56 And League.SeasonID <> League.FirstYear And League.UseTransferPortal = True Then
                TeamList.Item(League.TeamLoaded).HistoricalPrestige = Int(TeamList.Item(League.TeamLoaded).HistoricalPrestige * 0.75) - 2
                If TeamList.Item(League.TeamLoaded).HistoricalPrestige < 0 Then TeamList.Item(League.TeamLoaded).HistoricalPrestige = 0
                For i = 1 To TeamList.Item(League.TeamLoaded).NumPlayers
                    With PlayerList.Item(TeamList.Item(League.TeamLoaded).GetCurrentPlayers(i))
                        .AttitudeC = .AttitudeC - 20
                        If .AttitudeC < 0 Then .AttitudeC = 0
                    End With
                Next
            ElseIf PlayerList.Item(intPlayerToCut).GPA >= 2 Then
                TeamList.Item(League.TeamLoaded).HistoricalPrestige = TeamList.Item(League.TeamLoaded).HistoricalPrestige - RandomRange(0, 2)
            End If
        End If
        ' TeamID 0 detaches the player from any team.
        PlayerList.Item(intPlayerToCut).TeamID = 0

        ' The depth setup is rebuilt only when automatic depth is on; otherwise the chart keeps
        ' the shifted order from above.
        If League.AutoDepth = True Then
            objROS.Initialize(League.TeamLoaded, False)
        End If
        webui.GoToPage("html/teamroster.html", True)

        Return (Nothing)
    End Function

    ''' <summary>
    ''' Stores the pending redshirt from CurrentID. It reports "Y" or "N" for whether the page may
    ''' accept, using the same league rule as loadCutPlayer.
    ''' </summary>
    Public Function loadRedshirt(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim params As New Dictionary(Of String, Object)
        intPlayerToRedshirt = CurrentID

        If League.IsMPLeague = False Or UserLoaded = 0 Or League.GameType = SchoolType.iHighSchool Then
            params.Add("active", "Y")
        Else
            params.Add("active", "N")
        End If

        Return params
    End Function

    ''' <summary>
    ''' Marks the pending player as redshirted for the current season and as having used a redshirt.
    ''' The used flag keeps loadSetButtons from offering a second one, and the higher team count
    ''' feeds its cap of 2. The depth setup is always rebuilt, then the page reloads.
    ''' </summary>
    Public Function loadAcceptRedshirtPlayer(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim objROS As New CRosterSetup

        CurrentID = intPlayerToRedshirt
        PlayerList.Item(intPlayerToRedshirt).Redshirt = True
        PlayerList.Item(intPlayerToRedshirt).RedshirtUsed = True
        TeamList.Item(League.TeamLoaded).NumRedshirt = TeamList.Item(League.TeamLoaded).NumRedshirt + 1
        objROS.Initialize(TeamList.Item(League.TeamLoaded).TeamID, False)
        webui.GoToPage("html/teamroster.html", True)

        Return (Nothing)
    End Function

    ''' <summary>
    ''' Gives the player in CurrentID a scholarship; only players with Experience below 4 use one of
    ''' the team's available scholarships. There is no eligibility check here, so it relies on
    ''' loadSetButtons enabling the offer button only when allowed.
    ''' </summary>
    Public Function loadOfferScholarship(ByVal webui As WebUI, ByVal jsonObj As Object)
        PlayerList.Item(CurrentID).Scholarship = True
        If PlayerList.Item(CurrentID).Experience < 4 Then
            TeamList.Item(League.TeamLoaded).ScholarshipsAvail = TeamList.Item(League.TeamLoaded).ScholarshipsAvail - 1
        End If
        webui.GoToPage("html/teamroster.html", True)

        Return (Nothing)
    End Function

End Class
