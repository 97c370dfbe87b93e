' Builds the end-of-season awards page and then closes out the awards phase. OnLoadEnd fills the
' conference dropdown from getConfs. loadChangeConf receives a "conf" value from the page, stores
' it in iCurrentConf and fills the award dropdown from getAwards. loadShowAward receives an
' "award" value, reads the winner arrays at index iCurrentConf, and renders one HTML card per
' winner through GetCodeBlock into #cards. Conference 0 means the entire league and adds two
' league-only cards to the individual awards. loadEndAwards refreshes data, sends hiring emails,
' starts recruiting, advances the date and leaves the page.
Imports System.Text
Imports ElectricUI
Imports System.Drawing
Partial Public Class yearawards
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Conference chosen in the dropdown, where 0 is the entire league. It stays 0 until
    ''' loadChangeConf runs, so loadShowAward shows league-wide winners by default.
    ''' </summary>
    Dim iCurrentConf As Integer
    ''' <summary>
    ''' Award group chosen in the second dropdown: 1 is individual awards, 2 is first team and 3 is
    ''' second team, matching the data-value items built by getAwards.
    ''' </summary>
    Dim iCurrentAward As Integer

    ''' <summary>
    ''' Index into PlayerList of a league-only award winner; loadShowAward reads it only when
    ''' iCurrentConf is 0.
    ''' </summary>
    Dim Norton As Integer
    Dim MOP As Integer
    ''' <summary>
    ''' POY, DPOY, COY and FOY are indexed by conference ID, with slot 0 for the league, so
    ''' conference IDs must stay within 0 to 33. POY, DPOY and FOY hold PlayerList indexes, while
    ''' COY holds TeamList indexes.
    ''' </summary>
    Dim POY() As Integer = New Integer(33) {}
    Dim DPOY() As Integer = New Integer(33) {}
    Dim COY() As Integer = New Integer(33) {}
    Dim FOY() As Integer = New Integer(33) {}
    ''' <summary>
    ''' All-team selections, indexed as (pick, conference). loadShowAward reads picks 1 to 5, so row
    ''' 0 is never read.
    ''' </summary>
    Dim AllTeam1(5, 33) As Integer
    Dim AllTeam2(5, 33) As Integer

    Dim sPlayerList(5280) As String

    ''' <summary>
    ''' Resets two shared flags before the page renders.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLastForm = "NO"
        UseCardOrder = False
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)

    End Sub
    ''' <summary>
    ''' Sets the window title with a small logo and injects the conference items. These must exist
    ''' before the user can pick a conference and trigger loadChangeConf.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=exe://wssnlogo_small.png> Awards Presentation")
        webui.html("#ddselectconf", getConfs(), False)
    End Sub
    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)

    End Sub
    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub
    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://html/images/awards/awardsbg.png"
    End Function
    ''' <summary>
    ''' Returns the conference dropdown items as HTML: "Entire League" with value 0 first, then the
    ''' other conferences sorted by name with their conference IDs as values.
    ''' </summary>
    Private Function getConfs()
        Dim sb As New StringBuilder

        Dim i, j As Integer
        Dim sConfList(35) As String
        Dim iConfIDList(35) As Integer
        ' Both arrays are filled from index 1, leaving index 0 unused, and are kept parallel so
        ' each name stays paired with its ID through the sort.
        For i = 1 To ConferenceList.Count()
            sConfList(i) = ConferenceList(i).GetConfName()
            iConfIDList(i) = ConferenceList(i).ConferenceID
        Next i
        ' Bubble sort by name that swaps the ID with the name. For example, ("West", 4), ("East",
        ' 2) becomes ("East", 2), ("West", 4). Running the outer pass Count times guarantees full
        ' order.
        For i = 1 To ConferenceList.Count
            For j = 1 To ConferenceList.Count - 1
                If sConfList(j) > sConfList(j + 1) Then
                    Dim strTemp As String = sConfList(j)
                    sConfList(j) = sConfList(j + 1)
                    sConfList(j + 1) = strTemp
                    Dim lngTemp As Integer = iConfIDList(j)
                    iConfIDList(j) = iConfIDList(j + 1)
                    iConfIDList(j + 1) = lngTemp
                End If
            Next j
        Next i
        ' The value 0 is the key that loadShowAward and getAwards treat as the whole league.
        sb.Append("<div Class='item' data-value='0'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "'>Entire League</div>")
        For i = 1 To ConferenceList.Count
            ' Looks each conference up in ConferenceList by its sorted ID, and leaves out any
            ' conference abbreviated "Ind" from the list.
            If ConferenceList(iConfIDList(i)).GetConfAbbrev() <> "Ind" Then
                sb.Append("<div Class='item' data-value='" & iConfIDList(i) & "'><image src='disk://graphics/logos/assn/" & ConferenceList(iConfIDList(i)).GetLogoPath() & "'>" & ConferenceList(iConfIDList(i)).GetConfName() & "</div>")
            End If

        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Handler for a conference choice. The award list is rebuilt here because its icons and labels
    ''' depend on whether iCurrentConf is 0.
    ''' </summary>
    Function loadChangeConf(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        iCurrentConf = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "conf")
        webui.html("#ddselectaward", getAwards(), False)
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the three award-group items. Their values 1, 2 and 3 select the matching branches of
    ''' loadShowAward.
    ''' </summary>
    Private Function getAwards()
        Dim sb As New StringBuilder

        ' League-wide choices use All-American trophies, and any conference uses All-Conference
        ' trophies.
        If iCurrentConf = 0 Then
            sb.Append("<div Class='item' data-value='1'><image src='disk://graphics/trophies/award_norton.png'> Individual Awards</div>")
            sb.Append("<div Class='item' data-value='2'><image src='disk://graphics/trophies/award_allamer1.png'> 1st Team All-American</div>")
            sb.Append("<div Class='item' data-value='3'><image src='disk://graphics/trophies/award_allamer2.png'> 2nd Team All-American</div>")
        Else
            sb.Append("<div Class='item' data-value='1'><image src='disk://graphics/trophies/award_cpoy.png'> Individual Awards</div>")
            sb.Append("<div Class='item' data-value='2'><image src='disk://graphics/trophies/award_allconf1.png'> 1st Team All-Conference</div>")
            sb.Append("<div Class='item' data-value='3'><image src='disk://graphics/trophies/award_allconf2.png'> 2nd Team All-Conference</div>")
        End If


        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Renders the chosen award group as a cards container into #cards. Any award value other than
    ''' 1, 2 or 3 produces an empty container. Each winner goes through the same steps: look up the
    ''' team name and colour, choose a jersey overlay, then call GetCodeBlock.
    ''' </summary>
    Public Function loadShowAward(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim sBlock As String
        Dim iSpot As Integer
        Dim i As Integer
        Dim sColor As String
        Dim sTeam As String
        Dim iTeamID As Integer
        Dim sJersey As String

        iCurrentAward = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "award")
        ' GetCodeBlock reads per-game stats from DummyStatsList, so this assignment must come
        ' before any card is built.
        DummyStatsList = CurrentStatsList
        Dim sDisp As String
        sDisp = "<div class='ui inverted cards'>"

        If iCurrentAward = 1 Then
            If iCurrentConf = 0 Then
                'This is WSSN and we get to hand out Norton, MOP, POY, DPOY, and COY
                iSpot = Norton
                ' A TeamID of 0 or less means no team. Such a player gets "No School" and a black
                ' card background, and the team lookups are skipped.
                If PlayerList(iSpot).TeamID > 0 Then
                    iTeamID = PlayerList(iSpot).TeamID
                    sTeam = TeamList(iTeamID).GetSchoolName()
                    ' Converts the team's second colour from an OLE colour integer to an HTML
                    ' colour string, which is used as the card's image background.
                    sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(iTeamID).SecondColor))
                Else
                    iTeamID = 0
                    sTeam = "No School"
                    sColor = "#000000"
                End If
                ' A photo path starting with "fac/", or the "default.png" photo, gets a jersey
                ' image layered with it. The jersey is named after the team's logo path if that
                ' file exists under the app's jersey folder; otherwise, or with no team, FA.png is
                ' used.
                If PlayerList(iSpot).GetPhoto().Substring(0, 4) = "fac/" Or PlayerList(iSpot).GetPhoto() = "default.png" Then
                    If iTeamID > 0 Then
                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()) Then
                            sJersey = "disk://graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()
                        Else
                            sJersey = "disk://graphics/players/jerseys/FA.png"
                        End If
                    Else
                        sJersey = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    ' No jersey overlay for other photos. Concatenating Nothing in GetCodeBlock
                    ' yields an empty src attribute.
                    sJersey = Nothing
                End If
                sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_norton.png", "Norton Award", sTeam, True)
                sDisp = sDisp & sBlock
                ' Same card steps as the Norton card, applied to the MOP winner. The label
                ' includes the league's main tournament name.
                iSpot = MOP
                If PlayerList(iSpot).TeamID > 0 Then
                    iTeamID = PlayerList(iSpot).TeamID
                    sTeam = TeamList(iTeamID).GetSchoolName()
                    sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(iTeamID).SecondColor))
                Else
                    iTeamID = 0
                    sTeam = "No School"
                    sColor = "#000000"
                End If
                If PlayerList(iSpot).GetPhoto().Substring(0, 4) = "fac/" Or PlayerList(iSpot).GetPhoto() = "default.png" Then
                    If iTeamID > 0 Then
                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()) Then
                            sJersey = "disk://graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()
                        Else
                            sJersey = "disk://graphics/players/jerseys/FA.png"
                        End If
                    Else
                        sJersey = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    sJersey = Nothing
                End If
                sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_mop.png", League.GetMainTourn() & " Most Oustanding Player", sTeam, True)
                sDisp = sDisp & sBlock
            End If
            ' Conference-level awards start here and run for every conference, including 0. For
            ' the league, the cards that follow are labelled with a "WS" prefix and use league
            ' trophy images.
            iSpot = POY(iCurrentConf)
            If PlayerList(iSpot).TeamID > 0 Then
                iTeamID = PlayerList(iSpot).TeamID
                sTeam = TeamList(iTeamID).GetSchoolName()
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(iTeamID).SecondColor))
            Else
                iTeamID = 0
                sTeam = "No School"
                sColor = "#000000"
            End If
            If PlayerList(iSpot).GetPhoto().Substring(0, 4) = "fac/" Or PlayerList(iSpot).GetPhoto() = "default.png" Then
                If iTeamID > 0 Then
                    If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()) Then
                        sJersey = "disk://graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()
                    Else
                        sJersey = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    sJersey = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sJersey = Nothing
            End If
            ' Only the trophy file and the label differ between league and conference, and the
            ' same pattern repeats for DPOY, FOY and COY.
            If iCurrentConf = 0 Then
                sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_poy.png", "WS Player of the Year", sTeam, True)
            Else
                sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_cpoy.png", "Player of the Year", sTeam, True)
            End If
            sDisp = sDisp & sBlock
            iSpot = DPOY(iCurrentConf)
            If PlayerList(iSpot).TeamID > 0 Then
                iTeamID = PlayerList(iSpot).TeamID
                sTeam = TeamList(iTeamID).GetSchoolName()
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(iTeamID).SecondColor))
            Else
                iTeamID = 0
                sTeam = "No School"
                sColor = "#000000"
            End If
            If PlayerList(iSpot).GetPhoto().Substring(0, 4) = "fac/" Or PlayerList(iSpot).GetPhoto() = "default.png" Then
                If iTeamID > 0 Then
                    If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()) Then
                        sJersey = "disk://graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()
                    Else
                        sJersey = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    sJersey = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sJersey = Nothing
            End If
            If iCurrentConf = 0 Then
                sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_dpoy.png", "WS Defensive Player of the Year", sTeam, True)
            Else
                sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_cdpoy.png", "Defensive Player of the Year", sTeam, True)
            End If
            sDisp = sDisp & sBlock
            iSpot = FOY(iCurrentConf)
            If PlayerList(iSpot).TeamID > 0 Then
                iTeamID = PlayerList(iSpot).TeamID
                sTeam = TeamList(iTeamID).GetSchoolName()
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(iTeamID).SecondColor))
            Else
                iTeamID = 0
                sTeam = "No School"
                sColor = "#000000"
            End If
            If PlayerList(iSpot).GetPhoto().Substring(0, 4) = "fac/" Or PlayerList(iSpot).GetPhoto() = "default.png" Then
                If iTeamID > 0 Then
                    If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()) Then
                        sJersey = "disk://graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()
                    Else
                        sJersey = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    sJersey = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sJersey = Nothing
            End If
            If iCurrentConf = 0 Then
                sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_foy.png", "WS Freshman of the Year", sTeam, True)
            Else
                sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_cfoy.png", "Freshman of the Year", sTeam, True)
            End If
            sDisp = sDisp & sBlock
            ' COY stores a team index rather than a player index. The card shows the coach in slot
            ' 1 of that team, and its background uses that team's colour.
            iSpot = COY(iCurrentConf)
            sTeam = TeamList(iSpot).GetSchoolName()
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(iSpot).SecondColor))
            ' The coach photo is checked only for the "fac/" prefix. When it matches, a clothes
            ' image is layered with it, chosen by CoachStyle. A style of 0 or less falls back to
            ' 1.png, so style 3 gives clothes/3.png.
            If CoachList(TeamList(iSpot).GetCoachID(1)).GetCoachPhoto().Substring(0, 4) = "fac/" Then

                If CoachList(TeamList(iSpot).GetCoachID(1)).CoachStyle > 0 Then
                    sJersey = "disk://graphics/coaches/clothes/" & CoachList(TeamList(iSpot).GetCoachID(1)).CoachStyle & ".png"
                Else
                    sJersey = "disk://graphics/coaches/clothes/1.png"
                End If
            Else
                sJersey = Nothing
            End If
            ' bPlayer is False here, so GetCodeBlock treats iSpot as a TeamList index and shows
            ' team record lines instead of player stats.
            If iCurrentConf = 0 Then
                sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_coy.png", "WS Coach of the Year", sTeam, False)
            Else
                sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_ccoy.png", "Coach of the Year", sTeam, False)
            End If
            sDisp = sDisp & sBlock
        ElseIf iCurrentAward = 2 Then
            ' Five first-team cards in pick order 1 to 5 for the current conference column. Each
            ' follows the same team, colour and jersey steps as the individual cards.
            For i = 1 To 5
                iSpot = AllTeam1(i, iCurrentConf)
                If PlayerList(iSpot).TeamID > 0 Then
                    iTeamID = PlayerList(iSpot).TeamID
                    sTeam = TeamList(iTeamID).GetSchoolName()
                    sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(iTeamID).SecondColor))
                Else
                    iTeamID = 0
                    sTeam = "No School"
                    sColor = "#000000"
                End If
                If PlayerList(iSpot).GetPhoto().Substring(0, 4) = "fac/" Or PlayerList(iSpot).GetPhoto() = "default.png" Then
                    If iTeamID > 0 Then
                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()) Then
                            sJersey = "disk://graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()
                        Else
                            sJersey = "disk://graphics/players/jerseys/FA.png"
                        End If
                    Else
                        sJersey = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    sJersey = Nothing
                End If
                If iCurrentConf = 0 Then
                    sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_allamer1.png", "1st Team All-American", sTeam, True)
                Else
                    sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_allconf1.png", "1st Team All-Conference", sTeam, True)
                End If
                sDisp = sDisp & sBlock
            Next i
        ElseIf iCurrentAward = 3 Then
            ' Same as the first-team branch, but reads AllTeam2 and uses second-team trophies and
            ' labels.
            For i = 1 To 5
                iSpot = AllTeam2(i, iCurrentConf)
                If PlayerList(iSpot).TeamID > 0 Then
                    iTeamID = PlayerList(iSpot).TeamID
                    sTeam = TeamList(iTeamID).GetSchoolName()
                    sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(iTeamID).SecondColor))
                Else
                    iTeamID = 0
                    sTeam = "No School"
                    sColor = "#000000"
                End If
                If PlayerList(iSpot).GetPhoto().Substring(0, 4) = "fac/" Or PlayerList(iSpot).GetPhoto() = "default.png" Then
                    If iTeamID > 0 Then
                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()) Then
                            sJersey = "disk://graphics/players/jerseys/" & TeamList(iTeamID).GetLogoPath()
                        Else
                            sJersey = "disk://graphics/players/jerseys/FA.png"
                        End If
                    Else
                        sJersey = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    sJersey = Nothing
                End If
                If iCurrentConf = 0 Then
                    sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_allamer2.png", "2nd Team All-American", sTeam, True)
                Else
                    sBlock = GetCodeBlock(sColor, iSpot, sJersey, "award_allconf2.png", "2nd Team All-Conference", sTeam, True)
                End If
                sDisp = sDisp & sBlock
            Next i
        End If

        ' Closes the cards container opened at the start and replaces the whole contents of
        ' #cards, so each call shows only the latest award group.
        sDisp = sDisp & "</div>"
        webui.html("#cards", sDisp, False)
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the HTML for one 260px card. The left column holds the photo with its jersey or
    ''' clothes image, the right column holds the trophy, and a content area below holds the name
    ''' link, award name, a stat list and a footer. iSpot is a PlayerList index when bPlayer is True
    ''' and a TeamList index otherwise.
    ''' </summary>
    Private Function GetCodeBlock(ByVal sColor As String, ByVal iSpot As Integer, ByVal sJersey As String, ByVal sTrophyFile As String, ByVal sAwardName As String, ByVal sTeam As String, ByVal bPlayer As Boolean) As String

        Dim sDisp As String
        sDisp = ""
        ' The first assignment replaces the empty string, so each call starts a fresh card.
        sDisp = "<div class='card' style='width:260px'>"
        sDisp = sDisp & "<div class='image' style='background-color:" & sColor & "'>"
        sDisp = sDisp & "<div class='ui two column grid'>"
        sDisp = sDisp & "<div class='ui column'>"
        sDisp = sDisp & "<div class='image'>"
        sDisp = sDisp & "<div class='parent'>"
        sDisp = sDisp & "<div class='imgPhoto'>"
        ' Players' photos come from the players folder. For a coach, the photo belongs to the
        ' coach in slot 1 of team iSpot.
        If bPlayer Then
            sDisp = sDisp & "<image src='disk://graphics/players/" & PlayerList(iSpot).GetPhoto() & "' style='max-width:185px; max-height:135px;'>"
        Else
            sDisp = sDisp & "<image src='disk://graphics/coaches/" & CoachList(TeamList(iSpot).GetCoachID(1)).GetCoachPhoto() & "' style='max-width:185px; max-height:135px;'>"
        End If
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "<div class='imgJersey'>"
        ' The jersey or clothes path goes in as given. An sJersey of Nothing becomes an empty src.
        sDisp = sDisp & "<image src='" & sJersey & "' style='max-width:185px; max-height:135px;'>"
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "<div class='ui column'>"
        sDisp = sDisp & "<img src='disk://graphics/trophies/" & sTrophyFile & "' style='max-width:106px; max-height:135px;'>"
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "<div class='content'>"
        If bPlayer Then
            ' The link carries a playerID or coachID attribute together with the player-link or
            ' coach-link class, so page script can locate the person. The name is built as first
            ' name, a space, then last name.
            sDisp = sDisp & "<div class='header'><a playerID=" & PlayerList(iSpot).PlayerID & " class='player-link'>" & PlayerList(iSpot).GetFirstName() + " " + PlayerList(iSpot).GetLastName() & "</a></div>"
        Else
            sDisp = sDisp & "<div class='header'><a coachID=" & CoachList(TeamList(iSpot).GetCoachID(1)).CoachID & " class='coach-link'>" & CoachList(TeamList(iSpot).GetCoachID(1)).GetFirstName() + " " + CoachList(TeamList(iSpot).GetCoachID(1)).GetLastName() & "</a></div>"
        End If
        sDisp = sDisp & "<div class='meta'>"
        sDisp = sDisp & sAwardName
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "<div class='description'>"
        sDisp = sDisp & "<ul>"
        If bPlayer Then
            ' Per-game averages are rounded to one decimal, so a PPG of 18.46 shows as "18.5".
            ' They are read from DummyStatsList at the player's index.
            sDisp = sDisp & "<li>" & Format(DummyStatsList(iSpot).PPG, "0.0") & " Points Per Game</li>"
            sDisp = sDisp & "<li>" & Format(DummyStatsList(iSpot).APG, "0.0") & " Assists Per Game</li>"
            sDisp = sDisp & "<li>" & Format(DummyStatsList(iSpot).RPG, "0.0") & " Rebounds Per Game</li>"
            sDisp = sDisp & "<li>" & Format(DummyStatsList(iSpot).SPG, "0.0") & " Steals Per Game</li>"
            sDisp = sDisp & "<li>" & Format(DummyStatsList(iSpot).BPG, "0.0") & " Blocks Per Game</li>"
        Else
            sDisp = sDisp & "<li>" & TeamList(iSpot).Wins & " Wins</li>"
            sDisp = sDisp & "<li>" & TeamList(iSpot).Losses & " Losses</li>"
            ' WinPct is divided by 1000 before formatting to three decimals, so a stored 750 shows
            ' as 0.750.
            sDisp = sDisp & "<li>" & Format(TeamList(iSpot).WinPct / 1000, "0.000") & " Win Pct.</li>"
        End If
        sDisp = sDisp & "</ul>"
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "<div class='extra content'>"
        sDisp = sDisp & "<span class='right floated'>"
        ' The footer shows the full position name for players and the fixed word "Coach" for
        ' coaches. The team name follows beside a basketball icon.
        If bPlayer Then
            sDisp = sDisp & ConvertFullPosition(PlayerList(iSpot).Position)
        Else
            sDisp = sDisp & "Coach"
        End If
        sDisp = sDisp & "</span>"
        sDisp = sDisp & "<span>"
        sDisp = sDisp & "<i class='basketball ball icon'></i>"
        sDisp = sDisp & sTeam
        sDisp = sDisp & "</span>"
        sDisp = sDisp & "</div>"
        sDisp = sDisp & "</div>"
        Return sDisp
    End Function
    ''' <summary>
    ''' Ends the awards phase. It refreshes shared data, emails each human coach about the job
    ''' market, posts a hiring notice to the commissioner, initialises recruiting, advances the date
    ''' by 5, and navigates to the right home page.
    ''' </summary>
    Public Function loadEndAwards(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim x As New CRecruiting
        Dim sSQL As String
        Dim DataList As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim sTheMessage As String

        ' These three updates run before the loop, which reads CoachList fields such as IsHuman,
        ' CoachID and TeamID.
        UpdateData()
        UpdateCoaches()
        UpdateTeams()

        Dim i As Integer

        ' Only human-controlled coaches get the job-market email, and each copy goes into the
        ' database for that coach's ID.
        For i = 1 To CoachList.Count
            If CoachList(i).IsHuman Then
                sTheMessage = "Coach - this is your opportunity to move to another school if you wish. By clicking the advance link in the left side menu you will be taken to a screen that will let you apply for any coaching vacancy you wish. If you do not wish to apply for a job simply go to the screen and click the <b>advance button</b> to progress in the offseason."

                ' A fresh parameter list is built for each coach. Reusing the previous one would
                ' repeat every parameter name in the next insert.
                DataList = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
                DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Coaching Jobs Available!"})
                DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sTheMessage})
                DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = 344})
                DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList(i).CoachID})
                DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = CoachList(i).TeamID})
                DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "headcoachhire"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB(CoachList(i).CoachID).preparedInsert(sSQL, DataList)
                ' The email sound plays only for the coach currently loaded, not once per human
                ' coach.
                If CoachList(i).CoachID = League.CoachLoaded Then
                    PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
        Next i

        sTheMessage = "Now is the time when head coaches are allowed to be hired. To continue to this phase click the advance link in the left side menu."

        ' A single notice with CoachID and TeamID set to 0 goes to the commissioner database
        ' rather than to any coach's database.
        DataList = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
        DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Head Coach Hiring"})
        DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sTheMessage})
        DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = 344})
        DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = 0})
        DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
        DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
        DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
        DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
        DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = 0})
        DataList.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "headcoachhire"})
        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
        g_commishDB.preparedInsert(sSQL, DataList)

        ' Recruiting is initialised after the emails and before the date advances.
        x.InitializeRecruiting(False)

        AdvanceDate(5)

        ' Clears navigation history and resets the form markers, so the user cannot go back into
        ' the finished awards page.
        EmptyBackStack = True
        sActiveForm = "NO"
        sLastForm = sActiveForm
        ' A loaded coach with a team goes to the dashboard, and one without a team goes to the
        ' office page. UserLoaded 0 goes to the commissioner office, and a negative value leaves
        ' the page where it is.
        If UserLoaded > 0 Then
            If CoachList(UserLoaded).TeamID > 0 Then
                webui.GoToPage("html/dashboard.html", True)
            Else
                webui.GoToPage("html/office.html", True)
            End If

        ElseIf UserLoaded = 0 Then
            webui.GoToPage("html/commishoffice.html", True)
        End If
        Return Nothing
    End Function
End Class
