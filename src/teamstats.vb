Imports System.Text

''' <summary>
''' Page handler for the team stats screen. returnItems draws the net-rating card, and loadShowStats
''' builds the player table for the chosen stat type, display mode and season.
''' </summary>
Public Class teamstats
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' sColor is the team's primary color, kept once set. sColor2 is the secondary color, refreshed
    ''' on every returnItems call. Both color the selector icons in loadShowStats.
    ''' </summary>
    Private sColor As String
    ''' <summary>
    ''' Holds the text that ColorTranslator.ToHtml returns. That is a #RRGGBB code for most colors,
    ''' but a color name such as Black for named ones, and the "Black" tests in loadShowStats rely
    ''' on that form. returnItems rewrites it on every call, so it always reflects the team loaded
    ''' at the last returnItems call, not at the last loadShowStats call.
    ''' </summary>
    Private sColor2 As String

    ''' <summary>
    ''' Roster slots use indexes 1 to 15, and index 0 is never written. A value of 0 in intPIDs
    ''' marks an empty slot.
    ''' </summary>
    Private intPIDs(15) As Integer
    ''' <summary>
    ''' Position code for each roster slot, kept parallel to intPIDs so that slot j in both arrays
    ''' describes the same player. loadShowStats resets every slot to 100 and then copies the
    ''' PlayerList Position into each filled slot. The table rows read Position from PlayerList
    ''' again rather than from this array.
    ''' </summary>
    Private intPos(15) As Integer
    ''' <summary>
    ''' Holds the loaded team's NumPlayers as of the last loadShowStats call. The roster fill loop
    ''' and every row loop use this same count, so each row loop visits exactly the slots filled in
    ''' that call and no others.
    ''' </summary>
    Private iTotalPlayers As Integer

    ''' <summary>
    ''' Runs at the start of a page load and only records navigation state. No markup is built here;
    ''' the net-rating card and the player table come later from returnItems and loadShowStats.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        ' The previous form is saved before the active form is overwritten. Swapping these two
        ' lines would store "Stats" as the last form.
        sLastForm = ModGlobals.sActiveForm
        ' The page is marked active by the exact string Stats, so any comparison against
        ' sActiveForm has to use that same spelling to recognise this page.
        ModGlobals.sActiveForm = "Stats"
        ' Tells the shared card logic to use the CardOrder list that loadShowStats fills with this
        ' roster.
        UseCardOrder = True
    End Sub

    ''' <summary>
    ''' Left empty, so nothing is registered or run when the page's script context is created.
    ''' </summary>
    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    ''' <summary>
    ''' Fills the two header regions once loading has finished. The center shows the league logo,
    ''' when its file exists, followed by the league name, and the right shows the date text. Only
    ''' league-wide data is read here and TeamLoaded is never consulted, so the header looks the
    ''' same whichever team is loaded.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim sText As String
        ' Read once, so both branches of the logo check show the same name text.
        Dim sLoc As String = ModGlobals.League.GetLeagueName
        ' The logo is shown only when its file exists. Otherwise the window shows the league name
        ' alone.
        If ModGlobals.fileExists(ModGlobals.League.GetLogoPath & "assn/" & ModGlobals.League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & ModGlobals.League.GetLeagueLogoPath & "> " & sLoc)
        Else
            ' Without a logo file the region gets the bare league name, with no placeholder image
            ' and no leading space.
            webui.setCenterWindowRegion(sLoc)
        End If
        ' The right region shows whatever text GetToday returns; no formatting is applied here.
        sText = ModGlobals.GetToday
        webui.setRightWindowRegion(sText)
    End Sub

    ''' <summary>
    ''' Nothing is released on close. sColor, sColor2, the roster arrays and iTotalPlayers all keep
    ''' their values on this object.
    ''' </summary>
    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)
    End Sub

    ''' <summary>
    ''' cancel is never set, so this page never blocks its own unload.
    ''' </summary>
    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub

    ''' <summary>
    ''' Fixed background path that does not vary with the team or league colors.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Builds the net-rating card and writes it into #statsshowing. The returned dictionary carries
    ''' only the primary color.
    ''' </summary>
    Function returnItems(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        ' Only the "color" key is ever added, so the caller learns the primary color but nothing
        ' about the card. The card is written into the page directly further down.
        Dim resp As New Dictionary(Of String, Object)
        ' Accumulates the card HTML by repeated string concatenation and is sent to the page in
        ' one call once the markup is complete.
        Dim sRet As String

        ' A blank or single-space value forces a reload of the color. With no team loaded, it
        ' falls back to black.
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            ' TeamLoaded works as a 1-based index into TeamList. A value of 0 or below is treated
            ' as "no team" and leads to the black fallback.
            If ModGlobals.League.TeamLoaded > 0 Then
                ' PrimeColor is an OLE color integer. FromOle turns it into a Color, and ToHtml
                ' turns that into the CSS string stored in sColor. A pure black value therefore
                ' comes out as the name Black rather than a hex code, and that name is what the
                ' selector code tests for.
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(ModGlobals.TeamList.Item(ModGlobals.League.TeamLoaded).PrimeColor))
            Else
                ' #000000 is a hex code, not the name Black. The Black tests in loadShowStats
                ' therefore do not match this fallback, and it reaches LightenColor as it stands.
                sColor = "#000000"
            End If
        End If
        ' This line has no TeamLoaded check of its own, so every call needs a TeamList entry at
        ' the current TeamLoaded. SecondColor goes through the same FromOle and ToHtml conversion,
        ' so it too can come out as a name such as Black.
        sColor2 = ColorTranslator.ToHtml(ColorTranslator.FromOle(ModGlobals.TeamList.Item(ModGlobals.League.TeamLoaded).SecondColor))

        ' The value added is sColor as settled by the block above. The caller therefore receives
        ' the loaded or fallback color, not the blank value that triggered the reload.
        resp.Add("color", sColor)

        ' Receives the formatted rank text. It is filled only after the league loop has compared
        ' every team.
        Dim sRank As String
        ' dOff and dDef first hold the loaded team's two ratings. They are then overwritten for
        ' each other team inside the league loop.
        Dim dOff As Double
        Dim dDef As Double
        ' The loaded team's net rating. It is both the number printed on the card and the bar that
        ' each other team has to beat to push the rank down.
        Dim dNet As Double
        Dim dummyStats As clsTeamStat
        ' TeamStatsList is read with the same TeamLoaded index as TeamList, so the two lists have
        ' to stay aligned team by team.
        dummyStats = ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded)
        ' Division with / always yields a Double in VB. If the possession estimate came out as 0
        ' for a team with games, the rating would therefore be Infinity or NaN rather than an
        ' error.
        If dummyStats.TeamG > 0 Then
            ' Offensive rating is points per 100 possessions, with possessions estimated as FGA
            ' minus offensive rebounds plus turnovers plus 0.4 times FTA. Example: 80 points on 65
            ' FGA, 10 ORB, 12 TOV and 20 FTA gives 65 - 10 + 12 + 8 = 75 possessions, and 80 / 75
            ' * 100 = 106.7.
            dOff = (dummyStats.TeamPoints / ((dummyStats.TeamFGA - dummyStats.TeamOffRebounds + dummyStats.TeamTurnovers) + (0.4 * dummyStats.TeamFTA)))
            ' Multiplying after the division turns points per possession into points per 100
            ' possessions; for example, 1.0667 becomes 106.7.
            dOff = dOff * 100
            ' Defensive rating runs the same estimate on the opponent totals. Net rating is
            ' therefore points scored minus points allowed, each per 100 possessions.
            dDef = (dummyStats.OpponentPoints / ((dummyStats.OpponentFGA - dummyStats.OpponentOffRebounds + dummyStats.OpponentTurnovers) + (0.4 * dummyStats.OpponentFTA)))
            ' Example for the opponent side: 76 points on 64 FGA, 9 ORB, 14 TOV and 15 FTA give 64
            ' - 9 + 14 + 6 = 75 possessions, which is 101.3. Together with the earlier 106.7, the
            ' net rating prints as 5.3.
            dDef = dDef * 100
        Else
            ' A team with no games gets 0 for both ratings, so its net rating shows as 0.0.
            dOff = 0
            dDef = 0
        End If
        ' dNet has to be taken here, before the league loop. The loop reuses dOff and dDef for
        ' every other team, so moving this line below it would rank the league against the last
        ' team's figures instead of the loaded team's.
        dNet = dOff - dDef
        ' Ends as the loaded team's rank and can never be less than 1.
        Dim iCount As Integer
        ' Rank starts at 1 and goes up by one for each other team whose net rating is strictly
        ' higher. Teams tied with the loaded team share the better rank, and teams with no games
        ' are not counted at all.
        iCount = 1
        ' Indexes run from 1 to TeamList.Count, so TeamStatsList needs at least that many entries
        ' at the same indexes.
        For i = 1 To ModGlobals.TeamList.Count
            ' The loaded team is skipped so it never counts against itself. TeamStatsList is read
            ' with the same 1-based index used for TeamList.
            If i <> ModGlobals.League.TeamLoaded Then
                ' Teams with no games are passed over before any division. They neither raise the
                ' rank nor reach a possession count that could be zero.
                If ModGlobals.TeamStatsList.Item(i).TeamG > 0 Then
                    ' Repeats the loaded team's possession formula inline. Both copies have to
                    ' change together, or the card would rank the loaded team against figures
                    ' built a different way.
                    dOff = (ModGlobals.TeamStatsList.Item(i).TeamPoints / ((ModGlobals.TeamStatsList.Item(i).TeamFGA - ModGlobals.TeamStatsList.Item(i).TeamOffRebounds + ModGlobals.TeamStatsList.Item(i).TeamTurnovers) + (0.4 * ModGlobals.TeamStatsList.Item(i).TeamFTA)))
                    dOff = dOff * 100
                    dDef = (ModGlobals.TeamStatsList.Item(i).OpponentPoints / ((ModGlobals.TeamStatsList.Item(i).OpponentFGA - ModGlobals.TeamStatsList.Item(i).OpponentOffRebounds + ModGlobals.TeamStatsList.Item(i).OpponentTurnovers) + (0.4 * ModGlobals.TeamStatsList.Item(i).OpponentFTA)))
                    dDef = dDef * 100
                    ' Example: with the loaded team at 5.0 and other teams at 5.0, 7.2 and -3.1,
                    ' the rank is 2. The tie does not count, and only 7.2 moves the rank.
                    If (dOff - dDef) > dNet Then
                        iCount += 1
                    End If
                End If
            End If
        Next
        ' The rank number is passed through addsuffix, and its result is placed in front of
        ' OVERALL in the card label.
        sRank = addsuffix(iCount)
        ' Only the local reference is cleared; the entry in TeamStatsList is left as it was.
        dummyStats = Nothing

        ' Card shell: a fixed 200 by 150 pixel box with rounded corners and a negative margin. Its
        ' background is sColor passed through LightenColor at 0.15. There is no Black name test at
        ' this point, unlike the selector icons in loadShowStats.
        sRet = "<div class='ui column' style='width:200px; height:150px; border-radius: 10px; margin:-14px; background-color: " & ModGlobals.LightenColor(sColor, 0.15) & "'>"
        sRet = sRet & "<div class='ui one column grid'>"
        sRet = sRet & "<div class='ui column'>"
        ' The header text color is a fixed light gray, independent of both team colors.
        sRet = sRet & "<h5 class='ui header' style='color:#F2F2F4; margin-top:-5px; margin-left:10px'>"
        sRet = sRet & "<i class='chart bar icon'></i>"
        sRet = sRet & "<div class='content'>"
        ' The title text is fixed; the card shows this single rating and its rank, and nothing
        ' else.
        sRet = sRet & "NET RATING"
        sRet = sRet & "</div>"
        sRet = sRet & "</h5>"
        sRet = sRet & "</div>"
        ' The statistic column is pulled up by a negative top margin so that it sits directly
        ' under the header.
        sRet = sRet & "<div class='ui column' style='margin-top:-15px'>"
        sRet = sRet & "<center><div class='ui inverted statistic'>"
        sRet = sRet & "<div class='value'>"
        ' The Format pattern 0.0 rounds to one decimal and keeps a minus sign, so a net rating of
        ' -4.26 shows as -4.3.
        sRet = sRet & Format(dNet, "0.0")
        sRet = sRet & "</div>"
        sRet = sRet & "<div class='label'>"
        ' The rank text is wrapped in parentheses with OVERALL after it, underneath the rating
        ' value.
        sRet = sRet & "(" & sRank & " OVERALL)"
        sRet = sRet & "</div>"
        sRet = sRet & "</div></center>"
        sRet = sRet & "</div>"
        sRet = sRet & "</div>"

        ' The card goes straight into the page, not through the returned dictionary.
        g_webUI.html("#statsshowing", sRet, False)

        ' Returned after the card is already on the page, so the caller only needs the color from
        ' it.
        Return resp
    End Function

    ''' <summary>
    ''' iStatCode 1 gives basic, 2 shooting, 3 advanced, and any other value the miscellaneous
    ''' table. iDisplay 1 gives per game, 2 per 40 minutes and 3 totals. Returns the thead and tbody
    ''' markup without the table tag.
    ''' </summary>
    Function loadShowStats(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        ' Collects the thead and tbody markup that this method returns. The selector icons are
        ' written to the page directly and never pass through this builder.
        Dim sb As New System.Text.StringBuilder
        Dim iStatCode As Integer
        Dim iDisplay As Integer
        Dim iSeason As Integer
        ' The icon colors below come from sColor and sColor2, which returnItems sets on this same
        ' page object.
        iStatCode = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iStatType", Nothing)
        ' Each JS value is converted to Integer on assignment, and a Nothing result becomes 0.
        ' With iDisplay at 0, no display selector is highlighted and only the closing tbody tag is
        ' returned.
        iDisplay = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iStatTime", Nothing)
        iSeason = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iStatSeason", Nothing)
        Dim j As Integer
        ' Four stat-type selectors, with element ids statcat1 to statcat4. At most one of them
        ' takes the secondary color. None does when iStatCode is outside 1 to 4, which includes
        ' the value 0 that still selects the miscellaneous table.
        For j = 1 To 4
            Dim sCat As String
            ' The selected option's icon takes the secondary color, and the rest take the primary
            ' color.
            If iStatCode = j Then
                ' When the color string is the name Black rather than a hex code, a dark gray is
                ' lightened in its place.
                If sColor2 = "Black" Then
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor("#333333", 0.15) & "'></i>"
                Else
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor(sColor2, 0.15) & "'></i>"
                End If
            Else
                If sColor = "Black" Then
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor("#333333", 0.15) & "'></i>"
                Else
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor(sColor, 0.15) & "'></i>"
                End If
            End If
            ' The label text follows the icon inside a content div. j only runs from 1 to 4, so
            ' each label in the chain below is used exactly once per call.
            sCat = sCat & "<div class='content'>"
            If j = 1 Then
                sCat = sCat & "Basic Stats"
            ElseIf j = 2 Then
                sCat = sCat & "Shooting Stats"
            ElseIf j = 3 Then
                sCat = sCat & "Advanced Stats"
            ElseIf j = 4 Then
                sCat = sCat & "Miscellaneous Stats"
            End If
            sCat = sCat & "</div>"
            ' Written through g_webUI rather than the webui argument, with the element id built
            ' from the loop index. The page therefore has to contain statcat1 through statcat4.
            g_webUI.html("#statcat" & j, sCat, False)
        Next
        ' Display-mode selectors stattime1 to stattime3, colored by the same rule as the stat
        ' types but tested against iDisplay.
        For j = 1 To 3
            Dim sCat As String
            If iDisplay = j Then
                If sColor2 = "Black" Then
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor("#333333", 0.15) & "'></i>"
                Else
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor(sColor2, 0.15) & "'></i>"
                End If
            Else
                If sColor = "Black" Then
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor("#333333", 0.15) & "'></i>"
                Else
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor(sColor, 0.15) & "'></i>"
                End If
            End If
            sCat = sCat & "<div class='content'>"
            If j = 1 Then
                sCat = sCat & "Per Game"
            ElseIf j = 2 Then
                ' This label matches the perNumber scale of 40 that the iDisplay 2 branch below
                ' uses for its per-40 columns.
                sCat = sCat & "Per 40 Minutes"
            ElseIf j = 3 Then
                sCat = sCat & "Stat Totals"
            End If
            sCat = sCat & "</div>"
            ' Uses the same id pattern as the stat types, so the page needs stattime1 to
            ' stattime3.
            g_webUI.html("#stattime" & j, sCat, False)
        Next
        ' Season selectors statseason1 to statseason3. Only 1 and 2 have labels, so statseason3
        ' gets an icon with an empty content div. When iSeason is 3, that unlabelled selector is
        ' the highlighted one and the table reads TourneyStatsList.
        For j = 1 To 3
            Dim sCat As String
            If iSeason = j Then
                If sColor2 = "Black" Then
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor("#333333", 0.15) & "'></i>"
                Else
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor(sColor2, 0.15) & "'></i>"
                End If
            Else
                If sColor = "Black" Then
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor("#333333", 0.15) & "'></i>"
                Else
                    sCat = "<i class='caret square right icon' style='color:" & ModGlobals.LightenColor(sColor, 0.15) & "'></i>"
                End If
            End If
            sCat = sCat & "<div class='content'>"
            If j = 1 Then
                ' Label 1 pairs with iSeason 1, the only value that reads CurrentStatsList.
                sCat = sCat & "Regular Season"
            ElseIf j = 2 Then
                ' Label 2 pairs with TourneyStatsList, which every iSeason value other than 1
                ' reads.
                sCat = sCat & "Postseason"
            End If
            sCat = sCat & "</div>"
            g_webUI.html("#statseason" & j, sCat, False)
        Next
        ' Runs before the fill loop below, which writes CardOrder from index 1 up to NumPlayers.
        Call ClearCardOrder()
        ' Every slot is cleared first, so the intPIDs(j) > 0 checks skip slots the current roster
        ' does not fill. The roster must not exceed 15 players.
        For j = 1 To 15
            intPIDs(j) = 0
            ' Unfilled slots keep 100 as their position code. Filled slots are overwritten with
            ' the player's Position in the loop below.
            intPos(j) = 100
        Next
        ' iTotalPlayers bounds every row loop below.
        iTotalPlayers = ModGlobals.TeamList.Item(League.TeamLoaded).NumPlayers
        ' The loop is bounded by NumPlayers directly rather than by iTotalPlayers, but both hold
        ' the same count at this point.
        For j = 1 To ModGlobals.TeamList.Item(League.TeamLoaded).NumPlayers
            ' GetCurrentPlayers(j) sets the roster order. intPIDs, intPos, CardOrder and the table
            ' rows all follow it slot by slot.
            intPIDs(j) = ModGlobals.TeamList.Item(League.TeamLoaded).GetCurrentPlayers(j)
            ' Reads PlayerList at the id that was just stored, so every roster id returned above
            ' needs a PlayerList entry.
            intPos(j) = ModGlobals.PlayerList.Item(intPIDs(j)).Position
            ' The card order follows the same roster order as the table rows.
            CardOrder(j) = intPIDs(j)
        Next
        Dim playerstats As clsStat
        Dim sName As String
        ' DummyStatsList is not declared in this method, so the season list chosen on the next
        ' line stays assigned to it after the method returns.
        DummyStatsList = Nothing
        ' Only iSeason 1 reads the regular-season list. Every other value reads TourneyStatsList.
        If iSeason = 1 Then DummyStatsList = CurrentStatsList Else DummyStatsList = TourneyStatsList
        '---------------------------------- PER GAME ----------------------------------
        If iDisplay = 1 Then
            ' Per-game basic table. Some cells come from averages already kept on the stat record
            ' (MPG, ORPG, dRPG, RPG, APG, SPG, BPG, TOPG and PPG). Others are totals divided by G
            ' here (FGM, FGA, 3PM, 3PA, FTM, FTA and fouls).
            If iStatCode = 1 Then
                ' 23 header cells. The computed row and the zero row below each have to emit 23
                ' cells in this order, or the columns and their sort keys shift.
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>GP</th><th>GS</th><th>MIN</th><th>FGM</th><th>FGA</th><th>FG%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>ORB</th><th>DRB</th><th>TRB</th><th>AST</th><th>STL</th><th>BLK</th><th>TOV</th><th>PF</th><th>PTS</th></tr></thead>")
                sb.Append("<tbody>")
                ' Rows are emitted in roster order. Any reordering happens on the page through the
                ' data-sort keys.
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        ' The stat list is indexed by player id, not by roster slot, so PlayerList
                        ' and the stat list are both reached through intPIDs(j).
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        ' Every table builds the name the same way: first and last name, the class
                        ' year in brackets, then markers.
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        ' Redshirt in use and active adds a red shirt icon. Redshirt used but not
                        ' active adds "- (R)" inside the brackets. Otherwise only the year is
                        ' shown.
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                ' The bracket text is the year, two spaces, a dash and (R),
                                ' exactly as concatenated here. Every table repeats this same
                                ' text.
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        ' Injured players get a tooltip wrapped around the name, with the injury
                        ' name, an effect percentage and the days still to go.
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            ' Injury IDs below 55 get the injured icon, and 55 or higher get the
                            ' slashed icon.
                            If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID < 55 Then
                                ' Only this per-game basic table splits further. InjuryCode 4 or
                                ' less shows the effect percentage. Above 4, it shows OUT once
                                ' TimeInjured / InjuryLength reaches 0.1, and the effect
                                ' percentage otherwise.
                                If ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID).InjuryCode <= 4 Then
                                    ' The percentage is half of EffEndurance plus half of
                                    ' EffScoring, each cut to a whole number by Int. Example: 70
                                    ' and 85 give 35 + 42 = 77.
                                    sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                                ElseIf ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured / ModGlobals.PlayerList.Item(intPIDs(j)).InjuryLength >= 0.1 Then
                                    ' Example: TimeInjured 3 against an InjuryLength of 20 gives
                                    ' 0.15, so the tooltip says OUT. A TimeInjured of 1 gives
                                    ' 0.05, and the effect percentage shows instead. Both values
                                    ' come from the player record, and the division is done in
                                    ' Double.
                                    sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID).GetInjuryName & " (OUT - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                                Else
                                    ' Same tooltip text and icon as the branch for InjuryCode 4 or
                                    ' less; only the OUT case above differs.
                                    sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                                End If
                            Else
                                ' IDs of 55 or more always show the effect percentage, with no OUT
                                ' case, and only the icon differs from the branch above.
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        ' The G > 0 guard protects the per-game divisions. A player with no games
                        ' still gets a row of zeros so the roster stays complete.
                        If playerstats.G > 0 Then
                            ' POS sorts by the numeric position and PLAYER by last name, through
                            ' the data-sort keys. The playerID on the link identifies which player
                            ' was clicked.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & Format(playerstats.G, "0") & "</td><td>" & Format(playerstats.GS, "0") & "</td><td>" & Format(playerstats.MPG, "0.0") & "</td><td>" & Format((playerstats.FGM / playerstats.G), "0.0") & "</td><td>" & Format((playerstats.FGA / playerstats.G), "0.0") & "</td><td>" & Format(playerstats.FGPct, ".000") & "</td><td>" & Format((playerstats.FG3PM / playerstats.G), "0.0") & "</td><td>" & Format((playerstats.FG3PA / playerstats.G), "0.0") & "</td><td>" & Format(playerstats.FG3PPct, ".000") & "</td><td>" & Format((playerstats.FTM / playerstats.G), "0.0") & "</td><td>" & Format((playerstats.FTA / playerstats.G), "0.0") & "</td><td>" & Format(playerstats.FTPct, ".000") & "</td><td>" & Format(playerstats.ORPG, "0.0") & "</td><td>" & Format(playerstats.dRPG, "0.0") & "</td><td>" & Format(playerstats.RPG, "0.0") & "</td><td>" & Format(playerstats.APG, "0.0") & "</td><td>" & Format(playerstats.SPG, "0.0") & "</td><td>" & Format(playerstats.BPG, "0.0") & "</td><td>" & Format(playerstats.TOPG, "0.0") & "</td><td>" & Format(playerstats.Fouls / playerstats.G, "0.0") & "</td><td>" & Format(playerstats.PPG, "0.0") & "</td></tr>")
                        Else
                            ' Fixed zero row for a player with no games. GP and GS show 0, the
                            ' three percentages .000, and every other cell 0.0, matching the
                            ' formats of the computed row.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>0</td><td>0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                        End If
                        ' Clears the local reference before the next slot; the list entry itself
                        ' stays as it was.
                        playerstats = Nothing
                    End If
                Next
            ElseIf iStatCode = 2 Then
                ' Shooting columns are all ratios, so this table shows the same numbers in the
                ' per-game, per-40 and totals modes.
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>2PA</th><th>0-3A</th><th>3-10A</th><th>10-16A</th><th>16-3PA</th><th>3PA</th><th>2P%</th><th>0-3%</th><th>3-10%</th><th>10-16%</th><th>16-3P%</th><th>3P%</th></tr></thead>")
                ' Each table branch opens tbody itself. The closing tag is appended once, after
                ' all the branches.
                sb.Append("<tbody>")
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            ' The injury id is read once here. This table and every later one skip
                            ' the InjuryCode and OUT split of the per-game basic table, so they
                            ' always show the effect percentage.
                            Dim iInjury As Integer = ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID
                            If iInjury < 55 Then
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                            Else
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        ' The FGA guard protects every share division below. A player with no
                        ' field goal attempts gets an all-.000 row.
                        If playerstats.FGA > 0 Then
                            ' Index 0 of these arrays is never used. Slots 1 to 6 follow the
                            ' column order: PERX holds the attempt shares 2PA through 3PA, and
                            ' dTemp2 holds the percentages 2P% through 3P%.
                            Dim PERX(6) As Double
                            Dim sPERX(6) As String
                            Dim dTemp2(6) As Double
                            Dim sTemp2(6) As String
                            ' The 3PA share is taken first. The 2PA share is then its complement,
                            ' so the two always add to 1.
                            PERX(6) = playerstats.FG3PA / playerstats.FGA
                            PERX(1) = 1 - PERX(6)
                            ' Shot location 16 feeds the 0-3A column.
                            PERX(2) = playerstats.GetFGLocA(16) / playerstats.FGA
                            ' Locations 12, 13 and 15 feed the 3-10A column.
                            PERX(3) = (playerstats.GetFGLocA(12) + playerstats.GetFGLocA(13) + playerstats.GetFGLocA(15)) / playerstats.FGA
                            ' Locations 8 through 11 feed the 10-16A column.
                            PERX(4) = (playerstats.GetFGLocA(8) + playerstats.GetFGLocA(9) + playerstats.GetFGLocA(10) + playerstats.GetFGLocA(11)) / playerstats.FGA
                            ' The 16-3PA share is whatever the 2PA share has left after the three
                            ' nearer bands, not a sum of locations. Example: 200 FGA with 50
                            ' threes, 60 at location 16, 30 at 12/13/15 and 20 at 8-11 gives .750,
                            ' .300, .150, .100 and .200.
                            PERX(5) = PERX(1) - PERX(2) - PERX(3) - PERX(4)
                            ' The Format pattern .000 drops the leading zero, so 0.25 shows as
                            ' .250, while a full share of 1 shows as 1.000.
                            For k = 1 To 6
                                sPERX(k) = Format(PERX(k), ".000")
                            Next
                            ' Every band's percentage falls back to 0 when that band has no
                            ' attempts, so a player with only threes shows .000 for 2P%.
                            If (playerstats.FGA - playerstats.FG3PA) > 0 Then
                                ' Two-point percentage is makes minus made threes, over attempts
                                ' minus three-point attempts. Example: 90 FGM with 20 3PM on 200
                                ' FGA with 50 3PA gives 70 / 150 = .467.
                                dTemp2(1) = (playerstats.FGM - playerstats.FG3PM) / (playerstats.FGA - playerstats.FG3PA)
                            Else
                                dTemp2(1) = 0
                            End If
                            If playerstats.GetFGLocA(16) > 0 Then
                                ' Example: 36 makes on 60 attempts at location 16 give .600.
                                dTemp2(2) = (playerstats.GetFGLocM(16) / playerstats.GetFGLocA(16))
                            Else
                                dTemp2(2) = 0
                            End If
                            If (playerstats.GetFGLocA(12) + playerstats.GetFGLocA(13) + playerstats.GetFGLocA(15)) > 0 Then
                                ' Makes and attempts from the three locations are summed before
                                ' dividing, so a busy location weighs more than a quiet one. For
                                ' example, 10 of 20 plus 2 of 10 gives 12 / 30 = .400, not the
                                ' .350 that an average of the two rates would give.
                                dTemp2(3) = (playerstats.GetFGLocM(12) + playerstats.GetFGLocM(13) + playerstats.GetFGLocM(15)) / (playerstats.GetFGLocA(12) + playerstats.GetFGLocA(13) + playerstats.GetFGLocA(15))
                            Else
                                dTemp2(3) = 0
                            End If
                            If (playerstats.GetFGLocA(8) + playerstats.GetFGLocA(9) + playerstats.GetFGLocA(10) + playerstats.GetFGLocA(11)) > 0 Then
                                dTemp2(4) = (playerstats.GetFGLocM(8) + playerstats.GetFGLocM(9) + playerstats.GetFGLocM(10) + playerstats.GetFGLocM(11)) / (playerstats.GetFGLocA(8) + playerstats.GetFGLocA(9) + playerstats.GetFGLocA(10) + playerstats.GetFGLocA(11))
                            Else
                                dTemp2(4) = 0
                            End If
                            ' The 16-3P% column is made from locations 6 and 7.
                            If (playerstats.GetFGLocA(6) + playerstats.GetFGLocA(7)) > 0 Then
                                ' The 16-3PA share above is a remainder of the two-point share,
                                ' while this percentage uses locations 6 and 7 alone. The share
                                ' and the percentage for this band are therefore built from
                                ' different inputs.
                                dTemp2(5) = (playerstats.GetFGLocM(6) + playerstats.GetFGLocM(7)) / (playerstats.GetFGLocA(6) + playerstats.GetFGLocA(7))
                            Else
                                dTemp2(5) = 0
                            End If
                            ' 3P% comes straight from FG3PPct rather than from the location
                            ' counts.
                            dTemp2(6) = playerstats.FG3PPct
                            ' Uses the same .000 formatting as the shares, so a 0 fallback prints
                            ' as .000.
                            For k = 1 To 6
                                sTemp2(k) = Format(dTemp2(k), ".000")
                            Next
                            ' 14 cells in header order: POS, PLAYER, the six shares and then the
                            ' six percentages.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & sPERX(1) & "</td><td>" & sPERX(2) & "</td><td>" & sPERX(3) & "</td><td>" & sPERX(4) & "</td><td>" & sPERX(5) & "</td><td>" & sPERX(6) & "</td><td>" & sTemp2(1) & "</td><td>" & sTemp2(2) & "</td><td>" & sTemp2(3) & "</td><td>" & sTemp2(4) & "</td><td>" & sTemp2(5) & "</td><td>" & sTemp2(6) & "</td></tr>")
                        Else
                            ' Zero row for a player without field goal attempts. Free throws alone
                            ' do not move a player out of this row.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td></tr>")
                        End If
                        playerstats = Nothing
                    End If
                Next
            ElseIf iStatCode = 3 Then
                ' 17 header cells. The computed row carries its 15 values after POS and PLAYER in
                ' this order, and the zero row below also has 17 cells.
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>ON</th><th>OFF</th><th>NET</th><th>PER</th><th>TS%</th><th>EFG%</th><th>ORB%</th><th>DRB%</th><th>TRB%</th><th>AST%</th><th>STL%</th><th>BLK%</th><th>TO%</th><th>A/TO</th><th>USG%</th></tr></thead>")
                sb.Append("<tbody>")
                Dim TmpTeam As clsTeamStat
                Dim dFT As Double
                ' The team totals are read once here for the possession estimate. The per-player
                ' formulas below fetch team figures from TeamStatsList again directly.
                TmpTeam = ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded)
                dFT = 0
                ' Worked example for one side of the estimate below: 1800 FGA, 500 FTA, 800 FGM,
                ' 300 ORB against 700 opposing DRB, and 400 TOV give 1800 + 200 - 1.07 * 0.3 *
                ' 1000 + 400 = 2079. dFT is the mean of the team side and the opponent side.
                If TmpTeam.TeamG > 0 Then
                    ' Possession estimate averaged over the opponent side and the team side. Each
                    ' side is FGA plus 0.4 times FTA, minus 1.07 times an offensive-rebound share
                    ' times missed field goals, plus turnovers. With no team games it stays 0.
                    dFT = 0.5 * ((TmpTeam.OpponentFGA + 0.4 * TmpTeam.OpponentFTA - 1.07 * (TmpTeam.OpponentOffRebounds / (TmpTeam.OpponentOffRebounds + TmpTeam.TeamDefRebounds)) * (TmpTeam.OpponentFGA - TmpTeam.OpponentFGM) + TmpTeam.OpponentTurnovers) + (TmpTeam.TeamFGA + 0.4 * TmpTeam.TeamFTA - 1.07 * (TmpTeam.TeamOffRebounds / (TmpTeam.TeamOffRebounds + TmpTeam.OpponentDefRebounds)) * (TmpTeam.TeamFGA - TmpTeam.TeamFGM) + TmpTeam.TeamTurnovers))
                End If
                ' Drops only the local reference. dFT keeps its value and is shared by every row
                ' of this table.
                TmpTeam = Nothing
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        ' Per-row locals. dTPPG and dTPFPG hold the ON and OFF figures, and
                        ' dTOnOff is their difference. The String variables hold cell text that is
                        ' already formatted, and dTNET holds the sort key for the PER cell.
                        Dim dTPPG As Double
                        Dim dTPFPG As Double
                        Dim dTOnOff As Double
                        Dim dTFGA As String
                        Dim dTEFG As String
                        Dim dTORP As String
                        Dim dTDRP As String
                        Dim dTRPP As String
                        Dim dTSP As String
                        Dim dTBP As String
                        Dim dTTOP As String
                        Dim dTATO As String
                        ' Declared Double although it only receives Format results, so each string
                        ' is turned back into a number on assignment. It is later printed with the
                        ' default conversion, so a ratio formatted as 2.0 shows in the cell as 2.
                        Dim dTOA As Double
                        Dim dTPER As String
                        Dim dTUSG As String
                        Dim dTNET As Double
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            Dim iInjury As Integer = ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID
                            If iInjury < 55 Then
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                            Else
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        ' The G > 0 guard protects the minutes-per-game and per-game divisions
                        ' below. Players without games get a fixed zero row.
                        If playerstats.G > 0 Then
                            ' numPers and dPPQ serve only the PER calculation. teamMinutes comes
                            ' from TeamStatsList, which is read the same way whichever season list
                            ' supplies the player rows.
                            Dim numPers As Double
                            Dim dPPQ As Double
                            Dim teamMinutes As Integer
                            ' Team minutes are TeamG * 240, so teamMinutes / 5 equals TeamG * 48.
                            ' Example: 30 games give 7200 and 1440. The percentage stats below all
                            ' scale a player's share by this figure over his own minutes.
                            teamMinutes = ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamG * 240
                            ' TS% and the value under EFG% both need shot attempts. The inner FGA
                            ' test lets a player with free throws only still get a TS% value,
                            ' while the other cell shows .000.
                            If playerstats.FGA > 0 Or playerstats.FTA > 0 Then
                                ' Despite its name, dTFGA holds (FGM + 0.5 * 3PM) / FGA, and it is
                                ' written under the EFG% header. Example: 110 FGM with 30 threes
                                ' on 220 FGA gives 125 / 220 = .568.
                                If playerstats.FGA > 0 Then dTFGA = Format((playerstats.FGM + (0.5 * playerstats.FG3PM)) / playerstats.FGA, ".000") Else dTFGA = ".000"
                                ' Despite its name, dTEFG holds points / (2 * (FGA + 0.44 * FTA)),
                                ' and it is written under the TS% header. Example: 300 points on
                                ' 220 FGA and 50 FTA gives 300 / 484 = .620.
                                dTEFG = Format(playerstats.Points / (2 * (playerstats.FGA + (playerstats.FTA * 0.44))), ".000")
                            Else
                                ' With no attempts of either kind, both shooting cells show .000.
                                dTFGA = ".000"
                                dTEFG = ".000"
                            End If
                            ' This wider test also admits players who have assists or turnovers
                            ' but no attempts. For such a player with turnovers, TO% is turnovers
                            ' over turnovers, which is 100.0.
                            If playerstats.FGA > 0 Or playerstats.FTA > 0 _
                                Or playerstats.Assists > 0 _
                                Or playerstats.Turnovers > 0 _
                                Then
                                ' This value feeds the AST% column. It is assists over the team
                                ' field goals made while the player was on the floor, minus his
                                ' own. Example: 120 assists, 600 of 1440 minutes and 900 team FGM
                                ' give 0.4167 * 900 - 90 = 285, and 12000 / 285 = 42.1.
                                dTATO = Format((playerstats.Assists * 100) / (((playerstats.Minutes) / (teamMinutes / 5)) * ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamFGM - playerstats.FGM), "0.0")
                                ' STL% divides by the possession estimate dFT, scaled by the
                                ' player's share of team minutes.
                                dTSP = Format((playerstats.Steals * (teamMinutes / 5) * 100) / (playerstats.Minutes * dFT), "0.0")
                                ' BLK% measures blocks against the opponent's two-point attempts
                                ' only, meaning opponent FGA minus opponent 3PA.
                                dTBP = Format((playerstats.Blocks * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentFGA - ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentFG3PA)), "0.0")
                                ' TO% is turnovers per 100 of the player's own plays (FGA + 0.44 *
                                ' FTA + TOV). Unlike the other rates, it is not scaled by minutes.
                                dTTOP = Format(((playerstats.Turnovers * 100) / ((playerstats.FGA + (playerstats.FTA * 0.44)) + playerstats.Turnovers)), "0.0")
                                ' ORB% is offensive rebounds over all offensive-board chances
                                ' while on the floor. Example: 40 ORB in 600 minutes, with 1440
                                ' game minutes and 1200 team ORB plus opponent DRB, gives 40 *
                                ' 1440 * 100 / (600 * 1200) = 8.0.
                                dTORP = Format((playerstats.ORebs * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamOffRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentDefRebounds)), "0.0")
                                ' DRB% mirrors ORB%, with the team's defensive boards plus the
                                ' opponent's offensive boards as the chances. Example: 120 DRB in
                                ' 600 of 1440 minutes with 1500 chances gives 120 * 1440 * 100 /
                                ' (600 * 1500) = 19.2.
                                dTDRP = Format((playerstats.DRebs * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamDefRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentOffRebounds)), "0.0")
                                ' TRB% divides by the rebounds of both teams on both ends, summed
                                ' over the four team and opponent totals.
                                dTRPP = Format(((playerstats.ORebs + playerstats.DRebs) * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamOffRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamDefRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentOffRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentDefRebounds)), "0.0")
                                ' USG% is the player's plays (FGA + 0.44 * FTA + TOV) over the
                                ' team's plays while he was on the floor, in percent.
                                dTUSG = Format((((playerstats.FGA + (0.44 * playerstats.FTA) + playerstats.Turnovers) * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamFGA + (0.44 * ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamFTA) + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamTurnovers))), "0.0")
                                ' This value feeds A/TO. With no turnovers the ratio would divide
                                ' by zero, so the per-game table shows assists per game in its
                                ' place.
                                If playerstats.Turnovers > 0 Then
                                    ' Example: 60 assists and 25 turnovers give 2.4.
                                    dTOA = Format(playerstats.Assists / playerstats.Turnovers, "0.0")
                                Else
                                    dTOA = Format(playerstats.Assists / playerstats.G, "0.0")
                                End If
                                ' PER is only computed past 500 minutes or at 6.1 minutes per game
                                ' or more. Below that the cell shows N/A.
                                If playerstats.Minutes > 500 Or playerstats.Minutes / playerstats.G >= 6.1 Then
                                    ' Weighted linear sum of counting stats. Made shots, steals,
                                    ' threes, free throws, blocks, rebounds and assists add to it.
                                    ' Fouls, missed free throws and missed field goals subtract
                                    ' from it.
                                    numPers = playerstats.FGM * 85.91 _
                                        + (playerstats.Steals * 53.897) _
                                        + (playerstats.FG3PM * 51.757) _
                                        + (playerstats.FTM * 46.845) _
                                        + (playerstats.Blocks * 39.19) _
                                        + (playerstats.ORebs * 39.19) _
                                        + (playerstats.DRebs * 14.707) _
                                        + (playerstats.Assists * 34.677) _
                                        - (playerstats.Fouls * 17.174) _
                                        - ((playerstats.FTA - playerstats.FTM) * 20.091) _
                                        - ((playerstats.FGA - playerstats.FGM) * 39.19)
                                    ' Turnovers are subtracted with the same weight that steals
                                    ' add.
                                    numPers = numPers - (playerstats.Turnovers * 53.897)
                                    ' The sum is divided by minutes played, so PER here is a
                                    ' per-minute figure with no further league scaling.
                                    dPPQ = numPers * (1 / playerstats.Minutes)
                                    ' The displayed PER is rounded to one decimal, and the
                                    ' unrounded value goes to dTNET on the next line.
                                    dTPER = Format(dPPQ, "0.0")
                                    ' dTNET keeps full precision, so the PER column sorts by the
                                    ' exact value rather than by the rounded text.
                                    dTNET = dPPQ
                                Else
                                    dTPER = "N/A"
                                    ' Players below the minutes gate sort as -10 in the PER
                                    ' column, which places them under any qualifying player with a
                                    ' low PER.
                                    dTNET = -10
                                End If
                            Else
                                ' Reached by players with games but no FGA, FTA, assists or
                                ' turnovers. PER shows 0.0 here rather than N/A, whatever their
                                ' minutes.
                                dTATO = "0.0"
                                dTSP = "0.0"
                                dTBP = "0.0"
                                dTTOP = "0.0"
                                dTORP = "0.0"
                                dTDRP = "0.0"
                                dTRPP = "0.0"
                                dTPER = "0.0"
                                dTUSG = "0.0"
                                dTOA = "0.0"
                                ' Players with games but no shots, assists or turnovers show zeros
                                ' throughout and sort as 0 in the PER column.
                                dTNET = 0
                            End If
                            ' The ON value is OnFloor per game divided by minutes per game, times
                            ' 40. Example: 150 OnFloor over 10 games with 300 minutes gives 15 /
                            ' 30 * 40 = 20.0.
                            dTPPG = playerstats.OnFloor / playerstats.G / (playerstats.Minutes / playerstats.G) * 40
                            ' The OFF value is OffFloor per game spread over the rest of a
                            ' 40-minute game. Example: 40 OffFloor over 10 games at 30 minutes per
                            ' game gives 4 / 10 * 40 = 16.0, for a net of 4.0.
                            dTPFPG = playerstats.OffFloor / playerstats.G / (40 - playerstats.Minutes / playerstats.G) * 40
                            ' NET is ON minus OFF, and both are already scaled to 40 minutes.
                            dTOnOff = dTPPG - dTPFPG
                            ' One cell per header, in order. Apart from POS and PLAYER, only the
                            ' PER cell carries a data-sort key, and that key is taken from dTNET.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & Format(dTPPG, "0.0") _
                           & "</td><td>" & Format(dTPFPG, "0.0") _
                           & "</td><td>" & Format(dTOnOff, "0.0") _
                           & "</td><td data-sort=" & dTNET & ">" & dTPER _
                           & "</td><td>" & dTEFG _
                           & "</td><td>" & dTFGA _
                           & "</td><td>" & dTORP _
                           & "</td><td>" & dTDRP _
                           & "</td><td>" & dTRPP _
                           & "</td><td>" & dTATO _
                           & "</td><td>" & dTSP _
                           & "</td><td>" & dTBP _
                           & "</td><td>" & dTTOP _
                           & "</td><td>" & dTOA _
                           & "</td><td>" & dTUSG _
                           & "</td></tr>")
                        Else
                            ' Zero row for players with no games. Its PER cell gets data-sort=0,
                            ' the same key a player with games but no activity receives.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>0.0</td><td>0.0</td><td>0.0</td><td data-sort=0>0.0</td><td>.000</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                        End If
                        playerstats = Nothing
                    End If
                Next
            Else
                ' 14 header cells for the miscellaneous table; both the computed row and the zero
                ' row emit the same count.
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>DRVS</th><th>DRVF</th><th>STP%</th><th>TOFC</th><th>PTAL</th><th>SHTF</th><th>PA/SF</th><th>TCHS</th><th>TO/TCH</th><th>A/TCH</th><th>CHRG</th><th>TECH</th></tr></thead>")
                sb.Append("<tbody>")
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            Dim iInjury As Integer = ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID
                            If iInjury < 55 Then
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                            Else
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        ' Only Minutes is checked here, but the per-game columns divide by G. They
                        ' rely on any player with minutes also having at least one game.
                        If playerstats.Minutes > 0 Then
                            Dim dDriveDefense As String
                            Dim dPD As String
                            Dim dTO As String
                            Dim dAS As String
                            ' Drive stop rate is drives stopped over drives faced, with .000 when
                            ' none were faced.
                            If playerstats.DrivesFaced > 0 Then
                                ' Example: 18 drives stopped out of 40 faced give .450.
                                dDriveDefense = Format((playerstats.DrivesStopped / playerstats.DrivesFaced), ".000")
                            Else
                                dDriveDefense = ".000"
                            End If
                            If playerstats.ShotsFaced > 0 Then
                                ' Points allowed per shot faced is shown to two decimals, with
                                ' 0.00 when no shots were faced.
                                dPD = Format((playerstats.PointsAllowed / playerstats.ShotsFaced), "0.00")
                            Else
                                dPD = "0.00"
                            End If
                            ' Turnovers and assists per touch. With no touches, both show 0.0.
                            If playerstats.Touches > 0 Then
                                ' Example: 30 turnovers and 90 assists on 1200 touches give .025
                                ' and .075.
                                dTO = Format((playerstats.Turnovers / playerstats.Touches), ".000")
                                dAS = Format((playerstats.Assists / playerstats.Touches), ".000")
                            Else
                                ' The no-touch fallback is 0.0, not .000. These two cells
                                ' therefore differ in format from computed values in the same
                                ' column.
                                dTO = "0.0"
                                dAS = "0.0"
                            End If
                            ' In per-game mode every counting column is divided by G, and the
                            ' three ratio cells sit at their header positions unchanged.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & Format((playerstats.DrivesStopped / playerstats.G), "0.0") & "</td><td>" & Format((playerstats.DrivesFaced / playerstats.G), "0.0") & "</td><td>" & dDriveDefense & "</td><td>" & Format((playerstats.TOForced / playerstats.G), "0.0") & "</td><td>" & Format((playerstats.PointsAllowed / playerstats.G), "0.0") & "</td><td>" & Format((playerstats.ShotsFaced / playerstats.G), "0.0") & "</td><td>" & dPD & "</td><td>" & Format((playerstats.Touches / playerstats.G), "0.0") & "</td><td>" & dTO & "</td><td>" & dAS & "</td><td>" & Format((playerstats.Charges / playerstats.G), "0.0") & "</td><td>" & Format((playerstats.Techs / playerstats.G), "0.0") & "</td></tr>")
                        Else
                            ' Zero row for players without minutes. STP% keeps the .000 form,
                            ' while every other cell shows 0.0.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                        End If
                        playerstats = Nothing
                    End If
                Next
            End If
            '---------------------------------- PER 40 MINUTES ----------------------------------
        ElseIf iDisplay = 2 Then
            ' Scale for every per-40 column in this branch.
            Dim perNumber As Integer = 40
            ' Per-40 basic table. FG%, 3P% and FT% are the stored percentages, the same as in the
            ' per-game table.
            If iStatCode = 1 Then
                ' Same 23 columns, in the same order, as the per-game basic table.
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>GP</th><th>GS</th><th>MIN</th><th>FGM</th><th>FGA</th><th>FG%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>ORB</th><th>DRB</th><th>TRB</th><th>AST</th><th>STL</th><th>BLK</th><th>TOV</th><th>PF</th><th>PTS</th></tr></thead>")
                sb.Append("<tbody>")
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            Dim iInjury As Integer = ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID
                            If iInjury < 55 Then
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                            Else
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        ' The Minutes guard protects the per-40 divisions. A player with no
                        ' minutes gets a zero row.
                        If playerstats.Minutes > 0 Then
                            ' MIN stays minutes per game, and GP and GS stay counts. Counting
                            ' stats are scaled by minutes (stat / Minutes * 40), and the per-game
                            ' ones by stat / MPG * 40. Example: 12.0 PPG at 30.0 MPG becomes 16.0.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & Format(playerstats.G, "0") & "</td><td>" & Format(playerstats.GS, "0") & "</td><td>" & Format(playerstats.MPG, "0.0") & "</td><td>" & Format(((playerstats.FGM / playerstats.Minutes) * perNumber), "0.0") & "</td><td>" & Format(((playerstats.FGA / playerstats.Minutes) * perNumber), "0.0") & "</td><td>" & Format(playerstats.FGPct, ".000") & "</td><td>" & Format(((playerstats.FG3PM / playerstats.Minutes) * perNumber), "0.0") & "</td><td>" & Format(((playerstats.FG3PA / playerstats.Minutes) * perNumber), "0.0") & "</td><td>" & Format(playerstats.FG3PPct, ".000") & "</td><td>" & Format(((playerstats.FTM / playerstats.Minutes) * perNumber), "0.0") & "</td><td>" & Format(((playerstats.FTA / playerstats.Minutes) * perNumber), "0.0") & "</td><td>" & Format(playerstats.FTPct, ".000") & "</td><td>" & Format(((playerstats.ORPG / playerstats.MPG) * perNumber), "0.0") & "</td><td>" & Format(((playerstats.dRPG / playerstats.MPG) * perNumber), "0.0") & "</td><td>" & Format(((playerstats.RPG / playerstats.MPG) * perNumber), "0.0") & "</td><td>" & Format(((playerstats.APG / playerstats.MPG) * perNumber), "0.0") & "</td><td>" & Format(((playerstats.SPG / playerstats.MPG) * perNumber), "0.0") & "</td><td>" & Format(((playerstats.BPG / playerstats.MPG) * perNumber), "0.0") & "</td><td>" & Format(((playerstats.TOPG / playerstats.MPG) * perNumber), "0.0") & "</td><td>" & Format(((playerstats.Fouls / playerstats.Minutes) * perNumber), "0.0") & "</td><td>" & Format(((playerstats.PPG / playerstats.MPG) * perNumber), "0.0") & "</td></tr>")
                        Else
                            ' Used whenever minutes are 0, even for a player who has games, so GP
                            ' and GS then show 0 as well.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>0</td><td>0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                        End If
                        playerstats = Nothing
                    End If
                Next
            ElseIf iStatCode = 2 Then
                ' Same shooting header and row logic as the per-game table. Any change to the
                ' shares or percentages has to be repeated in all three display modes.
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>2PA</th><th>0-3A</th><th>3-10A</th><th>10-16A</th><th>16-3PA</th><th>3PA</th><th>2P%</th><th>0-3%</th><th>3-10%</th><th>10-16%</th><th>16-3P%</th><th>3P%</th></tr></thead>")
                sb.Append("<tbody>")
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            Dim iInjury As Integer = ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID
                            If iInjury < 55 Then
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                            Else
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        ' The FGA guard protects the share divisions, as it does in the per-game
                        ' shooting table.
                        If playerstats.FGA > 0 Then
                            Dim PERX(6) As Double
                            Dim sPERX(6) As String
                            Dim dTemp2(6) As Double
                            Dim sTemp2(6) As String
                            PERX(6) = playerstats.FG3PA / playerstats.FGA
                            PERX(1) = 1 - PERX(6)
                            PERX(2) = playerstats.GetFGLocA(16) / playerstats.FGA
                            PERX(3) = (playerstats.GetFGLocA(12) + playerstats.GetFGLocA(13) + playerstats.GetFGLocA(15)) / playerstats.FGA
                            PERX(4) = (playerstats.GetFGLocA(8) + playerstats.GetFGLocA(9) + playerstats.GetFGLocA(10) + playerstats.GetFGLocA(11)) / playerstats.FGA
                            PERX(5) = PERX(1) - PERX(2) - PERX(3) - PERX(4)
                            For k = 1 To 6
                                sPERX(k) = Format(PERX(k), ".000")
                            Next
                            If (playerstats.FGA - playerstats.FG3PA) > 0 Then
                                dTemp2(1) = (playerstats.FGM - playerstats.FG3PM) / (playerstats.FGA - playerstats.FG3PA)
                            Else
                                dTemp2(1) = 0
                            End If
                            If playerstats.GetFGLocA(16) > 0 Then
                                dTemp2(2) = (playerstats.GetFGLocM(16) / playerstats.GetFGLocA(16))
                            Else
                                dTemp2(2) = 0
                            End If
                            If (playerstats.GetFGLocA(12) + playerstats.GetFGLocA(13) + playerstats.GetFGLocA(15)) > 0 Then
                                dTemp2(3) = (playerstats.GetFGLocM(12) + playerstats.GetFGLocM(13) + playerstats.GetFGLocM(15)) / (playerstats.GetFGLocA(12) + playerstats.GetFGLocA(13) + playerstats.GetFGLocA(15))
                            Else
                                dTemp2(3) = 0
                            End If
                            If (playerstats.GetFGLocA(8) + playerstats.GetFGLocA(9) + playerstats.GetFGLocA(10) + playerstats.GetFGLocA(11)) > 0 Then
                                dTemp2(4) = (playerstats.GetFGLocM(8) + playerstats.GetFGLocM(9) + playerstats.GetFGLocM(10) + playerstats.GetFGLocM(11)) / (playerstats.GetFGLocA(8) + playerstats.GetFGLocA(9) + playerstats.GetFGLocA(10) + playerstats.GetFGLocA(11))
                            Else
                                dTemp2(4) = 0
                            End If
                            If (playerstats.GetFGLocA(6) + playerstats.GetFGLocA(7)) > 0 Then
                                dTemp2(5) = (playerstats.GetFGLocM(6) + playerstats.GetFGLocM(7)) / (playerstats.GetFGLocA(6) + playerstats.GetFGLocA(7))
                            Else
                                dTemp2(5) = 0
                            End If
                            dTemp2(6) = playerstats.FG3PPct
                            For k = 1 To 6
                                sTemp2(k) = Format(dTemp2(k), ".000")
                            Next
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & sPERX(1) & "</td><td>" & sPERX(2) & "</td><td>" & sPERX(3) & "</td><td>" & sPERX(4) & "</td><td>" & sPERX(5) & "</td><td>" & sPERX(6) & "</td><td>" & sTemp2(1) & "</td><td>" & sTemp2(2) & "</td><td>" & sTemp2(3) & "</td><td>" & sTemp2(4) & "</td><td>" & sTemp2(5) & "</td><td>" & sTemp2(6) & "</td></tr>")
                        Else
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td></tr>")
                        End If
                        playerstats = Nothing
                    End If
                Next
            ElseIf iStatCode = 3 Then
                ' Advanced table in per-40 mode. Every rate is built from season totals, so only
                ' the A/TO fallback and the missing sort key on the PER cell differ from the
                ' per-game table.
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>ON</th><th>OFF</th><th>NET</th><th>PER</th><th>TS%</th><th>EFG%</th><th>ORB%</th><th>DRB%</th><th>TRB%</th><th>AST%</th><th>STL%</th><th>BLK%</th><th>TO%</th><th>A/TO</th><th>USG%</th></tr></thead>")
                sb.Append("<tbody>")
                Dim TmpTeam As clsTeamStat
                Dim dFT As Double
                TmpTeam = ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded)
                dFT = 0
                ' Skipped when the team has no games, which leaves dFT at 0 for every row.
                If TmpTeam.TeamG > 0 Then
                    ' Same possession estimate as in the per-game advanced table. It is rebuilt
                    ' here because each display mode declares its own copy.
                    dFT = 0.5 * ((TmpTeam.OpponentFGA + 0.4 * TmpTeam.OpponentFTA - 1.07 * (TmpTeam.OpponentOffRebounds / (TmpTeam.OpponentOffRebounds + TmpTeam.TeamDefRebounds)) * (TmpTeam.OpponentFGA - TmpTeam.OpponentFGM) + TmpTeam.OpponentTurnovers) + (TmpTeam.TeamFGA + 0.4 * TmpTeam.TeamFTA - 1.07 * (TmpTeam.TeamOffRebounds / (TmpTeam.TeamOffRebounds + TmpTeam.OpponentDefRebounds)) * (TmpTeam.TeamFGA - TmpTeam.TeamFGM) + TmpTeam.TeamTurnovers))
                End If
                TmpTeam = Nothing
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        Dim dTPPG As Double
                        Dim dTPFPG As Double
                        Dim dTOnOff As Double
                        Dim dTFGA As String
                        Dim dTEFG As String
                        Dim dTORP As String
                        Dim dTDRP As String
                        Dim dTRPP As String
                        Dim dTSP As String
                        Dim dTBP As String
                        Dim dTTOP As String
                        Dim dTATO As String
                        ' Like the per-game copy, this Double receives Format text, and its
                        ' default conversion decides how the A/TO cell prints.
                        Dim dTOA As Double
                        Dim dTPER As String
                        Dim dTNET As Double
                        Dim dTUSG As String
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            Dim iInjury As Integer = ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID
                            If iInjury < 55 Then
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                            Else
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        ' Same G > 0 gate as the per-game advanced table. Players without games
                        ' get the fixed zero row at the end of this branch.
                        If playerstats.G > 0 Then
                            Dim numPers As Double
                            Dim dPPQ As Double
                            Dim teamMinutes As Integer
                            ' teamMinutes / 5 is the number of game minutes for one floor spot.
                            ' For example, 36 games give 8640 and 1728.
                            teamMinutes = ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamG * 240
                            If playerstats.FGA > 0 Or playerstats.FTA > 0 Then
                                If playerstats.FGA > 0 Then dTFGA = Format((playerstats.FGM + (0.5 * playerstats.FG3PM)) / playerstats.FGA, ".000") Else dTFGA = ".000"
                                dTEFG = Format(playerstats.Points / (2 * (playerstats.FGA + (playerstats.FTA * 0.44))), ".000")
                            Else
                                dTFGA = ".000"
                                dTEFG = ".000"
                            End If
                            If playerstats.FGA > 0 Or playerstats.FTA > 0 _
                                Or playerstats.Assists > 0 _
                                Or playerstats.Turnovers > 0 _
                                Then
                                dTATO = Format((playerstats.Assists * 100) / (((playerstats.Minutes) / (teamMinutes / 5)) * ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamFGM - playerstats.FGM), "0.0")
                                ' STL% example: 30 steals in 600 of 1440 minutes, with dFT at
                                ' 2000, give 30 * 1440 * 100 / (600 * 2000) = 3.6.
                                dTSP = Format((playerstats.Steals * (teamMinutes / 5) * 100) / (playerstats.Minutes * dFT), "0.0")
                                ' BLK% example: 25 blocks in 600 of 1440 minutes, against 1800
                                ' opponent FGA with 600 opponent 3PA, give 25 * 1440 * 100 / (600
                                ' * 1200) = 5.0.
                                dTBP = Format((playerstats.Blocks * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentFGA - ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentFG3PA)), "0.0")
                                ' TO% example: 40 turnovers with 220 FGA and 50 FTA give 4000 /
                                ' (220 + 22 + 40) = 14.2.
                                dTTOP = Format(((playerstats.Turnovers * 100) / ((playerstats.FGA + (playerstats.FTA * 0.44)) + playerstats.Turnovers)), "0.0")
                                dTORP = Format((playerstats.ORebs * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamOffRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentDefRebounds)), "0.0")
                                dTDRP = Format((playerstats.DRebs * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamDefRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentOffRebounds)), "0.0")
                                ' TRB% example: 160 rebounds in 600 of 1440 minutes, with 2700
                                ' rebounds by both teams, give 160 * 1440 * 100 / (600 * 2700) =
                                ' 14.2.
                                dTRPP = Format(((playerstats.ORebs + playerstats.DRebs) * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamOffRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamDefRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentOffRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentDefRebounds)), "0.0")
                                ' USG% example: 220 FGA, 50 FTA and 40 TOV make 282 plays. In 600
                                ' of 1440 minutes, against team plays of 1800 + 220 + 400 = 2420,
                                ' that is 282 * 1440 * 100 / (600 * 2420) = 28.0.
                                dTUSG = Format((((playerstats.FGA + (0.44 * playerstats.FTA) + playerstats.Turnovers) * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamFGA + (0.44 * ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamFTA) + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamTurnovers))), "0.0")
                                If playerstats.Turnovers > 0 Then
                                    dTOA = Format(playerstats.Assists / playerstats.Turnovers, "0.0")
                                Else
                                    ' With no turnovers, the per-40 table shows assists per 40
                                    ' minutes in place of the ratio.
                                    dTOA = Format(playerstats.Assists / playerstats.Minutes * perNumber, "0.0")
                                End If
                                ' Example: 400 minutes over 60 games is 6.7 per game and
                                ' qualifies. 450 minutes over 80 games is 5.6 per game, and 450 is
                                ' not above 500, so that player shows N/A.
                                If playerstats.Minutes > 500 Or playerstats.Minutes / playerstats.G >= 6.1 Then
                                    ' Example of the sum: 10 FGM on 20 FGA and nothing else give
                                    ' 10 * 85.91 - 10 * 39.19 = 467.2. Over 100 minutes, that
                                    ' player's PER would then be 4.7.
                                    numPers = playerstats.FGM * 85.91 _
                                        + (playerstats.Steals * 53.897) _
                                        + (playerstats.FG3PM * 51.757) _
                                        + (playerstats.FTM * 46.845) _
                                        + (playerstats.Blocks * 39.19) _
                                        + (playerstats.ORebs * 39.19) _
                                        + (playerstats.DRebs * 14.707) _
                                        + (playerstats.Assists * 34.677) _
                                        - (playerstats.Fouls * 17.174) _
                                        - ((playerstats.FTA - playerstats.FTM) * 20.091) _
                                        - ((playerstats.FGA - playerstats.FGM) * 39.19)
                                    numPers = numPers - (playerstats.Turnovers * 53.897)
                                    ' Multiplying by the reciprocal of Minutes is the same as
                                    ' dividing by it; a sum of 6000 over 1200 minutes gives 5.0.
                                    dPPQ = numPers * (1 / playerstats.Minutes)
                                    dTPER = Format(dPPQ, "0.0")
                                    dTNET = dPPQ
                                Else
                                    dTPER = "N/A"
                                    dTNET = -10
                                End If
                            Else
                                dTATO = "0.0"
                                dTSP = "0.0"
                                dTBP = "0.0"
                                dTTOP = "0.0"
                                dTORP = "0.0"
                                dTDRP = "0.0"
                                dTRPP = "0.0"
                                dTPER = "0.0"
                                dTUSG = "0.0"
                                dTOA = "0.0"
                                dTNET = 0
                            End If
                            ' perNumber is 40, so the ON, OFF and NET figures match the per-game
                            ' table exactly.
                            dTPPG = playerstats.OnFloor / playerstats.G / (playerstats.Minutes / playerstats.G) * perNumber
                            ' OFF spreads the off-floor figure over the 40 minus minutes-per-game
                            ' left in a 40-minute game. perNumber is 40, so this matches the
                            ' per-game figure.
                            dTPFPG = playerstats.OffFloor / playerstats.G / (40 - playerstats.Minutes / playerstats.G) * perNumber
                            dTOnOff = dTPPG - dTPFPG
                            ' 17 cells in header order. The PER cell carries only the dTPER text.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & Format(dTPPG, "0.0") _
                           & "</td><td>" & Format(dTPFPG, "0.0") _
                           & "</td><td>" & Format(dTOnOff, "0.0") _
                           & "</td><td>" & dTPER _
                           & "</td><td>" & dTEFG _
                           & "</td><td>" & dTFGA _
                           & "</td><td>" & dTORP _
                           & "</td><td>" & dTDRP _
                           & "</td><td>" & dTRPP _
                           & "</td><td>" & dTATO _
                           & "</td><td>" & dTSP _
                           & "</td><td>" & dTBP _
                           & "</td><td>" & dTTOP _
                           & "</td><td>" & dTOA _
                           & "</td><td>" & dTUSG _
                           & "</td></tr>")
                        Else
                            ' Zero row for players with no games. It uses the same cell formats as
                            ' the per-game zero row but has no data-sort key on PER.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                        End If
                        playerstats = Nothing
                    End If
                Next
            Else
                ' 14 header cells, the same as the per-game miscellaneous table.
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>DRVS</th><th>DRVF</th><th>STP%</th><th>TOFC</th><th>PTAL</th><th>SHTF</th><th>PA/SF</th><th>TCHS</th><th>TO/TCH</th><th>A/TCH</th><th>CHRG</th><th>TECH</th></tr></thead>")
                sb.Append("<tbody>")
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            Dim iInjury As Integer = ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID
                            If iInjury < 55 Then
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                            Else
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        ' Minutes > 0 protects every division by Minutes below. The three ratio
                        ' cells keep their own denominator checks.
                        If playerstats.Minutes > 0 Then
                            Dim dDriveDefense As String
                            Dim dPD As String
                            Dim dTO As String
                            Dim dAS As String
                            If playerstats.DrivesFaced > 0 Then
                                dDriveDefense = Format((playerstats.DrivesStopped / playerstats.DrivesFaced), ".000")
                            Else
                                dDriveDefense = ".000"
                            End If
                            If playerstats.ShotsFaced > 0 Then
                                ' Example: 90 points allowed on 100 shots faced give 0.90.
                                dPD = Format((playerstats.PointsAllowed / playerstats.ShotsFaced), "0.00")
                            Else
                                dPD = "0.00"
                            End If
                            If playerstats.Touches > 0 Then
                                dTO = Format((playerstats.Turnovers / playerstats.Touches), ".000")
                                dAS = Format((playerstats.Assists / playerstats.Touches), ".000")
                            Else
                                dTO = "0.0"
                                dAS = "0.0"
                            End If
                            ' Every counting stat is scaled to 40 minutes. The ratio columns are
                            ' the same as in the per-game table.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & Format((playerstats.DrivesStopped / playerstats.Minutes * perNumber), "0.0") & "</td><td>" & Format((playerstats.DrivesFaced / playerstats.Minutes * perNumber), "0.0") & "</td><td>" & dDriveDefense & "</td><td>" & Format((playerstats.TOForced / playerstats.Minutes * perNumber), "0.0") & "</td><td>" & Format((playerstats.PointsAllowed / playerstats.Minutes * perNumber), "0.0") & "</td><td>" & Format((playerstats.ShotsFaced / playerstats.Minutes * perNumber), "0.0") & "</td><td>" & dPD & "</td><td>" & Format((playerstats.Touches / playerstats.Minutes * perNumber), "0.0") & "</td><td>" & dTO & "</td><td>" & dAS & "</td><td>" & Format((playerstats.Charges / playerstats.Minutes * perNumber), "0.0") & "</td><td>" & Format((playerstats.Techs / playerstats.Minutes * perNumber), "0.0") & "</td></tr>")
                        Else
                            ' Zero row for players without minutes, with the same formats as the
                            ' per-game zero row.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>0.0</td><td>0.0</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                        End If
                        playerstats = Nothing
                    End If
                Next
            End If
            '---------------------------------- STAT TOTALS ----------------------------------
        ElseIf iDisplay = 3 Then
            ' Totals basic table: raw counts from the stat record, with no division anywhere.
            If iStatCode = 1 Then
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>GP</th><th>GS</th><th>MIN</th><th>FGM</th><th>FGA</th><th>FG%</th><th>3PM</th><th>3PA</th><th>3P%</th><th>FTM</th><th>FTA</th><th>FT%</th><th>ORB</th><th>DRB</th><th>TRB</th><th>AST</th><th>STL</th><th>BLK</th><th>TOV</th><th>PF</th><th>PTS</th></tr></thead>")
                sb.Append("<tbody>")
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            Dim iInjury As Integer = ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID
                            If iInjury < 55 Then
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                            Else
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        ' There is no G or Minutes guard here because nothing is divided. Every
                        ' filled slot gets a computed row, even a player with no games.
                        Dim dFGPct As Double
                        Dim d3PPct As Double
                        Dim dFTPct As Double
                        ' In VB, comparing a Double with Nothing compares it with 0.
                        If playerstats.FGPct = Nothing Then
                            dFGPct = 0
                        Else
                            dFGPct = playerstats.FGPct
                        End If
                        ' Each stored percentage is copied into a local Double before formatting,
                        ' and a stored value of 0 still prints as .000.
                        If playerstats.FG3PPct = Nothing Then
                            d3PPct = 0
                        Else
                            d3PPct = playerstats.FG3PPct
                        End If
                        If playerstats.FTPct = Nothing Then
                            dFTPct = 0
                        Else
                            dFTPct = playerstats.FTPct
                        End If
                        ' Raw season totals. TRB is the sum of offensive and defensive rebounds.
                        sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & playerstats.G _
                       & "</td><td>" & playerstats.GS _
                       & "</td><td>" & playerstats.Minutes _
                       & "</td><td>" & playerstats.FGM _
                       & "</td><td>" & playerstats.FGA _
                       & "</td><td>" & Format(dFGPct, ".000") _
                       & "</td><td>" & playerstats.FG3PM _
                       & "</td><td>" & playerstats.FG3PA _
                       & "</td><td>" & Format(d3PPct, ".000") _
                       & "</td><td>" & playerstats.FTM _
                       & "</td><td>" & playerstats.FTA _
                       & "</td><td>" & Format(dFTPct, ".000") _
                       & "</td><td>" & playerstats.ORebs _
                       & "</td><td>" & playerstats.DRebs _
                       & "</td><td>" & (playerstats.ORebs + playerstats.DRebs) _
                       & "</td><td>" & playerstats.Assists _
                       & "</td><td>" & playerstats.Steals _
                       & "</td><td>" & playerstats.Blocks _
                       & "</td><td>" & playerstats.Turnovers _
                       & "</td><td>" & playerstats.Fouls _
                       & "</td><td>" & playerstats.Points _
                       & "</td></tr>")
                        ' Releases the local reference; the stat record stays in the list.
                        playerstats = Nothing
                    End If
                Next
            ElseIf iStatCode = 2 Then
                ' Shooting table in totals mode. The shares and percentages are the same as in the
                ' other two modes.
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>2PA</th><th>0-3A</th><th>3-10A</th><th>10-16A</th><th>16-3PA</th><th>3PA</th><th>2P%</th><th>0-3%</th><th>3-10%</th><th>10-16%</th><th>16-3P%</th><th>3P%</th></tr></thead>")
                sb.Append("<tbody>")
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            Dim iInjury As Integer = ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID
                            If iInjury < 55 Then
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                            Else
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        ' Same FGA guard as the other two shooting tables.
                        If playerstats.FGA > 0 Then
                            Dim PERX(6) As Double
                            Dim sPERX(6) As String
                            Dim dTemp2(6) As Double
                            Dim sTemp2(6) As String
                            PERX(6) = playerstats.FG3PA / playerstats.FGA
                            PERX(1) = 1 - PERX(6)
                            PERX(2) = playerstats.GetFGLocA(16) / playerstats.FGA
                            PERX(3) = (playerstats.GetFGLocA(12) + playerstats.GetFGLocA(13) + playerstats.GetFGLocA(15)) / playerstats.FGA
                            PERX(4) = (playerstats.GetFGLocA(8) + playerstats.GetFGLocA(9) + playerstats.GetFGLocA(10) + playerstats.GetFGLocA(11)) / playerstats.FGA
                            PERX(5) = PERX(1) - PERX(2) - PERX(3) - PERX(4)
                            For k = 1 To 6
                                sPERX(k) = Format(PERX(k), ".000")
                            Next
                            If (playerstats.FGA - playerstats.FG3PA) > 0 Then
                                dTemp2(1) = (playerstats.FGM - playerstats.FG3PM) / (playerstats.FGA - playerstats.FG3PA)
                            Else
                                dTemp2(1) = 0
                            End If
                            If playerstats.GetFGLocA(16) > 0 Then
                                dTemp2(2) = (playerstats.GetFGLocM(16) / playerstats.GetFGLocA(16))
                            Else
                                dTemp2(2) = 0
                            End If
                            If (playerstats.GetFGLocA(12) + playerstats.GetFGLocA(13) + playerstats.GetFGLocA(15)) > 0 Then
                                dTemp2(3) = (playerstats.GetFGLocM(12) + playerstats.GetFGLocM(13) + playerstats.GetFGLocM(15)) / (playerstats.GetFGLocA(12) + playerstats.GetFGLocA(13) + playerstats.GetFGLocA(15))
                            Else
                                dTemp2(3) = 0
                            End If
                            If (playerstats.GetFGLocA(8) + playerstats.GetFGLocA(9) + playerstats.GetFGLocA(10) + playerstats.GetFGLocA(11)) > 0 Then
                                dTemp2(4) = (playerstats.GetFGLocM(8) + playerstats.GetFGLocM(9) + playerstats.GetFGLocM(10) + playerstats.GetFGLocM(11)) / (playerstats.GetFGLocA(8) + playerstats.GetFGLocA(9) + playerstats.GetFGLocA(10) + playerstats.GetFGLocA(11))
                            Else
                                dTemp2(4) = 0
                            End If
                            If (playerstats.GetFGLocA(6) + playerstats.GetFGLocA(7)) > 0 Then
                                dTemp2(5) = (playerstats.GetFGLocM(6) + playerstats.GetFGLocM(7)) / (playerstats.GetFGLocA(6) + playerstats.GetFGLocA(7))
                            Else
                                dTemp2(5) = 0
                            End If
                            dTemp2(6) = playerstats.FG3PPct
                            For k = 1 To 6
                                sTemp2(k) = Format(dTemp2(k), ".000")
                            Next
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & sPERX(1) & "</td><td>" & sPERX(2) & "</td><td>" & sPERX(3) & "</td><td>" & sPERX(4) & "</td><td>" & sPERX(5) & "</td><td>" & sPERX(6) & "</td><td>" & sTemp2(1) & "</td><td>" & sTemp2(2) & "</td><td>" & sTemp2(3) & "</td><td>" & sTemp2(4) & "</td><td>" & sTemp2(5) & "</td><td>" & sTemp2(6) & "</td></tr>")
                        Else
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td><td>.000</td></tr>")
                        End If
                        playerstats = Nothing
                    End If
                Next
            ElseIf iStatCode = 3 Then
                ' Advanced table in totals mode. The rates match the per-game table; only the A/TO
                ' fallback differs, and the PER cell has no sort key.
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>ON</th><th>OFF</th><th>NET</th><th>PER</th><th>TS%</th><th>EFG%</th><th>ORB%</th><th>DRB%</th><th>TRB%</th><th>AST%</th><th>STL%</th><th>BLK%</th><th>TO%</th><th>A/TO</th><th>USG%</th></tr></thead>")
                sb.Append("<tbody>")
                Dim TmpTeam As clsTeamStat
                Dim dFT As Double
                TmpTeam = ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded)
                dFT = 0
                If TmpTeam.TeamG > 0 Then
                    ' Same possession estimate as in the per-game advanced table, rebuilt for the
                    ' totals mode.
                    dFT = 0.5 * ((TmpTeam.OpponentFGA + 0.4 * TmpTeam.OpponentFTA - 1.07 * (TmpTeam.OpponentOffRebounds / (TmpTeam.OpponentOffRebounds + TmpTeam.TeamDefRebounds)) * (TmpTeam.OpponentFGA - TmpTeam.OpponentFGM) + TmpTeam.OpponentTurnovers) + (TmpTeam.TeamFGA + 0.4 * TmpTeam.TeamFTA - 1.07 * (TmpTeam.TeamOffRebounds / (TmpTeam.TeamOffRebounds + TmpTeam.OpponentDefRebounds)) * (TmpTeam.TeamFGA - TmpTeam.TeamFGM) + TmpTeam.TeamTurnovers))
                End If
                TmpTeam = Nothing
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        Dim dTPPG As Double
                        Dim dTPFPG As Double
                        Dim dTOnOff As Double
                        Dim dTFGA As String
                        Dim dTEFG As String
                        Dim dTORP As String
                        Dim dTDRP As String
                        Dim dTRPP As String
                        Dim dTSP As String
                        Dim dTBP As String
                        Dim dTTOP As String
                        Dim dTATO As String
                        Dim dTOA As Double
                        Dim dTPER As String
                        Dim dTNET As Double
                        Dim dTUSG As String
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            Dim iInjury As Integer = ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID
                            If iInjury < 55 Then
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                            Else
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        If playerstats.G > 0 Then
                            Dim numPers As Double
                            Dim dPPQ As Double
                            Dim teamMinutes As Integer
                            ' Recomputed for each player, but it depends only on the team, so it
                            ' is the same for every row.
                            teamMinutes = ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamG * 240
                            If playerstats.FGA > 0 Or playerstats.FTA > 0 Then
                                If playerstats.FGA > 0 Then dTFGA = Format((playerstats.FGM + (0.5 * playerstats.FG3PM)) / playerstats.FGA, ".000") Else dTFGA = ".000"
                                dTEFG = Format(playerstats.Points / (2 * (playerstats.FGA + (playerstats.FTA * 0.44))), ".000")
                            Else
                                dTFGA = ".000"
                                dTEFG = ".000"
                            End If
                            If playerstats.FGA > 0 Or playerstats.FTA > 0 _
                                Or playerstats.Assists > 0 _
                                Or playerstats.Turnovers > 0 _
                                Then
                                ' Every rate here is identical to the per-game and per-40 tables
                                ' because all three use season totals. A change to any of these
                                ' formulas has to be made in all three copies.
                                dTATO = Format((playerstats.Assists * 100) / (((playerstats.Minutes) / (teamMinutes / 5)) * ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamFGM - playerstats.FGM), "0.0")
                                dTSP = Format((playerstats.Steals * (teamMinutes / 5) * 100) / (playerstats.Minutes * dFT), "0.0")
                                dTBP = Format((playerstats.Blocks * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentFGA - ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentFG3PA)), "0.0")
                                dTTOP = Format(((playerstats.Turnovers * 100) / ((playerstats.FGA + (playerstats.FTA * 0.44)) + playerstats.Turnovers)), "0.0")
                                dTORP = Format((playerstats.ORebs * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamOffRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentDefRebounds)), "0.0")
                                dTDRP = Format((playerstats.DRebs * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamDefRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentOffRebounds)), "0.0")
                                dTRPP = Format(((playerstats.ORebs + playerstats.DRebs) * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamOffRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamDefRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentOffRebounds + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).OpponentDefRebounds)), "0.0")
                                dTUSG = Format((((playerstats.FGA + (0.44 * playerstats.FTA) + playerstats.Turnovers) * (teamMinutes / 5) * 100) / (playerstats.Minutes * (ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamFGA + (0.44 * ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamFTA) + ModGlobals.TeamStatsList.Item(ModGlobals.League.TeamLoaded).TeamTurnovers))), "0.0")
                                If playerstats.Turnovers > 0 Then
                                    dTOA = Format(playerstats.Assists / playerstats.Turnovers, "0.0")
                                Else
                                    ' With no turnovers, the totals table shows raw assists in
                                    ' place of the ratio.
                                    dTOA = Format(playerstats.Assists, "0.0")
                                End If
                                ' Same minutes gate for PER as the other two modes.
                                If playerstats.Minutes > 500 Or playerstats.Minutes / playerstats.G >= 6.1 Then
                                    numPers = playerstats.FGM * 85.91 _
                                        + (playerstats.Steals * 53.897) _
                                        + (playerstats.FG3PM * 51.757) _
                                        + (playerstats.FTM * 46.845) _
                                        + (playerstats.Blocks * 39.19) _
                                        + (playerstats.ORebs * 39.19) _
                                        + (playerstats.DRebs * 14.707) _
                                        + (playerstats.Assists * 34.677) _
                                        - (playerstats.Fouls * 17.174) _
                                        - ((playerstats.FTA - playerstats.FTM) * 20.091) _
                                        - ((playerstats.FGA - playerstats.FGM) * 39.19)
                                    numPers = numPers - (playerstats.Turnovers * 53.897)
                                    dPPQ = numPers * (1 / playerstats.Minutes)
                                    dTPER = Format(dPPQ, "0.0")
                                    dTNET = dPPQ
                                Else
                                    dTPER = "N/A"
                                    dTNET = -10
                                End If
                            Else
                                dTATO = "0.0"
                                dTSP = "0.0"
                                dTBP = "0.0"
                                dTTOP = "0.0"
                                dTORP = "0.0"
                                dTDRP = "0.0"
                                dTRPP = "0.0"
                                dTPER = "0.0"
                                dTUSG = "0.0"
                                dTOA = "0.0"
                                dTNET = 0
                            End If
                            ' The ON and OFF columns are per 40 minutes even in the totals table.
                            dTPPG = playerstats.OnFloor / playerstats.G / (playerstats.Minutes / playerstats.G) * 40
                            ' The OFF divisor shrinks as minutes per game rise. At 36 minutes per
                            ' game it is 4, so 10 OffFloor over 10 games gives 1 / 4 * 40 = 10.0.
                            dTPFPG = playerstats.OffFloor / playerstats.G / (40 - playerstats.Minutes / playerstats.G) * 40
                            dTOnOff = dTPPG - dTPFPG
                            ' Cells in header order, as in the per-40 table, with no data-sort key
                            ' on PER.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & Format(dTPPG, "0.0") _
                           & "</td><td>" & Format(dTPFPG, "0.0") _
                           & "</td><td>" & Format(dTOnOff, "0.0") _
                           & "</td><td>" & dTPER _
                           & "</td><td>" & dTEFG _
                           & "</td><td>" & dTFGA _
                           & "</td><td>" & dTORP _
                           & "</td><td>" & dTDRP _
                           & "</td><td>" & dTRPP _
                           & "</td><td>" & dTATO _
                           & "</td><td>" & dTSP _
                           & "</td><td>" & dTBP _
                           & "</td><td>" & dTTOP _
                           & "</td><td>" & dTOA _
                           & "</td><td>" & dTUSG _
                           & "</td></tr>")
                        Else
                            ' Zero row for players with no games, with 17 cells.
                            sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>.000</td><td>.000</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td><td>0.0</td></tr>")
                        End If
                        playerstats = Nothing
                    End If
                Next
            Else
                ' 14 header cells, the same as the other two miscellaneous tables.
                sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>DRVS</th><th>DRVF</th><th>STP%</th><th>TOFC</th><th>PTAL</th><th>SHTF</th><th>PA/SF</th><th>TCHS</th><th>TO/TCH</th><th>A/TCH</th><th>CHRG</th><th>TECH</th></tr></thead>")
                sb.Append("<tbody>")
                For j = 1 To iTotalPlayers
                    If intPIDs(j) > 0 Then
                        playerstats = DummyStatsList.Item(intPIDs(j))
                        sName = ModGlobals.PlayerList.Item(intPIDs(j)).GetFirstName & " " & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName
                        If ModGlobals.PlayerList.Item(intPIDs(j)).RedshirtUsed = True Then
                            If ModGlobals.PlayerList.Item(intPIDs(j)).Redshirt = True Then
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "] <i class='tshirt red icon'></i>"
                            Else
                                sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "  - (R)]"
                            End If
                        Else
                            sName = sName & " [" & ConvertToYear(ModGlobals.PlayerList.Item(intPIDs(j)).Experience) & "]"
                        End If
                        If ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID > 0 Then
                            Dim iInjury As Integer = ModGlobals.PlayerList.Item(intPIDs(j)).InjuryID
                            If iInjury < 55 Then
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user injured red icon'></i></div>"
                            Else
                                sName = "<div data-tooltip='" & ModGlobals.InjuryList.Item(iInjury).GetInjuryName & " (" & (Int(((ModGlobals.InjuryList.Item(iInjury).EffEndurance / 100) * 100) / 2) + Int(ModGlobals.InjuryList.Item(iInjury).EffScoring / 2)) & "% - " & ModGlobals.PlayerList.Item(intPIDs(j)).TimeInjured & " days)' data-position='top left'>" & sName & " <i class='user alternate slash red icon'></i></div>"
                            End If
                        End If
                        ' There is no minutes guard here because totals need no division. Only the
                        ' three ratios check their own denominators.
                        Dim dDriveDefense As String
                        ' These hold formatted ratio text. Each ratio is computed only after its
                        ' own denominator has been checked.
                        Dim dPD As String
                        Dim dTO As String
                        Dim dAS As String
                        If playerstats.DrivesFaced > 0 Then
                            dDriveDefense = Format((playerstats.DrivesStopped / playerstats.DrivesFaced), ".000")
                        Else
                            dDriveDefense = ".000"
                        End If
                        If playerstats.ShotsFaced > 0 Then
                            dPD = Format((playerstats.PointsAllowed / playerstats.ShotsFaced), "0.00")
                        Else
                            dPD = "0.00"
                        End If
                        If playerstats.Touches > 0 Then
                            dTO = Format((playerstats.Turnovers / playerstats.Touches), ".000")
                            dAS = Format((playerstats.Assists / playerstats.Touches), ".000")
                        Else
                            ' The touch fallbacks use 0.0, as they do in the other two modes.
                            dTO = "0.0"
                            dAS = "0.0"
                        End If
                        ' Counts are concatenated as raw numbers with no Format, so whole numbers
                        ' show without decimals, while the three ratios keep their formatted text.
                        sb.Append("<tr><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).Position & ">" & ModGlobals.ConvertPosition(ModGlobals.PlayerList.Item(intPIDs(j)).Position) & "</td><td data-sort=" & ModGlobals.PlayerList.Item(intPIDs(j)).GetLastName & "><a playerID=" & ModGlobals.PlayerList.Item(intPIDs(j)).PlayerID & " class='player-link'>" & sName & "</a></td><td>" & playerstats.DrivesStopped & "</td><td>" & playerstats.DrivesFaced & "</td><td>" & dDriveDefense & "</td><td>" & playerstats.TOForced & "</td><td>" & playerstats.PointsAllowed & "</td><td>" & playerstats.ShotsFaced & "</td><td>" & dPD & "</td><td>" & playerstats.Touches & "</td><td>" & dTO & "</td><td>" & dAS & "</td><td>" & playerstats.Charges & "</td><td>" & playerstats.Techs & "</td></tr>")
                        playerstats = Nothing
                    End If
                Next
            End If
        End If
        ' Closes the tbody opened by each table branch. If iDisplay is outside 1 to 3, this is all
        ' that is returned.
        sb.Append("</tbody>")
        ' Returns the markup built by the branch above, without a table tag. By this point the
        ' selectors on the page have already been updated.
        Return sb.ToString
    End Function

End Class
