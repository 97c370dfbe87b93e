' Builds a pre-game starting lineups screen for the matchup held in HomeTeamTemp and AwayTeamTemp,
' and starts the tip-off flow. When the page finishes loading, OnLoadEnd finds that game in the
' current day's schedule and writes a header with ranks or seeds and records. It then paints each
' team's colored band and repeating name ticker, and finally calls ShowStarters to place both
' teams' five starters. loadTipOff is a separate entry point: it applies scouting bonuses for
' computer-run assistant coaches, opens a scouting modal for a human-run side, and moves to the
' game screen only when neither side is human. All teams, players, coaches, stats, bonuses and the
' play type are shared state declared outside this class.
Imports ElectricUI

''' <summary>
''' Page handler for the lineups screen; it also supplies its own background image through
''' ICustomPageBackground.GetBackgroundURL.
''' </summary>
Public Class startinglineups
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Nothing is prepared before loading, because all drawing in this class happens in OnLoadEnd
    ''' once the page elements exist.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)

    End Sub

    ''' <summary>
    ''' Writes every region of the page in a fixed order: window title, then schedule-driven header,
    ''' then both team bands, then the matchup line, and last the starter cards. The matchup line
    ''' depends on text set while scanning the schedule.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim html As String
        Dim VisitorColor As String
        Dim MinorTypeT As Integer
        Dim VisTeamRankT, HomeTeamRankT As Integer
        Dim HomeTeamT, VisTeamT As String
        Dim RowTeam, HTW, VTW As String
        Dim RecT As Integer
        Dim GBLEvent As String
        ' Title reads visitor logo and full name, "@", then home full name and logo, so the
        ' visitor always appears on the left.
        webui.setCenterWindowRegion("<img style=vertical-align:middle height=25 src=disk://graphics/logos/" & TeamList.Item(AwayTeamTemp).GetLogoPath & "> " & TeamList.Item(AwayTeamTemp).GetSchoolName() & " " & TeamList.Item(AwayTeamTemp).GetMascotName() & " @ " & TeamList.Item(HomeTeamTemp).GetSchoolName() & " " & TeamList.Item(HomeTeamTemp).GetMascotName() & " <img style=vertical-align:middle height=25 src=disk://graphics/logos/" & TeamList.Item(HomeTeamTemp).GetLogoPath & ">")
        ' The schedule is kept per day, offset by 196 from League.GameDate, so a GameDate of 200
        ' reads day list 4. Every game that day is checked, but only the one pairing these two
        ' teams sets the header text. If none matches, the team strings stay Nothing and
        ' concatenate as empty text.
        For RecT = 1 To ScheduleList(League.GameDate - 196).Count
            With ScheduleList(League.GameDate - 196).Item(RecT)
                If .Home = HomeTeamTemp And .Visitor = AwayTeamTemp Then
                    ' Tournament number 90 shows bracket seeds and overall record only, e.g. "[3]
                    ' School" with "(20-8)"; poll ranks are ignored there.
                    If .TournamentNumber = 90 Then
                        HomeTeamRankT = 0
                        VisTeamRankT = 0
                        VisTeamT = "[" & CStr(.VisitorSeed) & "] " & TeamList.Item(.Visitor).GetSchoolName()
                        VTW = "(" & CStr(TeamList.Item(.Visitor).Wins) & "-" & CStr(TeamList.Item(.Visitor).Losses) & ")"
                        HomeTeamT = "[" & CStr(.HomeSeed) & "] " & TeamList.Item(.Home).GetSchoolName()
                        HTW = "(" & CStr(TeamList.Item(.Home).Wins) & "-" & CStr(TeamList.Item(.Home).Losses) & ")"
                    Else
                        ' HomeTeamRankT receives the visitor's rank and builds VisTeamT, while
                        ' VisTeamRankT receives the home rank; a rank of 0 or less means no "#"
                        ' prefix, and a rank of 5 gives "#5 School".
                        HomeTeamRankT = TeamList.Item(.Visitor).Rank
                        VisTeamRankT = TeamList.Item(.Home).Rank
                        If HomeTeamRankT > 0 Then
                            VisTeamT = "#" & CStr(HomeTeamRankT) & " " & TeamList.Item(.Visitor).GetSchoolName()
                        Else
                            VisTeamT = TeamList.Item(.Visitor).GetSchoolName()
                        End If
                        If VisTeamRankT > 0 Then
                            HomeTeamT = "#" & CStr(VisTeamRankT) & " " & TeamList.Item(.Home).GetSchoolName()
                        Else
                            HomeTeamT = TeamList.Item(.Home).GetSchoolName()
                        End If
                        If .Tournament = True Then 'used for ncaa tournament and all Independent games in non-college leagues
                            VTW = "(" & CStr(TeamList.Item(.Visitor).Wins) & "-" & CStr(TeamList.Item(.Visitor).Losses) & ")"
                            HTW = "(" & CStr(TeamList.Item(.Home).Wins) & "-" & CStr(TeamList.Item(.Home).Losses) & ")"
                        Else
                            ' Teams sharing a ConferenceID show overall plus conference record and
                            ' the conference abbreviation, e.g. "(15-6, 7-3 " plus the
                            ' abbreviation. Otherwise the visitor shows its road record and the
                            ' home team its home record, e.g. "(15-6, 4-2 Away)".
                            If TeamList.Item(.Home).ConferenceID = TeamList.Item(.Visitor).ConferenceID Then 'conference game
                                VTW = "(" & CStr(TeamList.Item(.Visitor).Wins) & "-" & CStr(TeamList.Item(.Visitor).Losses) & ", " & CStr(TeamList.Item(.Visitor).ConfWins) & "-" & CStr(TeamList.Item(.Visitor).ConfLosses) & " " & ConferenceList.Item(TeamList.Item(.Visitor).ConferenceID).GetConfAbbrev() & ")"
                                HTW = "(" & CStr(TeamList.Item(.Home).Wins) & "-" & CStr(TeamList.Item(.Home).Losses) & ", " & CStr(TeamList.Item(.Home).ConfWins) & "-" & CStr(TeamList.Item(.Home).ConfLosses) & " " & ConferenceList.Item(TeamList.Item(.Home).ConferenceID).GetConfAbbrev() & ")"
                            Else
                                VTW = "(" & CStr(TeamList.Item(.Visitor).Wins) & "-" & CStr(TeamList.Item(.Visitor).Losses) & ", " & CStr(TeamList.Item(.Visitor).AwayWins) & "-" & CStr(TeamList.Item(.Visitor).AwayLosses) & " Away)"
                                HTW = "(" & CStr(TeamList.Item(.Home).Wins) & "-" & CStr(TeamList.Item(.Home).Losses) & ", " & CStr(TeamList.Item(.Home).HomeWins) & "-" & CStr(TeamList.Item(.Home).HomeLosses) & " Home)"
                            End If
                        End If
                    End If
                    If .Tournament = True Then
                        If .TournamentNumber <= 14 Then
                            League.GetTournName(.TournamentNumber)
                        Else
                            ' Numbers 90 to 93 map to the league's main, second, third and fourth
                            ' tournament names with " Tournament" appended.
                            If .TournamentNumber = 90 Then
                                GBLEvent = League.GetMainTourn() & " Tournament"
                            Else
                                If .TournamentNumber = 91 Then
                                    GBLEvent = League.GetSecondTourn() & " Tournament"
                                Else
                                    If .TournamentNumber = 92 Then
                                        GBLEvent = League.GetThirdTourn() & " Tournament"
                                    Else
                                        If .TournamentNumber = 93 Then
                                            GBLEvent = League.GetFourthTourn() & " Tournament"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        MinorTypeT = .TournamentNumber
                        ' The header shows the logo markup returned for this tournament number; If
                        ' turns a Nothing result into an empty string before it is written.
                        html = GetTournamentLgLogo(.TournamentNumber)
                        webui.html("#tournamentheader", If(html, ""), False)
                    Else
                        ' Regular-season games empty the tournament header.
                        webui.html("#tournamentheader", "", False)
                    End If
                End If
            End With
        Next RecT
        ' The visitor band uses the team's primary color lightened by 0.15 as a 1405×410 px block.
        With TeamList.Item(AwayTeamTemp)
            ' PrimeColor is stored as an OLE color integer; FromOle then ToHtml turns it into a
            ' CSS color string such as "#1A2B3C" or a known color name.
            VisitorColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
            html = ""
            html = "<div style='width:1405px; height:410px; padding-left:0; padding-top:0; background-color:" & LightenColor(VisitorColor, 0.15) & "'></div>"
            webui.html("#visitorbg", If(html, ""), False)

            html = ""
            RowTeam = ""
            ' The ticker repeats the uppercased school and mascot with a small logo 30 times
            ' inside a 2000 px wide strip, so it fills the band.
            For RecT = 1 To 30
                RowTeam &= UCase(.GetSchoolName() & " " & .GetMascotName()) & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<img style='position:relative; top:4px; height:20px; width:20px' src=disk://graphics/logos/" & .GetLogoPath & ">&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            Next
            ' The strip's left edge is offset by a random value from RandomRange(-300, -50), so
            ' the repeated text starts at a varying position each time the page loads.
            html &= "<div style='color:white; font-family:Sessions; font-size:18px; letter-spacing: 1px; width:2000px; position:relative; top:-1px; left:" & CStr(RandomRange(-300, -50)) & "px'>" & RowTeam & "</div>"
            webui.html("#visitorteam", If(html, ""), False)
        End With

        ' The home band repeats the visitor steps; VisitorColor is reused here to hold the home
        ' team's color.
        With TeamList.Item(HomeTeamTemp)
            VisitorColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
            html = ""
            html = "<div style='width:1405px; height:410px; padding-left:0; padding-top:0; background-color:" & LightenColor(VisitorColor, 0.15) & "'></div>"
            webui.html("#homebg", If(html, ""), False)

            html = ""
            RowTeam = ""
            For RecT = 1 To 30
                RowTeam &= UCase(.GetSchoolName() & " " & .GetMascotName()) & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<img style='position:relative; top:4px; height:20px; width:20px' src=disk://graphics/logos/" & .GetLogoPath & ">&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            Next
            html &= "<div style='color:white; font-family:Sessions; font-size:18px; letter-spacing: 1px; width:2000px; position:relative; top:-1px; left:" & CStr(RandomRange(-300, -50)) & "px'>" & RowTeam & "</div>"
            webui.html("#hometeam", If(html, ""), False)
        End With

        ' The visitor text is uppercased but the home text is not; records follow each name in the
        ' format chosen above.
        html = "<div><font style='color:white' size='5'>" & UCase(VisTeamT) & " " & VTW & " @ " & HomeTeamT & " " & HTW & "</font></div>"
        webui.html("#teamsplaying", If(html, ""), False)

        ' Starters are drawn last. ShowStarters writes through g_webUI rather than the webui
        ' passed in here.
        ShowStarters()

    End Sub

    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL

        Return "app://html/images/startinglineups/lineup.png"

    End Function

    ''' <summary>
    ''' Builds five cards per team from depth chart slots 1 to 5, home in the lower row and visitor
    ''' in the upper row. Each card has three fixed-position blocks: a photo with an optional jersey
    ''' overlay, a right-aligned jersey number, and name plus stats. Columns start at x 266, 549,
    ''' 830, 1111 and 1392, roughly 281 px apart.
    ''' </summary>
    Private Sub ShowStarters()
        Dim i As Integer
        Dim html As String = ""
        Dim StrColor As String = ""
        Dim ThSrc As String

        ' This value is overwritten inside the loop before it is used, so only the per-player
        ' assignments reach the markup.
        StrColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(HomeTeamTemp).SecondColor))
        For i = 1 To 5 Step 1
            ' GetDepthChart(i) yields the PlayerList key of the starter in slot i.
            With PlayerList.Item(TeamList.Item(HomeTeamTemp).GetDepthChart(i))

                ' GetPhoto must return at least four characters or Substring throws. Photos under
                ' "fac/", or the default photo, get a jersey overlay named after the team's logo
                ' path; any other photo leaves ThSrc Nothing, which renders as an empty src.
                If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                    ThSrc = "disk://graphics/players/jerseys/" & TeamList.Item(HomeTeamTemp).GetLogoPath
                Else
                    ThSrc = Nothing
                End If

                ' Photo blocks sit at top 689 px for the home row; only the left position changes
                ' per slot.
                If i = 1 Then
                    html &= "<div class='image' style='position:fixed; top:689px; left:266px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf i = 2 Then
                    html &= "<div class='image' style='position:fixed; top:689px; left:549px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf i = 3 Then
                    html &= "<div class='image' style='position:fixed; top:689px; left:830px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf i = 4 Then
                    html &= "<div class='image' style='position:fixed; top:689px; left:1111px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf i = 5 Then
                    html &= "<div class='image' style='position:fixed; top:689px; left:1392px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                End If

                ' The photo and overlay images share one parent so the clothes layer sits with the
                ' photo; both use the same 260×190 max size.
                html &= "<div class='parent'>"
                html &= "<div class='imgPhoto'>"
                html &= "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:260px; max-height:190px;'>"
                html &= "</div>"
                html &= "<div class='imgClothes'>"
                html &= "<image src='" & ThSrc & "' style='max-width:260px; max-height:190px;'>"
                html &= "</div>"
                html &= "</div>"
                html &= "</div>"

                ' The 60 px number box starts 4 to 11 px left of each photo column at top 895 px.
                If i = 1 Then
                    html &= "<div style='position:fixed; width:60px; top:895px; left:262px'>"
                ElseIf i = 2 Then
                    html &= "<div style='position:fixed; width:60px; top:895px; left:541px'>"
                ElseIf i = 3 Then
                    html &= "<div style='position:fixed; width:60px; top:895px; left:821px'>"
                ElseIf i = 4 Then
                    html &= "<div style='position:fixed; width:60px; top:895px; left:1101px'>"
                ElseIf i = 5 Then
                    html &= "<div style='position:fixed; width:60px; top:895px; left:1382px'>"
                End If
                StrColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(HomeTeamTemp).SecondColor))
                ' Jersey numbers use the team's secondary color, right-aligned so they sit against
                ' the name block.
                html &= "<div style='text-align:right; margin-top:-2px'><font style='color:" & StrColor & "; font-family:Industry Test; font-size:45px; letter-spacing: 1px'><b>" & .JerseyNum & "</b></font></div>"
                html &= "</div>"

                ' The 270 px name block starts 64 px right of its number box in every slot, e.g.
                ' 262 + 64 = 326 for slot 1.
                If i = 1 Then
                    html &= "<div style='position:fixed; width:270px; top:895px; left:326px'>"
                ElseIf i = 2 Then
                    html &= "<div style='position:fixed; width:270px; top:895px; left:605px'>"
                ElseIf i = 3 Then
                    html &= "<div style='position:fixed; width:270px; top:895px; left:885px'>"
                ElseIf i = 4 Then
                    html &= "<div style='position:fixed; width:270px; top:895px; left:1165px'>"
                ElseIf i = 5 Then
                    html &= "<div style='position:fixed; width:270px; top:895px; left:1446px'>"
                End If
                StrColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(HomeTeamTemp).PrimeColor))
                ' First and last names are uppercased on two lines in the primary color; the -15
                ' px margin pulls the lines together.
                html &= "<div style='text-align:left; margin-top:4px'><font style='color:" & StrColor & "; font-family:Sessions; font-size:50px; letter-spacing: 1px'><b>" & UCase(.GetFirstName) & "</b></font></div><div style='text-align:left; margin-top:-15px'><font style='color:" & StrColor & "; font-family:Sessions; font-size:50px; letter-spacing: 1px'><b>" & UCase(.GetLastName) & "</b></font></div>"
                ' Stats are looked up in CurrentStatsList by PlayerID and formatted to one
                ' decimal, so a PPG of 12.34 shows as "12.3".
                html &= "<div style='margin-top:-10px'><font style='color:#333333' size='3'>" & Format(CurrentStatsList.Item(.PlayerID).PPG, "0.0") & " PPG / " & Format(CurrentStatsList.Item(.PlayerID).APG, "0.0") & " APG / " & Format(CurrentStatsList.Item(.PlayerID).RPG, "0.0") & " RPG</font></div>"
                html &= "</div>"

            End With
        Next
        ' The whole home row replaces the contents of #homeplayers in one write.
        g_webUI.html("#homeplayers", If(html, ""), False)

        ' The visitor pass mirrors the home pass, with photos at top 266 px and text at top 470
        ' px.
        html = ""
        StrColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(AwayTeamTemp).SecondColor))
        For i = 1 To 5 Step 1
            With PlayerList.Item(TeamList.Item(AwayTeamTemp).GetDepthChart(i))

                If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                    ThSrc = "disk://graphics/players/jerseys/" & TeamList.Item(AwayTeamTemp).GetLogoPath
                Else
                    ThSrc = Nothing
                End If

                If i = 1 Then
                    html &= "<div class='image' style='position:fixed; top:266px; left:266px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf i = 2 Then
                    html &= "<div class='image' style='position:fixed; top:266px; left:549px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf i = 3 Then
                    html &= "<div class='image' style='position:fixed; top:266px; left:830px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf i = 4 Then
                    html &= "<div class='image' style='position:fixed; top:266px; left:1111px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                ElseIf i = 5 Then
                    html &= "<div class='image' style='position:fixed; top:266px; left:1392px; padding-left:0; padding-top:0; max-width:260px; max-height:190px;'>"
                End If

                html &= "<div class='parent'>"
                html &= "<div class='imgPhoto'>"
                html &= "<image src='disk://graphics/players/" & .GetPhoto & "' style='max-width:260px; max-height:190px;'>"
                html &= "</div>"
                html &= "<div class='imgClothes'>"
                html &= "<image src='" & ThSrc & "' style='max-width:260px; max-height:190px;'>"
                html &= "</div>"
                html &= "</div>"
                html &= "</div>"

                If i = 1 Then
                    html &= "<div style='position:fixed; width:60px; top:470px; left:262px'>"
                ElseIf i = 2 Then
                    html &= "<div style='position:fixed; width:60px; top:470px; left:541px'>"
                ElseIf i = 3 Then
                    html &= "<div style='position:fixed; width:60px; top:470px; left:821px'>"
                ElseIf i = 4 Then
                    html &= "<div style='position:fixed; width:60px; top:470px; left:1101px'>"
                ElseIf i = 5 Then
                    html &= "<div style='position:fixed; width:60px; top:470px; left:1382px'>"
                End If
                StrColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(AwayTeamTemp).SecondColor))
                html &= "<div style='text-align:right; margin-top:-2px'><font style='color:" & StrColor & "; font-family:Industry Test; font-size:45px; letter-spacing: 1px'><b>" & .JerseyNum & "</b></font></div>"
                html &= "</div>"

                If i = 1 Then
                    html &= "<div style='position:fixed; width:270px; top:470px; left:326px'>"
                ElseIf i = 2 Then
                    html &= "<div style='position:fixed; width:270px; top:470px; left:605px'>"
                ElseIf i = 3 Then
                    html &= "<div style='position:fixed; width:270px; top:470px; left:885px'>"
                ElseIf i = 4 Then
                    html &= "<div style='position:fixed; width:270px; top:470px; left:1165px'>"
                ElseIf i = 5 Then
                    html &= "<div style='position:fixed; width:270px; top:470px; left:1446px'>"
                End If
                StrColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(AwayTeamTemp).PrimeColor))
                html &= "<div style='text-align:left; margin-top:4px'><font style='color:" & StrColor & "; font-family:Sessions; font-size:50px; letter-spacing: 1px'><b>" & UCase(.GetFirstName) & "</b></font></div><div style='text-align:left; margin-top:-15px'><font style='color:" & StrColor & "; font-family:Sessions; font-size:50px; letter-spacing: 1px'><b>" & UCase(.GetLastName) & "</b></font></div>"
                html &= "<div style='margin-top:-10px'><font style='color:#333333' size='3'>" & Format(CurrentStatsList.Item(.PlayerID).PPG, "0.0") & " PPG / " & Format(CurrentStatsList.Item(.PlayerID).APG, "0.0") & " APG / " & Format(CurrentStatsList.Item(.PlayerID).RPG, "0.0") & " RPG</font></div>"
                html &= "</div>"

            End With
        Next
        ' The visitor row replaces the contents of #visitorplayers.
        g_webUI.html("#visitorplayers", If(html, ""), False)

    End Sub

    '-------------------------------
    'LOAD TIP-OFF PAGE
    '-------------------------------
    Function loadTipOff(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        ' Marks the upcoming game as a non-exhibition game before tip-off.
        ExhibGame = False
        ' The assistant coach is found through assigned coach slot 2, then through GetCoachID into
        ' CoachList. A computer-run assistant makes six scouting rolls for its team instead of
        ' opening the modal.
        If Not CoachList.Item(TeamList.Item(HomeTeamTemp).GetCoachID(TeamList.Item(HomeTeamTemp).GetAssignedCoach(2))).IsHuman Then
            Dim I As Integer
            For I = 1 To 6

                ' Each roll passes when RandomRange(1, 100) is at or below 90% of scouting value
                ' 1, truncated; a scouting value of 70 gives a threshold of 63. Six rolls change
                ' the bonus by 2k − 6 for k passes, an even number from −6 to +6, added to
                ' whatever HomeBonus already holds.
                If RandomRange(1, 100) <= Int(CoachList.Item(TeamList.Item(HomeTeamTemp).GetCoachID(TeamList.Item(HomeTeamTemp).GetAssignedCoach(2))).GetScouting(1) * 0.9) Then
                    HomeBonus = HomeBonus + 1
                Else
                    HomeBonus = HomeBonus - 1
                End If

            Next I
        Else
            ' A human-run home assistant opens the scouting modal instead. Side 0 marks home, and
            ' the team and opponent fields tell the modal whom to scout.
            AsstCoachSide = 0
            AsstCoachTeam = HomeTeamTemp
            AsstCoachOpp = AwayTeamTemp
            g_webUI.showPageModal("asstcoachscout", Nothing, True)
        End If

        If Not CoachList.Item(TeamList.Item(AwayTeamTemp).GetCoachID(TeamList.Item(AwayTeamTemp).GetAssignedCoach(2))).IsHuman Then
            Dim I As Integer
            For I = 1 To 6

                ' Same roll rule for the visitor, accumulated into AwayBonus.
                If RandomRange(1, 100) <= Int(CoachList.Item(TeamList.Item(AwayTeamTemp).GetCoachID(TeamList.Item(AwayTeamTemp).GetAssignedCoach(2))).GetScouting(1) * 0.9) Then
                    AwayBonus = AwayBonus + 1
                Else
                    AwayBonus = AwayBonus - 1
                End If

            Next I
        Else
            ' Side 1 marks the visitor. If both assistants are human, the shared AsstCoach fields
            ' hold the visitor values when this second modal opens.
            AsstCoachSide = 1
            AsstCoachTeam = AwayTeamTemp
            AsstCoachOpp = HomeTeamTemp
            g_webUI.showPageModal("asstcoachscout", Nothing, True)
        End If

        ' The game screen opens from here only when both assistants are computer-run. Play type
        ' "2D" loads the 2D game page, while "GC" and any other value do nothing in this method.
        If Not CoachList.Item(TeamList.Item(HomeTeamTemp).GetCoachID(TeamList.Item(HomeTeamTemp).GetAssignedCoach(2))).IsHuman And Not CoachList.Item(TeamList.Item(AwayTeamTemp).GetCoachID(TeamList.Item(AwayTeamTemp).GetAssignedCoach(2))).IsHuman Then
            Select Case PlayType
                Case "2D"
                    webui.GoToPage("html/gamescreen2d.html", True)
                Case "GC"
            End Select
        End If

        ' Returns no value to the caller; the result of this method is only the page and bonus
        ' changes above.
        Return Nothing

    End Function

End Class
