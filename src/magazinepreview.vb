' Drives a season preview screen that shows either the league-wide top 25 or one chosen conference
' as a strip of team logos, plus a detailed page for one team at a time. OnLoadEnd fills the
' header, counts teams per conference into iConfCount and builds the conference dropdown through
' getConfs. A dropdown choice calls loadSwitchConf, which redraws the logo strip and resets to the
' first rank. loadLastTeam, loadNextTeam and loadShowMagTeam then move iCurrentTeam and call
' ShowTeam. iCurrentConf and iCurrentTeam together select one SeasonPrev row by rank, so both
' ShowTeam and loadSwitchConf read that table by rank rather than by team ID.
Imports ElectricUI
Public Class magazinepreview
    Inherits BasePageHandler
    Implements ICustomPageBackground
    ''' <summary>
    ''' iCurrentConf is the selected dropdown value: 0 means the league-wide top 25, and any other
    ''' value is a conference ID. iCurrentTeam is a 1-based rank within that selection (Top25 or
    ''' ConfRank), not a team ID.
    ''' </summary>
    Dim iCurrentConf, iCurrentTeam As Integer
    ''' <summary>
    ''' Team count per conference, indexed by conference ID from 0 to 35. Slot 0 holds 25, so the
    ''' league-wide view wraps after its twenty-five ranked teams.
    ''' </summary>
    Dim iConfCount(35) As Integer
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Saves the previously active form name before overwriting it. Swapping these two lines
        ' would make sLastForm equal the new name.
        sLastForm = sActiveForm
        sActiveForm = "Magazine_Preview"
    End Sub
    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sLeague, sGameDate As String

        sLeague = League.GetLeagueName
        ' The league logo is looked up under the assn folder of the logo path. When that file is
        ' missing, the centre region shows only the league name.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sLeague)
        Else
            webui.setCenterWindowRegion(sLeague)
        End If

        sGameDate = GetToday()
        webui.setRightWindowRegion(sGameDate)

        ' Only slots 1 to 35 are zeroed here. Slot 0 is set after counting, so teams whose
        ' ConferenceID is 0 never affect it. A ConferenceID above 35 would fall outside the array.
        For x = 1 To 35
            iConfCount(x) = 0
        Next
        ' Counts each team once into its conference's slot. For example, a conference with 14
        ' teams ends with iConfCount(id) = 14, which loadNextTeam and loadLastTeam use as their
        ' wrap point.
        For x = 1 To League.NumTeams
            iConfCount(TeamList(x).ConferenceID) += 1
        Next
        iConfCount(0) = 25

        ' Starts at the first conference and first rank. loadSwitchConf overwrites both when the
        ' user picks from the dropdown.
        iCurrentConf = 1
        iCurrentTeam = 1
        ' The dropdown item values are the conference IDs that loadSwitchConf later reads back as
        ' iConf.
        webui.html("#ddselectconf", getConfs(), False)
        ShowLeagueBanner(0, "Season Preview")
    End Sub
    Public Overrides Sub CloseDown(webui As WebUI)
    End Sub
    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    End Sub
    ''' <summary>
    ''' Supplies the fixed background image for this page through ICustomPageBackground.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns the dropdown markup: an Entire League item with value 0 first, then each conference
    ''' sorted by name. Names and IDs go into parallel arrays sized 36 and filled from index 1, so
    ''' at most 35 conferences fit.
    ''' </summary>
    Private Function getConfs()
        Dim i, j As Integer
        Dim sb As New Text.StringBuilder
        Dim arrConf(35) As String
        Dim arrConfID(35) As Integer
        Dim tmpStr As String
        Dim tmpInt As Integer

        For i = 1 To conferencelist.Count
            arrConf(i) = ConferenceList(i).GetConfName
            arrConfID(i) = ConferenceList(i).ConferenceID
        Next
        ' Bubble sort over the name array: Count passes of neighbour comparisons, with each swap
        ' moving the ID together with its name. For names West, East with IDs 3, 7, the first
        ' comparison swaps them to East, West with IDs 7, 3. The string comparison follows the
        ' project's Option Compare setting.
        For i = 1 To conferencelist.Count
            For j = 1 To conferencelist.Count - 1
                If arrConf(j) > arrConf(j + 1) Then
                    tmpStr = arrConf(j)
                    arrConf(j) = arrConf(j + 1)
                    arrConf(j + 1) = tmpStr
                    tmpInt = arrConfID(j)
                    arrConfID(j) = arrConfID(j + 1)
                    arrConfID(j + 1) = tmpInt
                End If
            Next j
        Next i

        ' The value 0 on this item is what makes loadSwitchConf take its league-wide Top25 branch.
        sb.Append("<div Class='item' data-value='0'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'> Entire League</div>")
        For i = 1 To conferencelist.Count
            ' Logo and name are looked up again by the sorted ID, which relies on ConferenceList
            ' being keyed by conference ID rather than by list position.
            sb.Append("<div Class='item' data-value='" & arrConfID(i) & "'><image src='disk://graphics/logos/assn/" & ConferenceList(arrConfID(i)).GetLogoPath & "'>" & ConferenceList(arrConfID(i)).GetConfName & "</div>")
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Handles a conference choice from the page. It reads iConf, rebuilds an empty 25-slot logo
    ''' strip, fills it with team buttons in rank order, shows the selection's logo in #lglogo, then
    ''' displays rank 1.
    ''' </summary>
    Public Function loadSwitchConf(webui As WebUI, jsonObj As Object) As Object
        Dim sCommand As String
        Dim i, j As Integer
        Dim ds As New List(Of Dictionary(Of String, Object))
        Dim sColor As String

        ' iConf comes from the page's data object; 0 selects the league-wide top 25.
        iCurrentConf = getValueFromJSDataObject(jsonObj, "iConf", Nothing)

        ' Builds five outer columns of five cells each, with cell ids running logo1 to logo25. For
        ' example, outer column i = 2 and cell j = 3 give logo8.
        sCommand = "<div class='ui five column grid' style='height:60px; margin-top:0px'>"
        For i = 1 To 5
            sCommand = sCommand & "<div class='ui column' style='width:318px'>"
            sCommand = sCommand & "<div class='ui five column grid'>"
            For j = 1 To 5
                sCommand = sCommand & "<div class='ui column' id='logo" & ((i - 1) * 5) + j & "'>"
                sCommand = sCommand & "</div>"
            Next
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "</div>"
        Next
        sCommand = sCommand & "</div>"
        ' Writes through the shared g_webUI object rather than the webui parameter.
        g_webUI.html("#logobarheader", sCommand, False)

        ' League-wide view: one query per rank from 1 to 25 on Top25, taking the first row. Each
        ' of those ranks must exist in SeasonPrev, or ds(0) fails.
        If iCurrentConf = 0 Then
            For i = 1 To 25
                ds = g_gameDB.loadDataListSQL("SELECT * FROM SeasonPrev WHERE Top25 = " & i)
                ' PrimeColor is an OLE colour value. FromOle followed by ToHtml turns it into an
                ' HTML colour string, which is passed with 0.3 to LightenColor for the button
                ' background.
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(ds(0)("TeamID")).PrimeColor))
                ' The rank i serves both as the logo slot number and in the button id clickteam i.
                sCommand = "<button class='ui button' data-tooltip='" & TeamList(ds(0)("TeamID")).GetSchoolName & "' data-position='top right' data-inverted='' style='width:60px; height:60px; background-color:" & LightenColor(sColor, 0.3) & "'id='clickteam" & i & "'><img style='position:absolute; left:5px; top:5px; width:50px; height:50px' src='disk://graphics/logos/" & TeamList(ds(0)("TeamID")).GetLogoPath & "'></button>"
                g_webUI.html("#logo" & i, sCommand, False)
            Next
        Else
            j = 0
            ' Conference view: rows come back ordered by ConfRank, and j counts them, so the k-th
            ' row lands in logo k.
            ds = g_gameDB.loadDataListSQL("SELECT * FROM SeasonPrev WHERE ConfID = " & iCurrentConf & " ORDER BY ConfRank")
            For Each row In ds
                j += 1
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(row("TeamID")).PrimeColor))
                sCommand = "<button class='ui button' data-tooltip='" & TeamList(row("TeamID")).GetSchoolName & "' data-position='top right' data-inverted='' style='width:60px; height:60px; background-color:" & LightenColor(sColor, 0.3) & "'id='clickteam" & j & "'><img style='position:absolute; left:5px; top:5px; width:50px; height:50px' src='disk://graphics/logos/" & TeamList(row("TeamID")).GetLogoPath & "'></button>"
                g_webUI.html("#logo" & j, sCommand, False)
            Next row
            ' Slots after the last team, up to logo16, are set empty. With 12 teams, j becomes 13
            ' and logo13 to logo16 are cleared, while logo17 to logo25 keep the empty cells built
            ' above.
            If j < 16 Then
                j += 1
                For i = j To 16
                    sCommand = ""
                    g_webUI.html("#logo" & i, sCommand, False)
                Next i
            End If
        End If

        ' The league logo stands for the league-wide view; otherwise the conference logo is looked
        ' up by the selected conference ID.
        If iCurrentConf = 0 Then
            sCommand = "<button class='ui button' style='width:60px; height:60px; background-color:#333333'><img style='position:absolute; left:5px; top:5px; width:50px; height:50px' src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'></button>"
        Else
            sCommand = "<button class='ui button' style='width:60px; height:60px; background-color:#333333'><img style='position:absolute; left:5px; top:5px; width:50px; height:50px' src='disk://graphics/logos/assn/" & ConferenceList(iCurrentConf).GetLogoPath & "'></button>"
        End If
        g_webUI.html("#lglogo", sCommand, False)

        ' Every switch restarts at rank 1, so iCurrentTeam stays within the new selection's count.
        iCurrentTeam = 1
        ShowTeam()

        Return Nothing
    End Function

    ''' <summary>
    ''' Renders the selected team into #leftcol (header, summary and key bench players) and
    ''' #rightcol (projected starters over a court image). The SeasonPrev row is found by Top25 when
    ''' iCurrentConf is 0, and by ConfID plus ConfRank otherwise. Ranks must therefore run from 1 to
    ''' iConfCount without gaps for every navigation step to find a row.
    ''' </summary>
    Private Sub ShowTeam()
        Dim ds As New List(Of Dictionary(Of String, Object))
        Dim sCommand As String
        Dim sColor1, sColor2, sPlayer As String
        Dim sKeyPlayers As String
        Dim lTeamID As Integer

        If iCurrentConf = 0 Then
            ds = g_gameDB.loadDataListSQL("SELECT * FROM SeasonPrev WHERE Top25 = " & iCurrentTeam)
        Else
            ds = g_gameDB.loadDataListSQL("SELECT * FROM SeasonPrev WHERE ConfID = " & iCurrentConf & " AND ConfRank = " & iCurrentTeam)
        End If

        ' The team ID comes from the first returned row; if no row matches, ds(0) throws.
        lTeamID = ds(0)("TeamID")

        ' Bench players are columns 6 to 9. A zero PlayerID skips that player, and a null PPG
        ' drops the stat line; APG and RPG are read only when PPG is present.
        sKeyPlayers = ""
        If ds(0)("PlayerID6") <> 0 Then
            sPlayer = PlayerList(ds(0)("PlayerID6")).GetFirstName & " " & PlayerList(ds(0)("PlayerID6")).GetLastName
            sKeyPlayers = sPlayer & " (" & ConvertPosition(PlayerList(ds(0)("PlayerID6")).Position) & ")"
            If IsDBNull(ds(0)("PPG6")) Then
                sKeyPlayers = sKeyPlayers
            Else
                sKeyPlayers = sKeyPlayers & " - " & Format(ds(0)("PPG6"), "0.0") & " PPG  /  " & Format(ds(0)("APG6"), "0.0") & " APG  /  " & Format(ds(0)("RPG6"), "0.0") & " RPG"
            End If
        End If
        ' The break pair is appended whether or not the slot held a player, so each bench slot
        ' keeps the same vertical position in the block.
        sKeyPlayers = sKeyPlayers & "<br /><br />"
        If ds(0)("PlayerID7") <> 0 Then
            sPlayer = PlayerList(ds(0)("PlayerID7")).GetFirstName & " " & PlayerList(ds(0)("PlayerID7")).GetLastName
            sKeyPlayers = sKeyPlayers & sPlayer & " (" & ConvertPosition(PlayerList(ds(0)("PlayerID7")).Position) & ")"
            If IsDBNull(ds(0)("PPG7")) Then
                sKeyPlayers = sKeyPlayers
            Else
                sKeyPlayers = sKeyPlayers & " - " & Format(ds(0)("PPG7"), "0.0") & " PPG  /  " & Format(ds(0)("APG7"), "0.0") & " APG  /  " & Format(ds(0)("RPG7"), "0.0") & " RPG"
            End If
        End If
        sKeyPlayers = sKeyPlayers & "<br /><br />"
        If ds(0)("PlayerID8") <> 0 Then
            sPlayer = PlayerList(ds(0)("PlayerID8")).GetFirstName & " " & PlayerList(ds(0)("PlayerID8")).GetLastName
            sKeyPlayers = sKeyPlayers & sPlayer & " (" & ConvertPosition(PlayerList(ds(0)("PlayerID8")).Position) & ")"
            If IsDBNull(ds(0)("PPG8")) Then
                sKeyPlayers = sKeyPlayers
            Else
                sKeyPlayers = sKeyPlayers & " - " & Format(ds(0)("PPG8"), "0.0") & " PPG  /  " & Format(ds(0)("APG8"), "0.0") & " APG  /  " & Format(ds(0)("RPG8"), "0.0") & " RPG"
            End If
        End If
        sKeyPlayers = sKeyPlayers & "<br /><br />"
        If ds(0)("PlayerID9") <> 0 Then
            sPlayer = PlayerList(ds(0)("PlayerID9")).GetFirstName & " " & PlayerList(ds(0)("PlayerID9")).GetLastName
            sKeyPlayers = sKeyPlayers & sPlayer & " (" & ConvertPosition(PlayerList(ds(0)("PlayerID9")).Position) & ")"
            If IsDBNull(ds(0)("PPG9")) Then
                sKeyPlayers = sKeyPlayers
            Else
                sKeyPlayers = sKeyPlayers & " - " & Format(ds(0)("PPG9"), "0.0") & " PPG  /  " & Format(ds(0)("APG9"), "0.0") & " APG  /  " & Format(ds(0)("RPG9"), "0.0") & " RPG"
            End If
        End If

        ' Primary and secondary OLE colours become HTML colours. The primary fills the header
        ' bars, and the secondary colours the header text, position badges and stat bars.
        sColor1 = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(lTeamID).PrimeColor))
        sColor2 = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(lTeamID).SecondColor))

        sCommand = "<div class='ui column' style='background-color:" & sColor1 & "; height:50px; margin-top:10px'>"
        ' The heading is the upper-cased school and mascot name in the secondary colour.
        sCommand = sCommand & "<b><p style='color:" & sColor2 & "; text-align:center; width:472px; font-size:20px; position:fixed; top:272px; left:214px'>" & UCase(TeamList(lTeamID).GetSchoolName & " " & TeamList(lTeamID).GetMascotName) & "</p></b>"
        sCommand = sCommand & "</div>"

        sCommand = sCommand & "<div class='ui column' style='background-color:" & sColor1 & "; background-image: linear-gradient(" & sColor1 & ", black); color:white; height:500px'>"
        sCommand = sCommand & "<img style='position:fixed; left:250px; top:363px; width:400px; height:400px; opacity:.1' src='disk://graphics/logos/" & TeamList(lTeamID).GetLogoPath & "'>"
        sCommand = sCommand & "<br />"
        sCommand = sCommand & "<font size='4'>"
        ' A CoachID of zero or less shows NONE instead of a CoachList lookup.
        If ds(0)("CoachID") > 0 Then
            sCommand = sCommand & "<b>Head Coach :</b> " & CoachList(ds(0)("CoachID")).GetFirstName & " " & CoachList(ds(0)("CoachID")).GetLastName & "<br /><br /><br />"
        Else
            sCommand = sCommand & "<b>Head Coach :</b> NONE<br /><br /><br />"
        End If
        ' The conference name comes from the team's own ConferenceID, so it is also correct in the
        ' league-wide view.
        sCommand = sCommand & "<b>Conference :</b> " & ConferenceList(TeamList(lTeamID).ConferenceID).GetConfName & "<br /><br />"
        ' A DivRank of zero or less displays as NR.
        If ds(0)("DivRank") > 0 Then
            sCommand = sCommand & "<b>National Rank :</b> #" & ds(0)("DivRank") & "<br /><br />"
        Else
            sCommand = sCommand & "<b>National Rank :</b> NR<br /><br />"
        End If
        sCommand = sCommand & "<b>Conference Rank :</b> #" & ds(0)("ConfRank") & "<br /><br />"
        ' Last season is labelled SeasonID - 1 to SeasonID, because subtraction binds tighter than
        ' the & concatenation. With SeasonID 5, this reads 4-5 Record, while the starters header
        ' below reads 5 - 6.
        sCommand = sCommand & "<b>" & League.SeasonID - 1 & "-" & League.SeasonID & " Record : </b> " & ds(0)("Wins") & "-" & ds(0)("Losses") & "<br /><br />"
        sCommand = sCommand & "<b>Points Scored (Rank) :</b> " & ds(0)("PtsScored") & " (" & ds(0)("PtsScoredRank") & ")" & "<br /><br />"
        sCommand = sCommand & "<b>Points Allowed (Rank) :</b> " & ds(0)("PtsAllowed") & " (" & ds(0)("PtsAllowedRank") & ")" & "<br /><br /><br />"
        sCommand = sCommand & "</font>"
        sCommand = sCommand & "</div>"
        sCommand = sCommand & "<br />"

        sCommand = sCommand & "<div class='ui column' style='background-color:" & sColor1 & "; height:50px; margin-top:10px'>"
        sCommand = sCommand & "<p style='color:white; font-size:20px; position:fixed; top:852px; left:226px'>Key Bench Players</p>"
        sCommand = sCommand & "</div>"

        sCommand = sCommand & "<div class='ui column' style='background-color:#222222; color:white; height:171px'>"
        sCommand = sCommand & "<br />"
        sCommand = sCommand & sKeyPlayers
        sCommand = sCommand & "</div>"

        g_webUI.html("#leftcol", sCommand, False)

        sCommand = "<div class='ui column' style='background-color:" & sColor1 & "; height:50px; margin-top:10px'>"
        sCommand = sCommand & "<p style='color:white; font-size:20px; position:fixed; top:272px; left:745px'>" & League.SeasonID & " - " & League.SeasonID + 1 & " Projected Starters</p>"
        sCommand = sCommand & "</div>"

        sCommand = sCommand & "<div style = 'overflow:hidden; position:relative; width:1200px; height:750px'>"
        ' Uses the team's court image when that file exists under the court path, and a fallback
        ' court otherwise. The oversized image is offset and clipped by the 1200 by 750 container.
        If fileExists(League.GetCourtPath & TeamList(lTeamID).GetCourtPath()) Then
            sCommand = sCommand & "<img style='position:absolute; left:-347px; top:-200px; width:1864px; height:1172px' src='disk://graphics/courts/" & TeamList(lTeamID).GetCourtPath & "'>"
        Else
            sCommand = sCommand & "<img style='position:absolute; left:-347px; top:-200px; width:1864px; height:1172px' src='disk://graphics/courts/assn/ddscb.jpg'>"
        End If
        sCommand = sCommand & "</div>"

        ' The five starters, PlayerID1 to PlayerID5, are drawn as PG, SG, SF, PF and C at fixed
        ' screen coordinates. For each, the position badge sits 35px left of the photo and 105px
        ' below it, the name bar 135px below, and the stat bar 170px below. For example, the PG
        ' photo at 1325, 800 gives a badge at 1290, 905, the name at 935 and the stats at 970.
        Dim sJersey As String
        With PlayerList(ds(0)("PlayerID1"))
            ' A jersey overlay built from the team logo path is layered on photos whose path
            ' starts with fac/ or equals default.png; other photos get an empty jersey src.
            ' Substring(0, 4) needs a photo path of at least four characters, and Or evaluates
            ' both sides.
            If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                sJersey = "disk://graphics/players/jerseys/" & TeamList(lTeamID).GetLogoPath
            Else
                sJersey = ""
            End If

            sCommand = sCommand & "<div style = 'position:fixed; left:1325px; top:800px'>"
            sCommand = sCommand & "<div class='image'>"
            sCommand = sCommand & "<div class='parent'>"
            sCommand = sCommand & "<div class='imgPhoto'>"
            sCommand = sCommand & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px';>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div class='imgJersey'>"
            sCommand = sCommand & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div style = 'background-color:" & sColor2 & "; height:30px; width:40px; position:fixed; left:1290px; top:905px'>"
            sCommand = sCommand & "<p style='color:" & sColor1 & "; font-size:25px; position:fixed; left:1294px; top:902px'><b>PG</b></p>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div style = 'background-color:" & sColor1 & "; height:35px; width:220px; position:fixed; left:1290px; top:935px'>"
            sCommand = sCommand & "<p style='color:white; font-size:14px; position:fixed; left:1294px; top:942px'>" & .GetFirstName & " <b>" & .GetLastName & " (" & ConvertToYear(.Experience) & ")</b></p>"
            sCommand = sCommand & "</div>"
            ' The stat bar is added only when PPG1 is not null. APG1 and RPG1 are formatted
            ' alongside it with one decimal place.
            If Not IsDBNull(ds(0)("PPG1")) Then
                sCommand = sCommand & "<div style = 'background-color:" & sColor2 & "; height:35px; width:220px; position:fixed; left:1290px; top:970px'>"
                sCommand = sCommand & "<p style='color:" & sColor1 & "; font-size:12px; position:fixed; left:1294px; top:979px'>" & Format(ds(0)("PPG1"), "0.0") & " PPG / " & Format(ds(0)("APG1"), "0.0") & " APG / " & Format(ds(0)("RPG1"), "0.0") & " RPG</p>"
                sCommand = sCommand & "</div>"
            End If
            ' Closes the outer fixed-position container opened for this starter.
            sCommand = sCommand & "</div>"
        End With

        ' Shooting guard from PlayerID2, with the same layout as the point guard and the photo at
        ' 975, 695.
        With PlayerList(ds(0)("PlayerID2"))
            If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                sJersey = "disk://graphics/players/jerseys/" & TeamList(lTeamID).GetLogoPath
            Else
                sJersey = ""
            End If

            sCommand = sCommand & "<div style = 'position:fixed; left:975px; top:695px'>"
            sCommand = sCommand & "<div class='image'>"
            sCommand = sCommand & "<div class='parent'>"
            sCommand = sCommand & "<div class='imgPhoto'>"
            sCommand = sCommand & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px';>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div class='imgJersey'>"
            sCommand = sCommand & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div style = 'background-color:" & sColor2 & "; height:30px; width:40px; position:fixed; left:940px; top:800px'>"
            sCommand = sCommand & "<p style='color:" & sColor1 & "; font-size:25px; position:fixed; left:944px; top:797px'><b>SG</b></p>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div style = 'background-color:" & sColor1 & "; height:35px; width:220px; position:fixed; left:940px; top:830px'>"
            sCommand = sCommand & "<p style='color:white; font-size:14px; position:fixed; left:944px; top:837px'>" & .GetFirstName & " <b>" & .GetLastName & " (" & ConvertToYear(.Experience) & ")</b></p>"
            sCommand = sCommand & "</div>"
            If Not IsDBNull(ds(0)("PPG2")) Then
                sCommand = sCommand & "<div style = 'background-color:" & sColor2 & "; height:35px; width:220px; position:fixed; left:940px; top:865px'>"
                sCommand = sCommand & "<p style='color:" & sColor1 & "; font-size:12px; position:fixed; left:944px; top:872px'>" & Format(ds(0)("PPG2"), "0.0") & " PPG / " & Format(ds(0)("APG2"), "0.0") & " APG / " & Format(ds(0)("RPG2"), "0.0") & " RPG</p>"
                sCommand = sCommand & "</div>"
            End If
            sCommand = sCommand & "</div>"
        End With

        ' Small forward from PlayerID3, with the photo at 1570, 570 and the same relative offsets.
        With PlayerList(ds(0)("PlayerID3"))
            If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                sJersey = "disk://graphics/players/jerseys/" & TeamList(lTeamID).GetLogoPath
            Else
                sJersey = ""
            End If

            sCommand = sCommand & "<div style = 'position:fixed; left:1570px; top:570px'>"
            sCommand = sCommand & "<div class='image'>"
            sCommand = sCommand & "<div class='parent'>"
            sCommand = sCommand & "<div class='imgPhoto'>"
            sCommand = sCommand & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px';>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div class='imgJersey'>"
            sCommand = sCommand & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div style = 'background-color:" & sColor2 & "; height:30px; width:40px; position:fixed; left:1535px; top:675px'>"
            sCommand = sCommand & "<p style='color:" & sColor1 & "; font-size:25px; position:fixed; left:1539px; top:672px'><b>SF</b></p>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div style = 'background-color:" & sColor1 & "; height:35px; width:220px; position:fixed; left:1535px; top:705px'>"
            sCommand = sCommand & "<p style='color:white; font-size:14px; position:fixed; left:1539px; top:712px'>" & .GetFirstName & " <b>" & .GetLastName & " (" & ConvertToYear(.Experience) & ")</b></p>"
            sCommand = sCommand & "</div>"
            If Not IsDBNull(ds(0)("PPG3")) Then
                sCommand = sCommand & "<div style = 'background-color:" & sColor2 & "; height:35px; width:220px; position:fixed; left:1535px; top:735px'>"
                sCommand = sCommand & "<p style='color:" & sColor1 & "; font-size:12px; position:fixed; left:1539px; top:742px'>" & Format(ds(0)("PPG3"), "0.0") & " PPG / " & Format(ds(0)("APG3"), "0.0") & " APG / " & Format(ds(0)("RPG3"), "0.0") & " RPG</p>"
                sCommand = sCommand & "</div>"
            End If
            sCommand = sCommand & "</div>"
        End With

        ' Power forward from PlayerID4, with the photo at 935, 365.
        With PlayerList(ds(0)("PlayerID4"))
            If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                sJersey = "disk://graphics/players/jerseys/" & TeamList(lTeamID).GetLogoPath
            Else
                sJersey = ""
            End If

            sCommand = sCommand & "<div style = 'position:fixed; left:935px; top:365px'>"
            sCommand = sCommand & "<div class='image'>"
            sCommand = sCommand & "<div class='parent'>"
            sCommand = sCommand & "<div class='imgPhoto'>"
            sCommand = sCommand & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px';>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div class='imgJersey'>"
            sCommand = sCommand & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div style = 'background-color:" & sColor2 & "; height:30px; width:40px; position:fixed; left:900px; top:470px'>"
            sCommand = sCommand & "<p style='color:" & sColor1 & "; font-size:25px; position:fixed; left:904px; top:467px'><b>PF</b></p>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div style = 'background-color:" & sColor1 & "; height:35px; width:220px; position:fixed; left:900px; top:500px'>"
            sCommand = sCommand & "<p style='color:white; font-size:14px; position:fixed; left:904px; top:507px'>" & .GetFirstName & " <b>" & .GetLastName & " (" & ConvertToYear(.Experience) & ")</b></p>"
            sCommand = sCommand & "</div>"
            If Not IsDBNull(ds(0)("PPG4")) Then
                sCommand = sCommand & "<div style = 'background-color:" & sColor2 & "; height:35px; width:220px; position:fixed; left:900px; top:530px'>"
                sCommand = sCommand & "<p style='color:" & sColor1 & "; font-size:12px; position:fixed; left:904px; top:537px'>" & Format(ds(0)("PPG4"), "0.0") & " PPG / " & Format(ds(0)("APG4"), "0.0") & " APG / " & Format(ds(0)("RPG4"), "0.0") & " RPG</p>"
                sCommand = sCommand & "</div>"
            End If
            sCommand = sCommand & "</div>"
        End With

        ' Centre from PlayerID5, with the photo at 1375, 395. Its badge text sits 10px in rather
        ' than 4px, since the single letter is narrower.
        With PlayerList(ds(0)("PlayerID5"))
            If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                sJersey = "disk://graphics/players/jerseys/" & TeamList(lTeamID).GetLogoPath
            Else
                sJersey = ""
            End If

            sCommand = sCommand & "<div style = 'position:fixed; left:1375px; top:395px'>"
            sCommand = sCommand & "<div class='image'>"
            sCommand = sCommand & "<div class='parent'>"
            sCommand = sCommand & "<div class='imgPhoto'>"
            sCommand = sCommand & "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:185px; max-height:135px';>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div class='imgJersey'>"
            sCommand = sCommand & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px'>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div style = 'background-color:" & sColor2 & "; height:30px; width:40px; position:fixed; left:1340px; top:500px'>"
            sCommand = sCommand & "<p style='color:" & sColor1 & "; font-size:25px; position:fixed; left:1350px; top:497px'><b>C</b></p>"
            sCommand = sCommand & "</div>"
            sCommand = sCommand & "<div style = 'background-color:" & sColor1 & "; height:35px; width:220px; position:fixed; left:1340px; top:530px'>"
            sCommand = sCommand & "<p style='color:white; font-size:14px; position:fixed; left:1344px; top:537px'>" & .GetFirstName & " <b>" & .GetLastName & " (" & ConvertToYear(.Experience) & ")</b></p>"
            sCommand = sCommand & "</div>"
            If Not IsDBNull(ds(0)("PPG5")) Then
                sCommand = sCommand & "<div style = 'background-color:" & sColor2 & "; height:35px; width:220px; position:fixed; left:1340px; top:560px'>"
                sCommand = sCommand & "<p style='color:" & sColor1 & "; font-size:12px; position:fixed; left:1344px; top:567px'>" & Format(ds(0)("PPG5"), "0.0") & " PPG / " & Format(ds(0)("APG5"), "0.0") & " APG / " & Format(ds(0)("RPG5"), "0.0") & " RPG</p>"
                sCommand = sCommand & "</div>"
            End If
            sCommand = sCommand & "</div>"

        End With

        ' Replaces the whole right column in one call, after all five starters have been appended.
        g_webUI.html("#rightcol", sCommand, False)
    End Sub
    ''' <summary>
    ''' Steps back one rank; from rank 1 it wraps to the selection's last rank. In the league-wide
    ''' view that is 25, because iConfCount(0) is 25.
    ''' </summary>
    Public Function loadLastTeam(webui As WebUI, jsonObj As Object) As Object
        iCurrentTeam -= 1
        If iCurrentTeam = 0 Then
            iCurrentTeam = iConfCount(iCurrentConf)
        End If
        ShowTeam()
        Return Nothing
    End Function
    ''' <summary>
    ''' Steps forward one rank and wraps to 1 after the selection's count. In a 14-team conference,
    ''' rank 14 goes to rank 1.
    ''' </summary>
    Public Function loadNextTeam(webui As WebUI, jsonObj As Object) As Object
        iCurrentTeam += 1
        If iCurrentTeam > iConfCount(iCurrentConf) Then
            iCurrentTeam = 1
        End If
        ShowTeam()
        Return Nothing
    End Function
    ''' <summary>
    ''' Jumps to the rank sent as iTeam. A value above the current selection's count is ignored, and
    ''' the displayed team stays unchanged.
    ''' </summary>
    Public Function loadShowMagTeam(webui As WebUI, jsonObj As Object) As Object
        Dim iTeamNum As Integer
        iTeamNum = getValueFromJSDataObject(jsonObj, "iTeam", Nothing)
        If iTeamNum <= iConfCount(iCurrentConf) Then
            iCurrentTeam = iTeamNum
            ShowTeam()
        End If

        Return Nothing
    End Function

End Class
