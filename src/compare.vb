' Lets the user pick one player on each of two sides and compares their per-game stats and sixteen
' ratings. OnLoadEnd clears the per-side state and fills both team dropdowns and both player
' dropdowns. When a team is picked, loadTeamPlayers stores it as that side's filter and rebuilds
' that side's player list. When a player is picked, loadShowPlayers draws that side's bio card and
' caches its numbers in dStats and iRatings. Once both sides hold a player, it redraws both sides
' so the lower value of each pair is dimmed. Both JS-callable functions read the side from "i2"
' and an id from "i1", and set iSide first, because getPlayers reads it.
Option Strict Off
Option Explicit On

Imports ElectricUI
Imports ElectricUI.HelperLib

''' <summary>
''' Page handler whose fields keep the two sides' selections and cached numbers between the separate
''' JS calls made on the same instance.
''' </summary>
Public Class compare
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Player id shown on each side, where 0 means no player. OnLoadEnd resets both, and
    ''' loadShowPlayers sets one per call; only when both are above 0 are the sides compared.
    ''' </summary>
    Private iPID1 As Integer
    Private iPID2 As Integer
    ''' <summary>
    ''' Row 0 is never used; the first index is the side (1 or 2). Columns 1 to 5 hold PPG, APG,
    ''' RPG, BPG and SPG in that order, matching the five stat blocks rendered later.
    ''' </summary>
    Private dStats(2, 5) As Double
    ''' <summary>
    ''' Side by rating slot; slots 1 to 16 follow the getter order in loadShowPlayers and must stay
    ''' aligned with the label chain that names each slot when rendering.
    ''' </summary>
    Private iRatings(2, 16) As Integer
    ''' <summary>
    ''' Team filter for each side's player dropdown, where 0 means all players. OnLoadEnd does not
    ''' reset these, so they keep whatever loadTeamPlayers last stored on this instance.
    ''' </summary>
    Private iTeamChosen1 As Integer
    Private iTeamChosen2 As Integer
    ''' <summary>
    ''' Side of the current request. Every branch tests only for 1, so any other value, including
    ''' the 0 set on load, is handled as side 2.
    ''' </summary>
    Private iSide As Integer

    ''' <summary>
    ''' Records the form that was active before this one in sLastForm, then marks this page as the
    ''' active form.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "Compare"
    End Sub

    ''' <summary>
    ''' Nothing is needed when the JavaScript context is created; all work happens in OnLoadEnd and
    ''' in the JS-callable functions.
    ''' </summary>
    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub

    ''' <summary>
    ''' Sets the header regions, resets the per-side state, then fills the four dropdowns. The order
    ''' matters because getPlayers reads iSide and the team filters.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sLeague As String
        Dim sToday As String
        Dim x As Integer
        Dim i As Integer

        sLeague = League.GetLeagueName()
        'set top region of page
        If fileExists(League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath()) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> " & sLeague)
        Else
            webui.setCenterWindowRegion(sLeague)
        End If
        sToday = GetToday()
        webui.setRightWindowRegion(sToday)

        ' Both player ids and every cached stat and rating are zeroed, so a fresh load starts with
        ' no comparison. Row 0 of the arrays is skipped because it is never read.
        iSide = 0
        iPID1 = 0
        iPID2 = 0
        For x = 1 To 2
            For i = 1 To 5
                dStats(x, i) = 0
            Next
            For i = 1 To 16
                iRatings(x, i) = 0
            Next
        Next

        ' getTeams is called once per dropdown, so the sort runs twice and gives identical markup
        ' for both sides.
        webui.html("#ddselecttm1", getTeams, False)
        webui.html("#ddselecttm2", getTeams, False)
        ' With iSide at 0, getPlayers takes its side-2 branch, so both lists are filtered by
        ' iTeamChosen2. That filter is 0, meaning every player, unless an earlier call on this
        ' instance changed it.
        webui.html("#ddselectpyr1", getPlayers, False)
        webui.html("#ddselectpyr2", getPlayers, False)

        'Display banner
        ShowLeagueBanner(0, "Player Comparison")
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' Supplies the fixed background image for this page through ICustomPageBackground.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

