' Builds the header of a player card modal: the selected player's photo, name, team, biography,
' injury or redshirt badge, star ratings and per-game stats are put into one HTML string and
' injected into the #playercardheader element. The page is driven through the IPageModal hooks.
' OnShowFromLink stores the player ID from the query string in the shared g_SelectedPID. OnShow
' fills the window title regions and calls ShowPlayerCard, which reads that ID from PlayerList,
' TeamList, InjuryList and CurrentStatsList. Team colours drive an animated four-stop gradient
' background, and players without a team get fixed greys.
Imports EVVITO.ModGlobals
Imports ElectricUI
Imports System.Drawing
Partial Public Class playercard
    Implements IPageModal

    ''' <summary>
    ''' Holds the HTML form of the team's primary colour, or black for a player without a team;
    ''' ShowPlayerCard overwrites it on every render before using it.
    ''' </summary>
    Dim sColor As String ' = "#B1B1B1"
    ''' <summary>
    ''' Holds the HTML form of the team's secondary colour, or white for a player without a team; it
    ''' only feeds the third gradient stop.
    ''' </summary>
    Dim sColor2 As String ' = "#C21010"
    Dim sColor3 As String
    Dim sColor6 As String
    Dim iCallerList As Integer
    Dim iSubjectList As Integer
    Dim iChoice(3) As Integer
    Dim sType As String

    ''' <summary>
    ''' Entry point when the card is opened from a link; it only records which player to show, and
    ''' the rendering happens later in OnShow.
    ''' </summary>
    Public Sub OnShowFromLink(webui As WebUI, activePageHandler As IPageHandler, queryStringParams As Dictionary(Of String, Object)) Implements IPageModal.OnShowFromLink
        ' The query string must carry playerID: indexing a Dictionary with a missing key throws,
        ' and CInt fails on a non-numeric value.
        g_SelectedPID = CInt(queryStringParams("playerID"))
        ' Array.IndexOf returns -1 when the ID is not in CardOrder.
        CardLocation = Array.IndexOf(CardOrder, g_SelectedPID) ' previous/next step from this card's slot
    End Sub

    Public Sub OnHostPageLoad(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnHostPageLoad

    End Sub

    Public Sub OnHostPageCloseDown(webui As WebUI) Implements IPageModal.OnHostPageCloseDown

    End Sub

    ''' <summary>
    ''' Sets the league name, with its logo if the file exists, and today's date in the window
    ''' regions, then renders the card.
    ''' </summary>
    Public Sub OnShow(webui As WebUI, activePageHandler As IPageHandler, params As Object) Implements IPageModal.OnShow
        Dim sHeader, sSubHeader As String

        sHeader = League.GetLeagueName
        ' The league logo is shown at 27px height in front of the name only when the file exists
        ' on disk; otherwise plain text is used.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sHeader)
        Else
            webui.setCenterWindowRegion(sHeader)
        End If
        sSubHeader = GetToday()
        webui.setRightWindowRegion(sSubHeader)

        ' The header markup is injected into #playercardheader before the vbDisplayPlayerCard
        ' script function runs.
        ShowPlayerCard()
        g_webUI.executeJavaScript("vbDisplayPlayerCard()")

    End Sub

    Public Sub OnClose(webui As WebUI, activePageHandler As IPageHandler) Implements IPageModal.OnClose
    End Sub

    ''' <summary>
    ''' Reads g_SelectedPID, so that ID must be set before this runs, here or elsewhere. It builds
    ''' the whole header as one string and writes it into the page itself, so the return value
    ''' carries nothing.
    ''' </summary>
    Private Function ShowPlayerCard()

        Dim sPage As String

        Dim sLogo As String
        Dim sJersey As String
        Dim sJerseyNum As String
        Dim sTeam As String
        Dim sHT, sHS As String
        Dim sPrimeColor As String
        Dim sSecondColor As String
        Dim sThirdColor As String
        Dim sFourthColor As String
        Dim sCode As String
        Dim sIcon As String
        Dim sExperience As String
        Dim iRating, iRatingPot As Integer

        Dim sLvl1RatingMed, sLvl2RatingMed As String

        Dim sCode2 As String = vbNullString

        Dim o_Player As clsPlayer
        Dim iTeam As Integer


        ' PlayerList is keyed by player ID; TeamID 0 or less is treated as a player without a team
        ' throughout this method.
        o_Player = PlayerList.Item(g_SelectedPID)
        sCode2 = o_Player.UniquePID
        iTeam = o_Player.TeamID

        If iTeam > 0 Then
            sLogo = "disk://graphics/logos/" & TeamList.Item(iTeam).GetLogoPath
            ' FromOle turns the stored OLE colour integer into a Color, and ToHtml gives a name
            ' for known colours, such as "Black" or "White", and "#RRGGBB" for others. The checks
            ' below therefore test both names and hex strings.
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iTeam).PrimeColor))
            sColor2 = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iTeam).SecondColor))

            ' A black primary is rewritten to hex and paired with a grey second stop, so the
            ' gradient is not solid black; other primaries fade toward #111111.
            If sColor = "Black" Then
                sColor = "#000000"
                sColor2 = "#FFFFFF"
                sPrimeColor = sColor
                sSecondColor = "#666666"
            Else
                sPrimeColor = sColor
                sSecondColor = "#111111"
            End If

            ' ToHtml can give "White" or "#FFFFFF" for white, so these forms are checked. A white
            ' secondary is swapped for grey so the white text stays readable.
            If sColor2 = "white" Or sColor2 = "White" Or sColor2 = "#FFFFFF" Then
                sThirdColor = "#666666"
                sFourthColor = "#333333"
            Else
                sThirdColor = sColor2
                sFourthColor = "#333333"
            End If
        Else

            ' Without a team, a player with a country code above 1 gets that country's flag if the
            ' file exists, or an empty image source if it does not. Country 1 or below gets the
            ' association logo.
            If o_Player.Country > 1 Then
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/flags/" & GetCountry(o_Player.Country, True)) = True Then
                    sLogo = "disk://graphics/flags/" & GetCountry(o_Player.Country, True)
                Else
                    sLogo = ""
                End If
            Else
                sLogo = "disk://graphics/logos/assn/DDSCB.png"
            End If

            ' Every player without a team gets the same black-to-grey gradient.
            sColor = "#000000"
            sColor2 = "#FFFFFF"
            sPrimeColor = sColor
            sSecondColor = "#666666"
            sThirdColor = "#333333"
            sFourthColor = "#111111"
        End If


        ' A jersey image is layered over the photo only when the photo path starts with "fac/" or
        ' is the default image. It is the team's jersey when a file named like the team logo
        ' exists, and FA.png otherwise.
        If o_Player.GetPhoto.Substring(0, 4) = "fac/" Or o_Player.GetPhoto = "default.png" Then
            If iTeam > 0 Then
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList.Item(iTeam).GetLogoPath) = True Then
                    sJersey = "disk://graphics/players/jerseys/" & TeamList.Item(iTeam).GetLogoPath
                Else
                    sJersey = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sJersey = "disk://graphics/players/jerseys/FA.png"
            End If
        Else
            sJersey = ""
        End If

        ' An injury badge takes precedence over a redshirt badge, so an injured redshirted player
        ' shows only the injury.
        If o_Player.InjuryID > 0 Then
            sIcon = "<div class='ui red mini label' style='margin-left:20px'><i class='user injured white icon'></i>"
            ' For injury codes up to 4, the label shows a percentage and days injured. The
            ' percentage is half the endurance effect plus half the scoring effect, each
            ' truncated: EffEndurance 40 and EffScoring 30 give 20 + 15 = 35%.
            If InjuryList.Item(o_Player.InjuryID).InjuryCode <= 4 Then
                If o_Player.TimeInjured / o_Player.InjuryLength >= 0.5 Or o_Player.TimeInjured > 30 Then
                    sIcon = sIcon & UCase(InjuryList.Item(o_Player.InjuryID).GetInjuryName & " (" & Int((InjuryList.Item(o_Player.InjuryID).EffEndurance / 100 * 100) / 2) + Int(InjuryList.Item(o_Player.InjuryID).EffScoring / 2) & "% - " & o_Player.TimeInjured & " days)</div>")
                Else
                    sIcon = sIcon & UCase(InjuryList.Item(o_Player.InjuryID).GetInjuryName & " (" & Int((InjuryList.Item(o_Player.InjuryID).EffEndurance / 100 * 100) / 2) + Int(InjuryList.Item(o_Player.InjuryID).EffScoring / 2) & "% - " & o_Player.TimeInjured & " days)</div>")
                End If
            Else
                ' For codes above 4, the ratio of days injured to injury length picks the text. 3
                ' of 20 days gives 0.15, which reaches 0.1 and shows OUT; 1 of 20 gives 0.05 and
                ' shows the percentage instead.
                If o_Player.TimeInjured / o_Player.InjuryLength >= 0.1 Then
                    sIcon = sIcon & UCase(InjuryList.Item(o_Player.InjuryID).GetInjuryName & " (OUT - " & o_Player.TimeInjured & " days)</div>")
                Else
                    sIcon = sIcon & UCase(InjuryList.Item(o_Player.InjuryID).GetInjuryName & " (" & Int((InjuryList.Item(o_Player.InjuryID).EffEndurance / 100 * 100) / 2) + Int(InjuryList.Item(o_Player.InjuryID).EffScoring / 2) & "% - " & o_Player.TimeInjured & " days)</div>")
                End If
            End If

        ElseIf o_Player.Redshirt = True Then
            ' Only reached when the player has no injury.
            sIcon = "<div class='ui white mini label' style='margin-left:20px'><i class='tshirt red icon'></i>REDSHIRTED</div>"

        Else
            sIcon = ""
        End If

        ' A used redshirt is marked with "(R)" after the class year, and GPA is appended with one
        ' decimal, giving text such as the year, " / 3.2 GPA".
        If o_Player.RedshirtUsed = True Then
            sExperience = UCase(ConvertFullYear(o_Player.Experience)) & "  - (R)"
        Else
            sExperience = UCase(ConvertFullYear(o_Player.Experience))
        End If
        sExperience = sExperience & " / " & Format(o_Player.GPA, "0.0") & " GPA "

        ' Players on a team show their jersey number, position and full school and mascot name;
        ' players without a team show only the position and the team "NONE".
        If o_Player.TeamID > 0 Then
            sJerseyNum = " #" & o_Player.JerseyNum & " - " & UCase(ConvertFullPosition(o_Player.Position))
            sTeam = UCase(TeamList.Item(o_Player.TeamID).GetSchoolName & " " & TeamList.Item(o_Player.TeamID).GetMascotName)
        Else
            sJerseyNum = UCase(ConvertFullPosition(o_Player.Position))
            sTeam = "NONE"
        End If

        ' Only country 1 shows hometown, state and high school. For other countries the high
        ' school is blank and only the HomeState value is shown as the origin.
        If o_Player.Country = 1 Then
            sHS = o_Player.GetHighSchool
            sHT = o_Player.GetHomeTown & ", " & o_Player.GetHomeState
        Else
            sHS = ""
            sHT = o_Player.GetHomeState
        End If

        sCode = GetFlagCode(o_Player.PlayerID, 1)

        ' Players with a zero third scoring value get zero current and potential ratings.
        If o_Player.GetScoring(3) > 0 Then
            iRating = GetRating(o_Player.PlayerID)
            iRatingPot = GetRatingPot(o_Player.PlayerID)
            ' Potential is never shown below current: current 4 with potential 3 displays 4 for
            ' both.
            If iRating > iRatingPot Then
                iRatingPot = iRating
            End If
        Else
            iRating = 0
            iRatingPot = 0
        End If

        ' Both ratings are turned into star markup with different fill colours, white for current
        ' and off-white for potential.
        sLvl1RatingMed = GetPCRatingStarCodeMed(iRating, "#FFFFFF")
        sLvl2RatingMed = GetPCRatingStarCodeMed(iRatingPot, "#F8F8F8")

        ' The gradient runs at -45 degrees from the fourth colour to the primary one. The 400%
        ' background size lets the gradient animation move it over ten seconds.
        sPage = "<div style='width:1720px; margin-top:-17px; margin-left:-17px; background: linear-gradient(-45deg, " & sFourthColor & ", " & sThirdColor & ", " & sSecondColor & ", " & sPrimeColor & "); background-size: 400% 400%; animation : gradient 10s ease infinite;'>"

        sPage = sPage & "<div class='ui six column grid' style='height:200px; overflow:hidden; position:relative;'>"

        sPage = sPage & "<div class='ui column' style='width:2%'>"
        ' The team logo or flag is drawn large and at 20% opacity behind the card as a watermark.
        sPage = sPage & "<img style='position:absolute; left:75px; top:-100px; width:400px; height:400px; opacity:0.2' src=" & sLogo & ">"
        sPage = sPage & "</div>"

        sPage = sPage & "<div class='ui column' style='width:12%'>"
        sPage = sPage & "<div class='image' style='margin-top:17px'>"
        sPage = sPage & "<div class='parent'>"
        sPage = sPage & "<div class='imgPhoto'>"
        ' The photo and jersey divs are siblings inside one parent, so the jersey image sits over
        ' the face. When sJersey is empty, that image has no source.
        sPage = sPage & "<image src='disk://graphics/players/" & o_Player.GetPhoto & "' style='max-width:231px; max-height:169px';>"
        sPage = sPage & "</div>"
        sPage = sPage & "<div class='imgJersey'>"
        sPage = sPage & "<image src='" & sJersey & "' style='max-width:231px; max-height:169px'>"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"

        sPage = sPage & "<div class='ui column' style='width:28%'>"
        sPage = sPage & "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:20px'>" & UCase(o_Player.GetFirstName) & " </p>"
        ' Last names over 13 characters drop from 50px to 45px, with a matching margin change so
        ' the line stays in place.
        If o_Player.GetLastName.Length <= 13 Then
            sPage = sPage & "<p style='font-family:Oswald; font-size:50px; color:#FFFFFF; margin-top:-70px'><b>" & UCase(o_Player.GetLastName) & "</b></p>"
        Else
            sPage = sPage & "<p style='font-family:Oswald; font-size:45px; color:#FFFFFF; margin-top:-67px'><b>" & UCase(o_Player.GetLastName) & "</b></p>"
        End If

        ' Team lines of 28 or more characters use 14px instead of 15px to fit the column.
        If sTeam.Length >= 28 Then
            sPage = sPage & "<div class='ui header' style='margin-top:-60px'><img class='ui image' style='width:25px; height:25px' src=" & sLogo & "><div class='content' style='font-size:14px; color:#FFFFFF; margin-left:-5px; margin-top:5px'>" & sTeam & " - " & sJerseyNum & "&nbsp;&nbsp;" & sCode & "</div></div>"
        Else
            sPage = sPage & "<div class='ui header' style='margin-top:-60px'><img class='ui image' style='width:25px; height:25px' src=" & sLogo & "><div class='content' style='font-size:15px; color:#FFFFFF; margin-left:-5px; margin-top:5px'>" & sTeam & " - " & sJerseyNum & "&nbsp;&nbsp;" & sCode & "</div></div>"
        End If

        sPage = sPage & "<div style='margin-top:-15px;'>" & sIcon & "</div>"

        sPage = sPage & "</div>"

        sPage = sPage & "<div class='ui column' style='width:12%'>"

        sPage = sPage & "<div class ='ui tiny list' style='color:white'>"
        sPage = sPage & "<div class='item'>"
        sPage = sPage & "<div class='header' style='color:white'><i class='ruler white icon'></i>HEIGHT / WEIGHT</div>"
        sPage = sPage & o_Player.GetDisplayHeight & " / " & o_Player.Weight & " LBS"
        sPage = sPage & "</div>"
        sPage = sPage & "<div class='item'>"
        sPage = sPage & "<div class='header' style='color:white'><i class='birthday cake white icon'></i>AGE</div>"
        sPage = sPage & o_Player.Age & " YEARS OLD"
        sPage = sPage & "</div>"
        sPage = sPage & "<div class='item'>"
        sPage = sPage & "<div class='header' style='color:white'><i class='map marker alternate white icon'></i>FROM</div>"
        sPage = sPage & UCase(sHT)
        sPage = sPage & "</div>"
        sPage = sPage & "<div class='item'>"
        sPage = sPage & "<div class='header' style='color:white'><i class='school white icon'></i>HIGH SCHOOL</div>"
        sPage = sPage & UCase(sHS)
        sPage = sPage & "</div>"
        sPage = sPage & "<div class='item'>"
        ' The header label switches between scholarship and walk-on, but the value under it is
        ' always the experience and GPA text built earlier.
        If o_Player.Scholarship = True Then
            sPage = sPage & "<div class='header' style='color:white'><i class='graduation cap white icon'></i>SCHOLARSHIP</div>"
        Else
            sPage = sPage & "<div class='header' style='color:white'><i class='walking white icon'></i>WALKON</div>"
        End If
        sPage = sPage & sExperience
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"

        sPage = sPage & "</div>"

        sPage = sPage & "<div class='ui column' style='width:11%'>"

        sPage = sPage & "<div style='margin-top:40px; color:white'>"
        sPage = sPage & "CURRENT RATING<br>"
        sPage = sPage & sLvl1RatingMed & "<br><br>"
        sPage = sPage & "POTENTIAL RATING<br>"
        sPage = sPage & sLvl2RatingMed
        sPage = sPage & "</div>"

        sPage = sPage & "</div>"

        sPage = sPage & "<div class='ui column' style='width:35%; margin-top:45px'>"

        sPage = sPage & "<div class='ui five column grid'>"
        sPage = sPage & "<div class='ui column'>"
        sPage = sPage & "<div class='ui small statistic'>"
        sPage = sPage & "<div class='value' style='color:#FFFFFF'>"
        ' Each statistic comes from CurrentStatsList keyed by the same g_SelectedPID and is
        ' formatted to one decimal, so 12.25 shows as 12.3 and 0 as 0.0.
        sPage = sPage & Format((CurrentStatsList.Item(g_SelectedPID).PPG), "0.0")
        sPage = sPage & "</div>"
        sPage = sPage & "<div class='label' style='color:#F8F8F8'>"
        sPage = sPage & "Points<br />"
        sPage = sPage & "Per Game"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"

        sPage = sPage & "<div class='ui column'>"
        sPage = sPage & "<div class='ui small statistic'>"
        sPage = sPage & "<div class='value' style='color:#FFFFFF'>"
        sPage = sPage & Format((CurrentStatsList.Item(g_SelectedPID).APG), "0.0")
        sPage = sPage & "</div>"
        sPage = sPage & "<div class='label' style='color:#F8F8F8'>"
        sPage = sPage & "Assists<br />"
        sPage = sPage & "Per Game"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"

        sPage = sPage & "<div class='ui column'>"
        sPage = sPage & "<div class='ui small statistic'>"
        sPage = sPage & "<div class='value' style='color:#FFFFFF'>"
        sPage = sPage & Format((CurrentStatsList.Item(g_SelectedPID).RPG), "0.0")
        sPage = sPage & "</div>"
        sPage = sPage & "<div class='label' style='color:#F8F8F8'>"
        sPage = sPage & "Rebounds<br />"
        sPage = sPage & "Per Game"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"

        sPage = sPage & "<div class='ui column'>"
        sPage = sPage & "<div class='ui small statistic'>"
        sPage = sPage & "<div class='value' style='color:#FFFFFF'>"
        sPage = sPage & Format((CurrentStatsList.Item(g_SelectedPID).BPG), "0.0")
        sPage = sPage & "</div>"
        sPage = sPage & "<div class='label' style='color:#F8F8F8'>"
        sPage = sPage & "Blocks<br />"
        sPage = sPage & "Per Game"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"

        sPage = sPage & "<div class='ui column'>"
        sPage = sPage & "<div class='ui small statistic'>"
        sPage = sPage & "<div class='value' style='color:#FFFFFF'>"
        sPage = sPage & Format((CurrentStatsList.Item(g_SelectedPID).SPG), "0.0")
        sPage = sPage & "</div>"
        sPage = sPage & "<div class='label' style='color:#F8F8F8'>"
        sPage = sPage & "Steals<br />"
        sPage = sPage & "Per Game"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"
        sPage = sPage & "</div>"

        sPage = sPage & "</div>"
        sPage = sPage & "</div>"

        sPage = sPage & "</div>"

        o_Player = Nothing

        sPage = sPage & "</div>"

        ' The whole card replaces the contents of the #playercardheader element in one call.
        g_webUI.html("#playercardheader", sPage & "", False)

        ' Callers ignore the result; the visible effect is the HTML written above.
        Return Nothing

    End Function
End Class
