' Drives a player search page: on load it records which form was active, fills the centre and
' right header regions with the league name (plus logo when the file exists) and today's value
' from GetToday, and injects a conference dropdown sorted by name. loadPageItems returns the
' default filter state, and loadSearch turns a script data object of conference, position,
' class-year and view settings into table header and body HTML. loadSearch walks PlayerList with
' the same index x it uses for CurrentStatsList, so stats rows pair each player with the stats
' entry at the same list position.
Imports ElectricUI

Public Class search
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' The previous value of sActiveForm must be copied into sLastForm before it is overwritten,
    ''' otherwise both globals would end up holding "Search".
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        sLastForm = sActiveForm 'Make a note of the last visited form
        sActiveForm = "Search" 'set the active form here for all form load events
    End Sub
    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim sTitle, sHeadline As String
        Dim sMagazineCover As String
        Dim iPrestige, iPlayerLead, x As Integer

        sTitle = League.GetLeagueName

        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sTitle)
        Else
            webui.setCenterWindowRegion(sTitle)
        End If

        ' Whatever GetToday returns is placed in the right header region as is.
        sHeadline = GetToday()
        webui.setRightWindowRegion(sHeadline)

        ' The dropdown markup comes from getConfs, and its data-value attributes become the "conf"
        ' value that loadSearch later reads.
        webui.html("#ddselectconf", getConfs, False)
    End Sub
    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' Every visit to this page uses the same fixed background image.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Builds the conference dropdown items. The arrays hold indexes 0 to 35 and slot 0 is never
    ''' filled, so up to 35 conferences fit. A larger ConferenceList would overrun the arrays.
    ''' </summary>
    Private Function getConfs()
        Dim sb As New Text.StringBuilder
        Dim x, y, iTemp As Integer
        Dim a(35) As String
        Dim i(35) As Integer
        Dim sTemp As String

        'load up data
        For x = 1 To ConferenceList.Count
            a(x) = ConferenceList.Item(x).GetConfName
            i(x) = ConferenceList.Item(x).ConferenceID
        Next x
        'sort the confs
        For x = 1 To ConferenceList.Count
            For y = 1 To ConferenceList.Count - 1
                If a(y) > a(y + 1) Then
                    sTemp = a(y)
                    a(y) = a(y + 1)
                    a(y + 1) = sTemp
                    iTemp = i(y)
                    i(y) = i(y + 1)
                    i(y + 1) = iTemp
                End If
            Next y
        Next x

        ' The first entry carries data-value 0, which loadSearch treats as no conference filter
        ' and loadPageItems returns as the default.
        sb.Append("<div Class='item' data-value='0'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'> " & "All Players" & "</div>")
        'back to it
        For x = 1 To ConferenceList.Count
            ' Entries follow the sorted name order. Both the data-value and the Item lookup use
            ' the stored conference ID i(x), not the loop position.
            sb.Append("<div Class='item' data-value='" & i(x) & "'><image src='disk://graphics/logos/assn/" & ConferenceList.Item(i(x)).GetLogoPath & "'>" & ConferenceList.Item(i(x)).GetConfName & "</div>")
        Next x
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Supplies the initial page state. A conference of 0 selects the "All Players" entry.
    ''' </summary>
    Public Function loadPageItems(webui As WebUI, jsonObj As Object)
        Dim o As New Dictionary(Of String, Object)
        Dim iConf As Integer

        iConf = 0
        o.Add("conf", iConf)

        Return o
    End Function
    ''' <summary>
    ''' Returns only a string of thead and tbody markup. A player is listed only when it passes the
    ''' conference, class-year and position checks. iView picks the column set: 1 for ratings, 2 for
    ''' per-game stats, 3 for on/off and efficiency figures.
    ''' </summary>
    Public Function loadSearch(webui As WebUI, jsonObj As Object)
        Dim iConf, iTeam, iClass, iView, x, y As Integer
        Dim sb As New Text.StringBuilder
        Dim sClass, sTeam As String
        Dim bShow As Boolean
        Dim sLastName, sFirstName As String
        Dim iRating, iRatingPot, iOVR As Integer
        Dim sHTML As String
        Dim fOER, fOFF, fNET, fEff As Double
        Dim iEff As Double
        Dim sPER, sOVR, sAssistTO, sTSPct, sEFGPct As String
        Dim bPos(5), bYear(4) As Boolean


        ' bPos and bYear are read into slots 1 to 5 and 1 to 4. Slot 0 of each is never assigned,
        ' so it stays False.
        iConf = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "conf", Nothing))
        bPos(1) = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "pos1", Nothing))
        bPos(2) = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "pos2", Nothing))
        bPos(3) = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "pos3", Nothing))
        bPos(4) = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "pos4", Nothing))
        bPos(5) = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "pos5", Nothing))
        bYear(1) = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "yr1", Nothing))
        bYear(2) = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "yr2", Nothing))
        bYear(3) = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "yr3", Nothing))
        bYear(4) = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "yr4", Nothing))
        iView = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iView", Nothing))

        ' When no conference is chosen, ShowLeagueBanner is passed 1000 rather than 0.
        If iConf = 0 Then
            ShowLeagueBanner(1000, "Players")
        Else
            ShowLeagueBanner(iConf, "Players")
        End If

        ' The three view branches repeat the same filter logic. Any other iView value leaves sb
        ' empty, and an empty string is returned.
        If iView = 1 Then
            'Ratings
            sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>TEAM</th><th>AGE</th><th>CLASS</th><th>HT</th><th>FGI</th><th>FGJ</th><th>FG3</th><th>FT</th><th>SCR</th><th>PAS</th><th>HDL</th><th>ORB</th><th>DRB</th><th>DEF</th><th>BLK</th><th>STL</th><th>DFL</th><th>DI</th><th>IQ</th><th>ATH</th><th>OVR</th></tr></thead>")
            sb.Append("<tbody>")
            For x = 1 To PlayerList.Count
                bShow = True
                With PlayerList.Item(x)
                    ' With a conference chosen, players without a team (TeamID 0) are hidden, and
                    ' so are players whose team's ConferenceID differs.
                    If iConf > 0 Then
                        'check conf
                        If .TeamID > 0 Then
                            If TeamList.Item(.TeamID).ConferenceID <> iConf Then
                                bShow = False
                            End If
                        Else
                            bShow = False
                        End If
                    End If
                    ' Experience is capped at 4, so players past a fourth year follow the yr4 box.
                    ' Experience 0 indexes the unassigned bYear(0) and is hidden. A negative value
                    ' would fall outside the array.
                    y = .Experience
                    If .Experience > 4 Then y = 4
                    If bYear(y) = False Then bShow = False
                    'position
                    If bPos(.Position) = False Then bShow = False
                    'Now check what is left
                    If bShow = True Then
                        If .TeamID > 0 Then
                            sTeam = TeamList.Item(.TeamID).GetSchoolName
                        Else
                            sTeam = "None"
                        End If
                        ' The class label gets a red shirt icon when Redshirt is set, "(R)" when
                        ' only RedshirtUsed is set, and nothing extra otherwise.
                        If .RedshirtUsed Then
                            If .Redshirt Then
                                sClass = ConvertToYear(.Experience) & " <i class='tshirt red icon'></i>"
                            Else
                                sClass = ConvertToYear(.Experience) & " (R)"
                            End If
                        Else
                            sClass = ConvertToYear(.Experience)
                        End If

                        ' Full ratings are shown only when GetScoring(3) is above zero. Otherwise
                        ' the row keeps name, team, age, class, height and FGI, and zero-fills the
                        ' remaining columns.
                        If .GetScoring(3) > 0 Then
                            iOVR = GetRating(.PlayerID)
                            iRatingPot = GetRatingPot(.PlayerID)

                            ' The displayed overall is capped at potential. For example, a rating
                            ' of 80 with potential 75 shows stars for 75, and 75 is also the sort
                            ' key.
                            If iOVR > iRatingPot Then iOVR = iRatingPot

                            sHTML = GetRatingSmallStarCode(iOVR)
                            ' data-sort attributes carry raw keys (position number, last+first
                            ' name, height in its stored unit, capped overall) so sorting does not
                            ' depend on the formatted display text.
                            sb.Append("<tr><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & .GetFirstName & "><a playerID=" & .PlayerID & " class='player-link'> " & .GetFirstName & " " & .GetLastName & "</a></td><td>" & sTeam & "</td><td>" & .Age & "</td><td>" & sClass & "</td><td data-sort=" & .Height & "> " & .GetDisplayHeight & "</td><td>" & .GetFGI(3) & "</td><td> " & .GetFGJ(3) & "</td><td> " & .GetFG3(3) & "</td><td> " & .GetFT(3) & "</td><td>" & .GetScoring(3) & "</td><td>" & .GetPassing(3) & "</td><td>" & .GetHandling(3) & "</td><td>" & .GetOReb(3) & "</td><td>" & .GetDReb(3) & "</td><td>" & .GetDefender(3) & "</td><td>" & .GetBlock(3) & "</td><td>" & .GetSteal(3) & "</td><td>" & .GetDrawFoul(3) & "</td><td>" & .GetDiscipline(3) & "</td><td>" & .GetBballIQ(3) & "</td><td>" & .GetAthletic(3) & "</td><td data-sort=" & iOVR & ">" & sHTML & "</td></tr>")
                        Else
                            ' This zero row keeps the same 23 cells as the header so the table
                            ' columns stay aligned.
                            sb.Append("<tr><td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td data-sort=" & .GetLastName & .GetFirstName & "><a playerID=" & .PlayerID & " class='player-link'> " & .GetFirstName & " " & .GetLastName & "</a></td><td>" & sTeam & "</td><td>" & .Age & "</td><td>" & sClass & "</td><td data-sort=" & .Height & "> " & .GetDisplayHeight & "</td><td>" & .GetFGI(3) & "</td><td> 0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td>0</td><td data-sort=" & 0 & ">" & "</td></tr>")
                        End If
                    End If
                End With
            Next x
            sb.Append("</tbody>")
        ElseIf iView = 2 Then
            'Stats
            sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>TEAM</th><th>GP</th><th>MIN</th><th>PTS</th><th>FGM</th><th>FGA</th><th>FG%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TOV</th><th>EFF</th></tr></thead>")
            sb.Append("<tbody>")
            For x = 1 To PlayerList.Count
                bShow = True
                With PlayerList.Item(x)
                    If iConf > 0 Then
                        'check conf
                        If .TeamID > 0 Then
                            If TeamList.Item(.TeamID).ConferenceID <> iConf Then
                                bShow = False
                            End If
                        Else
                            bShow = False
                        End If
                    End If
                    y = .Experience
                    If .Experience > 4 Then y = 4
                    If bYear(y) = False Then bShow = False
                    'position
                    If bPos(.Position) = False Then bShow = False
                    'Now check what is left
                    If bShow = True Then
                        If .TeamID > 0 Then
                            sTeam = TeamList.Item(.TeamID).GetSchoolName
                        Else
                            sTeam = "None"
                        End If
                        If .RedshirtUsed Then
                            If .Redshirt Then
                                sClass = ConvertToYear(.Experience) & " <i class='tshirt red icon'></i>"
                            Else
                                sClass = ConvertToYear(.Experience) & " (R)"
                            End If
                        Else
                            sClass = ConvertToYear(.Experience)
                        End If

                    End If
                    ' The display name and sort name are built for every player, including hidden
                    ' ones. Only rows with bShow set use them.
                    sFirstName = .GetFirstName & " " & .GetLastName
                    ' Names of 17 or more characters are shortened to an initial. For example, an
                    ' 8-letter first name plus a space plus a 9-letter last name gives 18
                    ' characters, which becomes "X. Lastname".
                    If sFirstName.Length >= 17 Then
                        sFirstName = .GetFirstName.Substring(0, 1) & ". " & .GetLastName
                    End If
                    sLastName = .GetLastName & .GetFirstName


                End With
                If bShow = True Then
                    ' The stats entry is taken at the same index x as the player, which relies on
                    ' CurrentStatsList being ordered like PlayerList.
                    With CurrentStatsList.Item(x)
                        If .G > 0 Then
                            ' Season efficiency is positive counts minus missed shots, missed free
                            ' throws and turnovers. Example: 20 pts + 5 ast + 6 dreb + 2 oreb + 1
                            ' stl + 1 blk = 35, then minus (15-7) misses, (6-4) missed FTs and 3
                            ' TOs gives 22. Over 2 games that shows 11.0.
                            iEff = .Points + .Assists + .DRebs + .ORebs + .Steals + .Blocks - (.FGA - .FGM) - (.FTA - .FTM) - .Turnovers
                            sOVR = Format(iEff / .G, "0.0")

                            ' The EFF cell displays the per-game value but sorts on the season
                            ' total iEff, so players with more games rank higher at equal
                            ' averages.
                            sb.Append("<tr><td data-sort=" & PlayerList.Item(x).Position & ">" & ConvertPosition(PlayerList.Item(x).Position) & "</td><td data-sort=" & sLastName & "><a playerID=" & PlayerList.Item(x).PlayerID & " class='player-link'> " & sFirstName & "</a></td><td>" & sTeam & "</td><td>" & Format(.G, "0") & "</td><td>" & Format(.MPG, "0.0") & "</td><td> " & Format(.PPG, "0.0") & "</td><td>" & Format(.FGM / .G, "0.0") & "</td><td>" & Format(.FGA / .G, "0.0") & "</td><td>" & Format(.FGPct, ".000") & "</td><td>" & Format(.FG3PM / .G, "0.0") & "</td><td>" & Format(.FG3PA / .G, "0.0") & "</td><td>" & Format(.FG3PPct, ".000") & "</td><td>" & Format(.FTM / .G, "0.0") & "</td><td>" & Format(.FTA / .G, "0.0") & "</td><td>" & Format(.FTPct, ".000") & "</td><td>" & Format(.ORPG, "0.0") & "</td><td>" & Format(.dRPG, "0.0") & "</td><td>" & Format(.RPG, "0.0") & "</td><td>" & Format(.APG, "0.0") & "</td><td>" & Format(.SPG, "0.0") & "</td><td>" & Format(.BPG, "0.0") & "</td><td>" & Format(.TOPG, "0.0") & "</td><td data-sort=" & iEff & ">" & sOVR & "</td></tr>")
                        Else
                            ' Players with no games get a literal zero row with the 23 cells of
                            ' the header.
                            sb.Append("<tr><td data-sort=" & PlayerList.Item(x).Position & ">" & ConvertPosition(PlayerList.Item(x).Position) & "</td><td data-sort=" & sLastName & "><a playerID=" & PlayerList.Item(x).PlayerID & " class='player-link'> " & sFirstName & "</a></td><td>" & sTeam & "</td><td>0</td><td>0.0</td><td> 0.0</td><td>0.0</td><td>0.0</td><td> .000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                        End If
                    End With
                End If
            Next x
            sb.Append("</tbody>")

        ElseIf iView = 3 Then
            'On/Off
            sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>TEAM</th><th>GP</th><th>MIN</th><th>ON</th><th>OFF</th><th>NET</th><th>PER</th><th>TS%</th><th>EFG%</th><th>A/TO</th></tr></thead>")
            sb.Append("<tbody>")
            For x = 1 To PlayerList.Count
                bShow = True
                With PlayerList.Item(x)
                    If iConf > 0 Then
                        'check conf
                        If .TeamID > 0 Then
                            If TeamList.Item(.TeamID).ConferenceID <> iConf Then
                                bShow = False
                            End If
                        Else
                            bShow = False
                        End If
                    End If
                    y = .Experience
                    If .Experience > 4 Then y = 4
                    If bYear(y) = False Then bShow = False
                    'position
                    If bPos(.Position) = False Then bShow = False
                    'Now check what is left
                    If bShow = True Then
                        If .TeamID > 0 Then
                            sTeam = TeamList.Item(.TeamID).GetSchoolName
                        Else
                            sTeam = "None"
                        End If
                        If .RedshirtUsed Then
                            If .Redshirt Then
                                sClass = ConvertToYear(.Experience) & " <i class='tshirt red icon'></i>"
                            Else
                                sClass = ConvertToYear(.Experience) & " (R)"
                            End If
                        Else
                            sClass = ConvertToYear(.Experience)
                        End If

                    End If
                    sFirstName = .GetFirstName & " " & .GetLastName
                    sLastName = .GetLastName & .GetFirstName


                End With
                If bShow = True Then
                    With CurrentStatsList.Item(x)
                        If .G > 0 Then
                            ' On- and off-floor figures are scaled to a 48-minute game. Example:
                            ' OnFloor 100, 10 games, 300 minutes gives 10 / 30 × 48 = 16.0.
                            ' OffFloor 40 gives 4 / (48 - 30) × 48 ≈ 10.7, so NET ≈ 5.3. At
                            ' exactly 48 minutes per game the Double division in fOFF yields
                            ' Infinity instead of throwing.
                            fOER = (.OnFloor / .G) / (.Minutes / .G) * 48
                            fOFF = (.OffFloor / .G) / (48 - (.Minutes / .G)) * 48

                            fNET = fOER - fOFF
                            If .FGA > 0 Or .FTA > 0 Then
                                ' A made three counts as 1.5 field goals. Example: (7 + 0.5 × 2) /
                                ' 15 = .533. The outer check keeps TS% from dividing by zero when
                                ' there were no shot or free-throw attempts.
                                If .FGA > 0 Then sEFGPct = Format((.FGM + (0.5 * .FG3PM)) / .FGA, ".000") Else sEFGPct = ".000"
                                ' Free-throw attempts are weighted by 0.44. Example: 20 / (2 × (15
                                ' + 6 × 0.44)) = 20 / 35.28 = .567.
                                sTSPct = Format(.Points / (2 * (.FGA + (.FTA * 0.44))), ".000")
                            Else
                                sEFGPct = ".000"
                                sTSPct = ".000"
                            End If
                            If .Turnovers > 0 Then
                                ' iEff is reused here as the assist-to-turnover ratio. Format
                                ' rounds to one decimal before the value is stored back into the
                                ' Double, so 5 / 3 is stored as 1.7. With no turnovers it falls
                                ' back to assists per game.
                                iEff = Format(.Assists / .Turnovers, "0.0")
                            Else
                                iEff = Format(.Assists / .G, "0.0")
                            End If
                            ' The weighted per-minute figure is computed only for players with
                            ' more than 500 minutes or at least 6.1 minutes per game. Everyone
                            ' else shows "0.0" with a fixed sort key of -10. fEff repeats the same
                            ' sum unformatted so the PER column sorts numerically.
                            If .Minutes > 500 Or (.Minutes / .G) >= 6.1 Then
                                sPER = Format(((.FGM * 85.91) + (.Steals * 53.897) + (.FG3PM * 51.757) + (.FTM * 46.845) + (.Blocks * 39.19) + (.ORebs * 39.19) + (.DRebs * 14.707) + (.Assists * 34.677) - (.Fouls * 17.174) - ((.FTA - .FTM) * 20.091) - ((.FGA - .FGM) * 39.19) - (.Turnovers * 53.897)) * (1 / .Minutes), "0.0")
                                fEff = ((.FGM * 85.91) + (.Steals * 53.897) + (.FG3PM * 51.757) + (.FTM * 46.845) + (.Blocks * 39.19) + (.ORebs * 39.19) + (.DRebs * 14.707) + (.Assists * 34.677) - (.Fouls * 17.174) - ((.FTA - .FTM) * 20.091) - ((.FGA - .FGM) * 39.19) - (.Turnovers * 53.897)) * (1 / .Minutes)
                            Else
                                sPER = "0.0"
                                fEff = -10
                            End If


                            ' This row has 12 cells, matching the on/off header. The A/TO column
                            ' shows the rounded ratio held in iEff.
                            sb.Append("<tr><td data-sort=" & PlayerList.Item(x).Position & ">" & ConvertPosition(PlayerList.Item(x).Position) & "</td><td data-sort=" & sLastName & "><a playerID=" & PlayerList.Item(x).PlayerID & " class='player-link'> " & sFirstName & "</a></td><td>" & sTeam & "</td><td>" & Format(.G, "0") & "</td><td>" & Format(.MPG, "0.0") & "</td><td>" & Format(fOER, "0.0") & "</td><td>" & Format(fOFF, "0.0") & "</td><td>" & Format(fNET, "0.0") & "</td><td data-sort=" & fEff & ">" & sPER & "</td><td>" & sTSPct & "</td><td>" & sEFGPct & "</td><td>" & iEff & "</td></tr>")
                        Else
                            ' A zero row for players with no games, again with 12 cells to match
                            ' the header.
                            sb.Append("<tr><td data-sort=" & PlayerList.Item(x).Position & ">" & ConvertPosition(PlayerList.Item(x).Position) & "</td><td data-sort=" & sLastName & "><a playerID=" & PlayerList.Item(x).PlayerID & " class='player-link'> " & sFirstName & "</a></td><td>" & sTeam & "</td><td>0</td><td>0.0</td><td>0.0</td><td>0.0</td><td> 0.0</td><td>0.0</td><td>.000</td><td> .000</td><td>0.0</td></tr>")
                        End If
                    End With
                End If
            Next x
            sb.Append("</tbody>")
        End If

        ' The caller receives only the table sections, so the surrounding table element must
        ' already exist on the page.
        Return sb.ToString

    End Function

End Class