#Region "Class action routines"
    ''' <summary>
    ''' Builds dropdown item markup for every team, sorted by school name, after a leading "All
    ''' Players" item. The arrays use slots 1 to 363, so the team count must not exceed 363.
    ''' </summary>
    Private Function getTeams()
        Dim sb As New System.Text.StringBuilder
        Dim sSchool(363) As String
        Dim iID(363) As Integer
        Dim sTemp As String
        Dim sID As String
        Dim x As Integer
        Dim i As Integer

        ' Copies names and ids into parallel arrays so the sort can reorder them together without
        ' touching TeamList.
        For x = 1 To TeamList.Count()
            sSchool(x) = TeamList.Item(x).GetSchoolName
            iID(x) = TeamList.Item(x).TeamID
        Next
        ' Bubble sort with Count passes, each swapping adjacent out-of-order pairs. For example,
        ' names ["Duke","Army"] with ids [5,9] become ["Army","Duke"] with ids [9,5] after one
        ' pass.
        For x = 1 To TeamList.Count()
            For i = 1 To TeamList.Count() - 1
                If sSchool(i) > sSchool(i + 1) Then
                    sTemp = sSchool(i)
                    sSchool(i) = sSchool(i + 1)
                    sSchool(i + 1) = sTemp
                    ' The id is swapped through a String temporary; with Option Strict Off it
                    ' converts back to Integer when assigned into iID.
                    sID = CStr(iID(i))
                    iID(i) = iID(i + 1)
                    iID(i + 1) = sID
                End If
            Next
        Next
        ' Data value 0 is the "all players" choice; getPlayers treats a team id of 0 as no filter.
        sb.Append("<div Class='item' data-value='0'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'>All Players</div>")
        For x = 1 To TeamList.Count
            sb.Append("<div Class='item' data-value='" & iID(x) & "'><image src='disk://graphics/logos/" & TeamList.Item(iID(x)).GetLogoPath() & "'>" & sSchool(x) & "</div>")
        Next
        getTeams = sb.ToString()
    End Function

    ''' <summary>
    ''' Returns player dropdown items for the side in iSide. It lists every player when that side's
    ''' team filter is 0; otherwise it lists only players whose TeamID equals the filter. The list
    ''' is sorted by "Last, First" text.
    ''' </summary>
    Private Function getPlayers()
        Dim sb As New System.Text.StringBuilder
        Dim str As String
        Dim tmpPlayer As clsPlayer
        ' Sized to the player count, so slots 1 to Count always fit even when every player is
        ' listed. Slot 0 stays unused, and x counts the slots actually filled.
        Dim sName(PlayerList.Count()) As String
        Dim iID(PlayerList.Count()) As Integer
        Dim iTempID As Integer
        Dim sTempStr As String
        Dim iTeamID As Integer
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer

        If iSide = 1 Then
            iTeamID = iTeamChosen1
        Else
            iTeamID = iTeamChosen2
        End If

        x = 0
        If iTeamID = 0 Then
            For z = 1 To PlayerList.Count
                tmpPlayer = PlayerList.Item(z)
                x = x + 1
                str = tmpPlayer.GetLastName & ", " & tmpPlayer.GetFirstName
                ' Team ids 1 to 499 get the team abbreviation and 500 gets "(DRAFT)". Any other
                ' id, such as 0, gets no suffix.
                If tmpPlayer.TeamID > 0 And tmpPlayer.TeamID < 500 Then str = str & " (" & TeamList.Item(tmpPlayer.TeamID).GetTeamAbbrev & ")"
                If tmpPlayer.TeamID = 500 Then str = str & " (DRAFT)"
                sName(x) = str
                iID(x) = tmpPlayer.PlayerID
                tmpPlayer = Nothing
            Next
        Else
            For z = 1 To PlayerList.Count
                tmpPlayer = PlayerList.Item(z)
                ' A filtered list only matches real team ids, so the abbreviation lookup on the
                ' next lines always gets the chosen team.
                If tmpPlayer.TeamID = iTeamID Then
                    x = x + 1
                    str = tmpPlayer.GetLastName & ", " & tmpPlayer.GetFirstName
                    str = str & " (" & TeamList.Item(tmpPlayer.TeamID).GetTeamAbbrev & ")"
                    sName(x) = str
                    iID(x) = tmpPlayer.PlayerID
                End If
                tmpPlayer = Nothing
            Next
        End If
        ' Same bubble sort as getTeams, limited to the x filled slots and keeping iID aligned with
        ' sName. A team with no players gives an empty list.
        For y = 1 To x
            For z = 1 To x - 1
                If sName(z) > sName(z + 1) Then
                    sTempStr = sName(z)
                    sName(z) = sName(z + 1)
                    sName(z + 1) = sTempStr
                    iTempID = iID(z)
                    iID(z) = iID(z + 1)
                    iID(z + 1) = iTempID
                End If
            Next
        Next
        For y = 1 To x
            sb.Append("<div class='item' data-value='" & iID(y) & "'>" & sName(y) & "</div>")
        Next
        getPlayers = sb.ToString
    End Function


    ''' <summary>
    ''' JS callback for a team choice: "i2" is the side and "i1" the team id. iSide must be stored
    ''' before getPlayers runs, because that is how getPlayers picks which filter to read. It
    ''' returns Nothing; the output goes only to the page.
    ''' </summary>
    Function loadTeamPlayers(ByVal webui As WebUI, ByVal jsonObj As Object)
        iSide = getValueFromJSDataObject(jsonObj, "i2", Nothing)
        If iSide = 1 Then
            iTeamChosen1 = getValueFromJSDataObject(jsonObj, "i1", Nothing)
            webui.html("#ddselectpyr1", getPlayers, False)
        Else
            iTeamChosen2 = getValueFromJSDataObject(jsonObj, "i1", Nothing)
            webui.html("#ddselectpyr2", getPlayers, False)
        End If
        loadTeamPlayers = Nothing
    End Function

    ''' <summary>
    ''' JS callback for a player choice: "i2" is the side and "i1" the player id. It draws the
    ''' side's bio card and caches stats and ratings. It then renders either a two-sided comparison
    ''' or just this side, and an id of 0 or less clears the side instead.
    ''' </summary>
    Function loadShowPlayers(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim x As Integer
        Dim y As Integer
        Dim iPlayerID As Integer
        Dim iTeamID As Integer
        Dim tmpy As Integer
        Dim sBarColor As String
        Dim str As String
        Dim sLogo As String
        Dim sJersey As String
        Dim sSchool As String
        Dim sNumPos As String
        Dim sYear As String
        Dim sYear2 As String
        Dim sAppImage As String
        Dim sTeamColor As String
        ' Holds opacities (1 or 0.2) despite its name, and is reused first for the five stats and
        ' then for the sixteen ratings.
        Dim iRatingMax(16) As Double
        Dim tmpPlayer As clsPlayer

        ' Read first, because every branch and array index below depends on the side.
        iSide = getValueFromJSDataObject(jsonObj, "i2", Nothing)
        str = ""

        If iSide = 1 Then
            iPID1 = getValueFromJSDataObject(jsonObj, "i1", Nothing)
            iPlayerID = iPID1
        Else
            iPID2 = getValueFromJSDataObject(jsonObj, "i1", Nothing)
            iPlayerID = iPID2
        End If

        ' An id of 0 or less skips all drawing and falls to the branch that empties this side's
        ' three regions.
        If iPlayerID > 0 Then
            tmpPlayer = PlayerList.Item(iPlayerID)

            iTeamID = tmpPlayer.TeamID
            ' Same 1 to 499 real-team range used in getPlayers. Other ids use the association logo
            ' and a black card background.
            If iTeamID > 0 And iTeamID < 500 Then
                sLogo = "disk://graphics/logos/" & TeamList.Item(iTeamID).GetLogoPath
                ' PrimeColor is read as an OLE color and converted to an HTML hex string for the
                ' inline CSS gradient.
                sTeamColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(iTeamID).PrimeColor))
            Else
                sLogo = "disk://graphics/logos/assn/DDSCB.png"
                sTeamColor = "#000000"
            End If

            If tmpPlayer.TeamID > 0 And tmpPlayer.TeamID < 500 Then
                sNumPos = " #" & tmpPlayer.JerseyNum & " - " & UCase$(ConvertFullPosition(tmpPlayer.Position))
                sSchool = UCase$(TeamList.Item(tmpPlayer.TeamID).GetSchoolName() & " " & TeamList.Item(tmpPlayer.TeamID).GetMascotName())
            Else
                sNumPos = UCase$(ConvertFullPosition(tmpPlayer.Position))
                sSchool = "NONE"
            End If

            ' A jersey overlay is added only when the photo path starts with "fac/" or is
            ' "default.png". It uses the team's jersey if that file exists, otherwise FA.png, and
            ' other photos get an empty overlay source. The photo string must be at least four
            ' characters long or Substring throws.
            If tmpPlayer.GetPhoto().Substring(0, 4) = "fac/" Or tmpPlayer.GetPhoto() = "default.png" Then
                If iTeamID > 0 And iTeamID < 500 Then
                    If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList.Item(iTeamID).GetLogoPath) = True Then
                        sJersey = "disk://graphics/players/jerseys/" & TeamList.Item(iTeamID).GetLogoPath
                    Else
                        sJersey = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    sJersey = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sJersey = ""
            End If

            ' A used redshirt adds "(R)" after the class year.
            If tmpPlayer.RedshirtUsed = True Then
                sYear = UCase$(ConvertFullYear(tmpPlayer.Experience)) & "  - (R)"
            Else
                sYear = UCase$(ConvertFullYear(tmpPlayer.Experience))
            End If

            sYear2 = GetFlagCode(tmpPlayer.PlayerID, 1)

            ' The star image is built only when GetScoring(3) is above 0; otherwise that slot of
            ' the card is left empty.
            If tmpPlayer.GetScoring(3) > 0 Then
                sAppImage = GetPCRatingStarCodeMed(GetRating(tmpPlayer.PlayerID), "#FECB10")
            Else
                sAppImage = ""
            End If

            ' The card layers a faded team logo behind a three-column grid that holds a spacer,
            ' the photo with its jersey overlay, and the name, school, number, position, flag,
            ' year and stars. The negative margins pull the grid up over the logo.
            str = "<div class='ui column' style='width:800px; height:200px; border-radius: 10px; margin:-14px; background-color: " & sTeamColor & "; background-image: linear-gradient(to bottom, " & sTeamColor & " , rgba(0,0,0,0.5));'>"
            str = str & "<img style='width:200px; height:200px; opacity:0.2; margin-left:50px' src=" & sLogo & ">"
            str = str & "<div class='ui three column grid' style='margin-top:-203px'>"
            str = str & "<div class='ui column' style='width:80px'>"
            str = str & "</div>"
            str = str & "<div class='ui column' style='width:240px'>"
            str = str & "<div class='image' style='margin-top:17px'>"
            str = str & "<div class='parent'>"
            str = str & "<div class='imgPhoto'>"
            str = str & "<image src='disk://graphics/players/" & tmpPlayer.GetPhoto & "' style='max-width:231px; max-height:169px';>"
            str = str & "</div>"
            str = str & "<div class='imgJersey'>"
            str = str & "<image src='" & sJersey & "' style='max-width:231px; max-height:169px'>"
            str = str & "</div>"
            str = str & "</div>"
            str = str & "</div>"
            str = str & "</div>"
            str = str & "<div class='ui column' style='width:480px; margin-top:-10px'>"
            str = str & "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:20px'>" & UCase$(tmpPlayer.GetFirstName) & " </p>"
            str = str & "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:-70px'><b>" & UCase$(tmpPlayer.GetLastName) & "</b></p>"
            str = str & "<div class='ui header' style='margin-top:-60px'><div class='content' style='font-size:15px; color:#FFFFFF'>" & sSchool & " - " & sNumPos & "&nbsp;&nbsp;" & sYear2 & "</div></div>"
            str = str & "<div class='ui header' style='margin-top:-25px'><div class='content' style='font-size:15px; color:#FFFFFF'>" & sYear & "</div></div>"
            str = str & "<div style='margin-top:-20px'>" & sAppImage & "</div>"
            str = str & "</div>"
            str = str & "</div>"

            ' Output goes through g_webUI rather than the webui parameter, as in every later write
            ' in this function.
            If iSide = 1 Then
                g_webUI.html("#player1bio", str, False)
            Else
                g_webUI.html("#player2bio", str, False)
            End If

            ' Caches this side's per-game stats so a later call for the other side can compare
            ' against them without looking this player up again.
            dStats(iSide, 1) = CurrentStatsList.Item(tmpPlayer.PlayerID).PPG
            dStats(iSide, 2) = CurrentStatsList.Item(tmpPlayer.PlayerID).APG
            dStats(iSide, 3) = CurrentStatsList.Item(tmpPlayer.PlayerID).RPG
            dStats(iSide, 4) = CurrentStatsList.Item(tmpPlayer.PlayerID).BPG
            dStats(iSide, 5) = CurrentStatsList.Item(tmpPlayer.PlayerID).SPG

            ' The slot order here fixes the meaning of each rating column; the label chains
            ' further down name slots 1 to 16 in this same order.
            iRatings(iSide, 1) = tmpPlayer.GetFGI(3)
            iRatings(iSide, 2) = tmpPlayer.GetFGJ(3)
            iRatings(iSide, 3) = tmpPlayer.GetFG3(3)
            iRatings(iSide, 4) = tmpPlayer.GetFT(3)
            iRatings(iSide, 5) = tmpPlayer.GetScoring(3)
            iRatings(iSide, 6) = tmpPlayer.GetPassing(3)
            iRatings(iSide, 7) = tmpPlayer.GetHandling(3)
            iRatings(iSide, 8) = tmpPlayer.GetOReb(3)
            iRatings(iSide, 9) = tmpPlayer.GetDReb(3)
            iRatings(iSide, 10) = tmpPlayer.GetDefender(3)
            iRatings(iSide, 11) = tmpPlayer.GetBlock(3)
            iRatings(iSide, 12) = tmpPlayer.GetSteal(3)
            iRatings(iSide, 13) = tmpPlayer.GetDrawFoul(3)
            iRatings(iSide, 14) = tmpPlayer.GetDiscipline(3)
            iRatings(iSide, 15) = tmpPlayer.GetBballIQ(3)
            iRatings(iSide, 16) = tmpPlayer.GetAthletic(3)

            ' With both sides set, both sides' stats and ratings are redrawn so each reflects the
            ' comparison. Otherwise only the current side is drawn, at full opacity.
            If iPID1 > 0 And iPID2 > 0 Then
                ' For each side x, a value at least equal to the other side's gets opacity 1 and a
                ' lower one gets 0.2, so ties show both at full strength. For example, PPG 15.2
                ' against 12.0 gives side 1 opacity 1 and side 2 opacity 0.2.
                For x = 1 To 2
                    For y = 1 To 5
                        If x = 1 Then
                            If dStats(1, y) >= dStats(2, y) Then
                                iRatingMax(y) = 1
                            Else
                                iRatingMax(y) = 0.2
                            End If
                        Else
                            If dStats(2, y) >= dStats(1, y) Then
                                iRatingMax(y) = 1
                            Else
                                iRatingMax(y) = 0.2
                            End If
                        End If
                    Next
                    str = "<div class='ui five column grid'>"
                    str = str & "<div class='ui column'>"
                    str = str & "<div class='ui small statistic'>"
                    str = str & "<div class='value' style='color:#FFFFFF; opacity:" & iRatingMax(1) & "'>"
                    ' "0.0" always shows one decimal place, so a stat of 15 renders as "15.0".
                    str = str & Format(dStats(x, 1), "0.0")
                    str = str & "</div>"
                    str = str & "<div class='label' style='color:#FFFFFF; opacity:" & iRatingMax(1) & "'>"
                    str = str & "Points<br />"
                    str = str & "Per Game"
                    str = str & "</div>"
                    str = str & "</div>"
                    str = str & "</div>"
                    str = str & "<div class='ui column'>"
                    str = str & "<div class='ui small statistic'>"
                    str = str & "<div class='value' style='color:#FFFFFF; opacity:" & iRatingMax(2) & "'>"
                    str = str & Format(dStats(x, 2), "0.0")
                    str = str & "</div>"
                    str = str & "<div class='label' style='color:#FFFFFF; opacity:" & iRatingMax(2) & "'>"
                    str = str & "Assists<br />"
                    str = str & "Per Game"
                    str = str & "</div>"
                    str = str & "</div>"
                    str = str & "</div>"
                    str = str & "<div class='ui column'>"
                    str = str & "<div class='ui small statistic'>"
                    str = str & "<div class='value' style='color:#FFFFFF; opacity:" & iRatingMax(3) & "'>"
                    str = str & Format(dStats(x, 3), "0.0")
                    str = str & "</div>"
                    str = str & "<div class='label' style='color:#FFFFFF; opacity:" & iRatingMax(3) & "'>"
                    str = str & "Rebounds<br />"
                    str = str & "Per Game"
                    str = str & "</div>"
                    str = str & "</div>"
                    str = str & "</div>"
                    str = str & "<div class='ui column'>"
                    str = str & "<div class='ui small statistic'>"
                    str = str & "<div class='value' style='color:#FFFFFF; opacity:" & iRatingMax(4) & "'>"
                    str = str & Format(dStats(x, 4), "0.0")
                    str = str & "</div>"
                    str = str & "<div class='label' style='color:#FFFFFF; opacity:" & iRatingMax(4) & "'>"
                    str = str & "Blocks<br />"
                    str = str & "Per Game"
                    str = str & "</div>"
                    str = str & "</div>"
                    str = str & "</div>"
                    str = str & "<div class='ui column'>"
                    str = str & "<div class='ui small statistic'>"
                    str = str & "<div class='value' style='color:#FFFFFF; opacity:" & iRatingMax(5) & "'>"
                    str = str & Format(dStats(x, 5), "0.0")
                    str = str & "</div>"
                    str = str & "<div class='label' style='color:#FFFFFF; opacity:" & iRatingMax(5) & "'>"
                    str = str & "Steals<br />"
                    str = str & "Per Game"
                    str = str & "</div>"
                    str = str & "</div>"
                    str = str & "</div>"
                    str = str & "</div>"
                    ' The target id is built from x, so the loop fills "#player1stats" and then
                    ' "#player2stats".
                    g_webUI.html("#player" & x & "stats", str, False)
                Next
                ' Second pass over the sides, recomputing the opacities for all sixteen ratings
                ' before building each side's ratings grid.
                For x = 1 To 2
                    For y = 1 To 16
                        If x = 1 Then
                            If iRatings(1, y) >= iRatings(2, y) Then
                                iRatingMax(y) = 1
                            Else
                                iRatingMax(y) = 0.2
                            End If
                        Else
                            If iRatings(2, y) >= iRatings(1, y) Then
                                iRatingMax(y) = 1
                            Else
                                iRatingMax(y) = 0.2
                            End If
                        End If
                    Next
                    str = "<div class='ui four column grid'>"
                    For y = 1 To 16
                        ' In RealDraft mode ratings are multiplied by 10 only to choose the color
                        ' band; the label still shows the raw value. For example, a rating of 7
                        ' gives tmpy 70, which selects "#B4D95C" while the label shows 7.
                        If League.DisplayMode = eDisplayMode.RealDraft Then
                            tmpy = iRatings(x, y) * 10
                        Else
                            tmpy = iRatings(x, y)
                        End If
                        ' Bands are 10 wide, checked from the top down, so the first match wins.
                        ' For example, 65 fails the 90, 80 and 70 checks and gets "#DECA2E", and
                        ' anything under 20, including negatives, gets red.
                        If tmpy >= 90 Then
                            sBarColor = "#6ADB84"      'green
                        ElseIf tmpy >= 80 Then
                            sBarColor = "#B6DA60"      'yellow green
                        ElseIf tmpy >= 70 Then
                            sBarColor = "#B4D95C"      'green yellow
                        ElseIf tmpy >= 60 Then
                            sBarColor = "#DECA2E"      'yellow
                        ElseIf tmpy >= 50 Then
                            sBarColor = "#E7BD4D"      'yellow orange
                        ElseIf tmpy >= 40 Then
                            sBarColor = "#E6BB48"      'orange yellow
                        ElseIf tmpy >= 30 Then
                            sBarColor = "#EFBC72"      'orange 
                        ElseIf tmpy >= 20 Then
                            sBarColor = "#DA6060"      'red orange       
                        Else
                            sBarColor = "#D95C5C"      'red
                        End If
                        str = str & "<div class='ui column'><center>"
                        str = str & "<div class='ui mini statistic'>"
                        str = str & "<div class='value' style='opacity:" & iRatingMax(y) & "'>"
                        str = str & "<div class='ui huge label' style='color:#333333; background-color:" & sBarColor & "'>" & CStr(iRatings(x, y)) & "</div>"
                        str = str & "</div>"
                        str = str & "<div class='label' style='font-size:8pt; color:#FFFFFF; opacity:" & iRatingMax(y) & "'>"
                        ' Maps each slot to the display label; this chain must follow the getter
                        ' order where iRatings is filled.
                        If y = 1 Then
                            str = str & "Inside<br />"
                            str = str & "Shooting"
                        ElseIf y = 2 Then
                            str = str & "Midrange<br />"
                            str = str & "Shooting"
                        ElseIf y = 3 Then
                            str = str & "Outside<br />"
                            str = str & "Shooting"
                        ElseIf y = 4 Then
                            str = str & "Free Throw<br />"
                            str = str & "Shooting"
                        ElseIf y = 5 Then
                            str = str & "Scoring"
                        ElseIf y = 6 Then
                            str = str & "Passing"
                        ElseIf y = 7 Then
                            str = str & "Ball<br />"
                            str = str & "Handling"
                        ElseIf y = 8 Then
                            str = str & "Offensive<br />"
                            str = str & "Rebounding"
                        ElseIf y = 9 Then
                            str = str & "Defensive<br />"
                            str = str & "Rebounding"
                        ElseIf y = 10 Then
                            str = str & "Defensive<br />"
                            str = str & "Ability"
                        ElseIf y = 11 Then
                            str = str & "Shot<br />"
                            str = str & "Blocking"
                        ElseIf y = 12 Then
                            str = str & "Stealing"
                        ElseIf y = 13 Then
                            str = str & "Drawing<br />"
                            str = str & "Fouls"
                        ElseIf y = 14 Then
                            str = str & "Discipline"
                        ElseIf y = 15 Then
                            str = str & "Court IQ"
                        ElseIf y = 16 Then
                            str = str & "Athleticism"
                        End If
                        str = str & "</div>"
                        str = str & "</div>"
                        str = str & "</div>"
                    Next
                    str = str & "</center></div>"
                    ' Writes to "#player1ratings" or "#player2ratings" according to x.
                    g_webUI.html("#player" & x & "ratings", str, False)
                Next
            Else
                ' With only one side set, every stat opacity is 1 and the other side's regions are
                ' left untouched.
                For y = 1 To 5
                    iRatingMax(y) = 1
                Next
                str = "<div class='ui five column grid'>"
                str = str & "<div class='ui column'>"
                str = str & "<div class='ui small statistic'>"
                str = str & "<div class='value' style='color:#FFFFFF; opacity:" & iRatingMax(1) & "'>"
                str = str & Format(dStats(iSide, 1), "0.0")
                str = str & "</div>"
                str = str & "<div class='label' style='color:#FFFFFF; opacity:" & iRatingMax(1) & "'>"
                str = str & "Points<br />"
                str = str & "Per Game"
                str = str & "</div>"
                str = str & "</div>"
                str = str & "</div>"
                str = str & "<div class='ui column'>"
                str = str & "<div class='ui small statistic'>"
                str = str & "<div class='value' style='color:#FFFFFF; opacity:" & iRatingMax(2) & "'>"
                str = str & Format(dStats(iSide, 2), "0.0")
                str = str & "</div>"
                str = str & "<div class='label' style='color:#FFFFFF; opacity:" & iRatingMax(2) & "'>"
                str = str & "Assists<br />"
                str = str & "Per Game"
                str = str & "</div>"
                str = str & "</div>"
                str = str & "</div>"
                str = str & "<div class='ui column'>"
                str = str & "<div class='ui small statistic'>"
                str = str & "<div class='value' style='color:#FFFFFF; opacity:" & iRatingMax(3) & "'>"
                str = str & Format(dStats(iSide, 3), "0.0")
                str = str & "</div>"
                str = str & "<div class='label' style='color:#FFFFFF; opacity:" & iRatingMax(3) & "'>"
                str = str & "Rebounds<br />"
                str = str & "Per Game"
                str = str & "</div>"
                str = str & "</div>"
                str = str & "</div>"
                str = str & "<div class='ui column'>"
                str = str & "<div class='ui small statistic'>"
                str = str & "<div class='value' style='color:#FFFFFF; opacity:" & iRatingMax(4) & "'>"
                str = str & Format(dStats(iSide, 4), "0.0")
                str = str & "</div>"
                str = str & "<div class='label' style='color:#FFFFFF; opacity:" & iRatingMax(4) & "'>"
                str = str & "Blocks<br />"
                str = str & "Per Game"
                str = str & "</div>"
                str = str & "</div>"
                str = str & "</div>"
                str = str & "<div class='ui column'>"
                str = str & "<div class='ui small statistic'>"
                str = str & "<div class='value' style='color:#FFFFFF; opacity:" & iRatingMax(5) & "'>"
                str = str & Format(dStats(iSide, 5), "0.0")
                str = str & "</div>"
                str = str & "<div class='label' style='color:#FFFFFF; opacity:" & iRatingMax(5) & "'>"
                str = str & "Steals<br />"
                str = str & "Per Game"
                str = str & "</div>"
                str = str & "</div>"
                str = str & "</div>"
                str = str & "</div>"
                If iSide = 1 Then
                    g_webUI.html("#player1stats", str, False)
                Else
                    g_webUI.html("#player2stats", str, False)
                End If
                ' Same grid, color bands and labels as the comparison branch, but with opacity
                ' fixed at 1 and reading only this side's row of iRatings.
                str = "<div class='ui four column grid'>"
                For y = 1 To 16
                    If League.DisplayMode = eDisplayMode.RealDraft Then
                        tmpy = iRatings(iSide, y) * 10
                    Else
                        tmpy = iRatings(iSide, y)
                    End If
                    If tmpy >= 90 Then
                        sBarColor = "#6ADB84"      'green
                    ElseIf tmpy >= 80 Then
                        sBarColor = "#B6DA60"      'yellow green
                    ElseIf tmpy >= 70 Then
                        sBarColor = "#B4D95C"      'green yellow
                    ElseIf tmpy >= 60 Then
                        sBarColor = "#DECA2E"      'yellow
                    ElseIf tmpy >= 50 Then
                        sBarColor = "#E7BD4D"      'yellow orange
                    ElseIf tmpy >= 40 Then
                        sBarColor = "#E6BB48"      'orange yellow
                    ElseIf tmpy >= 30 Then
                        sBarColor = "#EFBC72"      'orange 
                    ElseIf tmpy >= 20 Then
                        sBarColor = "#DA6060"      'red orange       
                    Else
                        sBarColor = "#D95C5C"      'red
                    End If
                    str = str & "<div class='ui column'><center>"
                    str = str & "<div class='ui mini statistic'>"
                    str = str & "<div class='value' style='opacity:1'>"
                    str = str & "<div class='ui huge label' style='color:#333333; background-color:" & sBarColor & "'>" & CStr(iRatings(iSide, y)) & "</div>"
                    str = str & "</div>"
                    str = str & "<div class='label' style='font-size:8pt; color:#FFFFFF; opacity:1;'>"
                    If y = 1 Then
                        str = str & "Inside<br />"
                        str = str & "Shooting"
                    ElseIf y = 2 Then
                        str = str & "Midrange<br />"
                        str = str & "Shooting"
                    ElseIf y = 3 Then
                        str = str & "Outside<br />"
                        str = str & "Shooting"
                    ElseIf y = 4 Then
                        str = str & "Free Throw<br />"
                        str = str & "Shooting"
                    ElseIf y = 5 Then
                        str = str & "Scoring"
                    ElseIf y = 6 Then
                        str = str & "Passing"
                    ElseIf y = 7 Then
                        str = str & "Ball<br />"
                        str = str & "Handling"
                    ElseIf y = 8 Then
                        str = str & "Offensive<br />"
                        str = str & "Rebounding"
                    ElseIf y = 9 Then
                        str = str & "Defensive<br />"
                        str = str & "Rebounding"
                    ElseIf y = 10 Then
                        str = str & "Defensive<br />"
                        str = str & "Ability"
                    ElseIf y = 11 Then
                        str = str & "Shot<br />"
                        str = str & "Blocking"
                    ElseIf y = 12 Then
                        str = str & "Stealing"
                    ElseIf y = 13 Then
                        str = str & "Drawing<br />"
                        str = str & "Fouls"
                    ElseIf y = 14 Then
                        str = str & "Discipline"
                    ElseIf y = 15 Then
                        str = str & "Court IQ"
                    ElseIf y = 16 Then
                        str = str & "Athleticism"
                    End If
                    str = str & "</div>"
                    str = str & "</div>"
                    str = str & "</div>"
                Next
                str = str & "</center></div>"
                If iSide = 1 Then
                    g_webUI.html("#player1ratings", str, False)
                Else
                    g_webUI.html("#player2ratings", str, False)
                End If
            End If
            ' Releases the player reference once all of its markup and cached values have been
            ' taken.
            tmpPlayer = Nothing
        Else
            ' The player id for this side is now 0, so the old dStats and iRatings values left in
            ' its row are not compared until a new player is chosen here.
            If iSide = 1 Then
                g_webUI.html("#player1bio", "", False)
                g_webUI.html("#player1stats", "", False)
                g_webUI.html("#player1ratings", "", False)
            Else
                g_webUI.html("#player2bio", "", False)
                g_webUI.html("#player2stats", "", False)
                g_webUI.html("#player2ratings", "", False)
            End If
        End If
        ' Returns Nothing; all results reach the user only through the page regions written above.
        loadShowPlayers = Nothing
    End Function

#End Region

End Class
