' Builds the 2D game screen once the page has finished loading, then prepares the global state
' that a new game starts from. Team data comes from TeamList through the AwayTeamTemp and
' HomeTeamTemp keys, and player data from PlayerList through each team's depth chart. The results
' are turned into HTML strings and placed into named page regions with webui.html. The court image
' and the welcome text both follow from TournamentNumberTemp, while attendance decides how many
' crowd seats get a fan. Each starter's opening position is stored in the LocationAway,
' LocationHome and LocationBall globals and is also sent to the page script. The last steps reset
' the per-game flags and counters, create the halftime timer, call InitializeGame and then call
' the page's vbGameInit.
Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Works through the screen in a fixed order: visitor panels, home panels, court choice,
    ''' control bars, clock, announcer text, starters, attendance, crowd and court markup, then the
    ''' game-state reset. Before the page opens it needs AwayTeamTemp, HomeTeamTemp, AwayJerseyTemp,
    ''' HomeJerseyTemp, TournamentTemp, TournamentNumberTemp and GamePlayType to be set. Most of
    ''' what it produces goes either into page elements or into module-level globals that other
    ''' handlers read.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        'The court
        Dim sCourt As String

        'Team specific attributes

        Dim sVisitorColor As String
        Dim sVisitor2ndColor As String
        Dim colVisitorColor As System.Drawing.Color
        Dim sVisitorLogo As String
        Dim sVisitorJersey As String
        Dim sVisitorNumberColor As String
        Dim sVisitorOutline As String
        Dim sHomeColor As String
        Dim sHome2ndColor As String
        Dim colHomeColor As System.Drawing.Color
        Dim sHomeLogo As String

        Dim sHomeJersey As String
        Dim sHomeNumberColor As String
        Dim sHomeOutline As String

        Dim sName As String
        ' iCSS and sName are reused by the crowd loop for each fan's top and left pixel offsets.
        ' sName is a String, so the integer result is stored as text and concatenated straight
        ' into the style.
        Dim iCSS As Integer

        ' Each array has upper bound 5, which gives slots 0 to 5. Only slots 1 to 5 are filled,
        ' one per depth-chart position, so slot 0 keeps its default value.
        Dim CssJerseyNumber(5) As Integer
        Dim CssAwayJerseyNumber(5) As Integer
        Dim CssAwayNumberType(5) As Integer
        Dim CssNumberType(5) As Integer
        Dim CssAwayPlayerName(5) As String
        Dim CssHomePlayerName(5) As String

        Dim gameRows As New List(Of Dictionary(Of String, Object))

        webui.setCenterWindowRegion(" ")
        ' sGamePBP is cleared here and then rebuilt with a plain assignment in every branch of the
        ' announcer block below. No text from an earlier game is kept.
        sGamePBP = ""

        ' The team's color properties are OLE color values. FromOle turns one into a Color, and
        ' ToHtml turns that into a CSS color string. The Color structure is kept as well because
        ' the translucent backgrounds need its separate R, G and B bytes.
        Dim visiting_team As clsTeam = TeamList.Item(AwayTeamTemp)
        sVisitorColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(visiting_team.PrimeColor))
        colVisitorColor = ColorTranslator.FromOle(visiting_team.PrimeColor)
        sVisitor2ndColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(visiting_team.SecondColor))
        ' AwayJerseyTemp chooses the kit. A value of 0 uses the team's home jersey file with its
        ' home number and outline colors, 1 uses the away set and 2 the alternate set. Any other
        ' value leaves all three strings Nothing, and & turns Nothing into empty text in the
        ' player markup built later.
        If AwayJerseyTemp = 0 Then
            sVisitorJersey = "disk://graphics/jerseys/" & visiting_team.GetHomeJerseyPath()
            sVisitorNumberColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(visiting_team.NumberColorHome))
            sVisitorOutline = ColorTranslator.ToHtml(ColorTranslator.FromOle(visiting_team.OutlineColorHome))
        ElseIf AwayJerseyTemp = 1 Then
            sVisitorJersey = "disk://graphics/jerseys/" & visiting_team.GetAwayJerseyPath()
            sVisitorNumberColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(visiting_team.NumberColorAway))
            sVisitorOutline = ColorTranslator.ToHtml(ColorTranslator.FromOle(visiting_team.OutlineColorAway))
        ElseIf AwayJerseyTemp = 2 Then
            sVisitorJersey = "disk://graphics/jerseys/" & visiting_team.GetAlternateJerseyPath()
            sVisitorNumberColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(visiting_team.NumberColorAlternate))
            sVisitorOutline = ColorTranslator.ToHtml(ColorTranslator.FromOle(visiting_team.OutlineColorAlternate))
        End If
        ' sHtml1 is a single scratch buffer. It is reset before each region is built and then
        ' handed to webui.html together with that region's selector.
        Dim sHtml1 As String = ""

        ' The panel fill is the primary color at 50% alpha. For example, a primary of #1E90FF
        ' produces rgba(30, 144, 255, 0.5). The faint logo added next uses position:fixed, so its
        ' offsets are measured from the window, not from this div.
        sHtml1 &= "<div style='background-color: rgba(" & colVisitorColor.R & ", " & colVisitorColor.G & ", " & colVisitorColor.B & ", 0.5); width:380px; height:565px'>"

        'MAIN TEAM LOGO IMAGE BEHIND EVERYTHING
        sHtml1 &= "<img style='position:fixed; left:20px; top:270px; width:380px; height:380px; opacity:0.2' src=disk://graphics/logos/" & visiting_team.GetLogoPath() & ">"

        sHtml1 &= "</div>"
        webui.html("#visitorsidebg", sHtml1 & "", False)

        ' The second translucent panel uses the same color and alpha as the side panel and is
        ' sized 469 by 300 pixels.
        sHtml1 = "<div style='background-color: rgba(" & colVisitorColor.R & ", " & colVisitorColor.G & ", " & colVisitorColor.B & ", 0.5); width:469px; height:300px'>"

        webui.html("#visitorstatsbg", sHtml1 & "", False)

        sHtml1 = ""

        'MAIN TEAM CITY, NICKNAME, AND SCOREBOARD

        If visiting_team.Rank > 0 Then
            ' A positive Rank puts a superscript "#n" in front of the upper-cased abbreviation, so
            ' Rank 7 renders "#7" followed by the abbreviation. A rank of 0 or below shows the
            ' abbreviation alone. The visitor box is right-aligned and ends at 990px, which keeps
            ' the text against the score to its right.
            sHtml1 &= "<label style='font-family:Industry Test; font-size:35px; color:white; position:fixed; left:890px; top:715px; text-align: right; display: inline-block; width:100px;'><sup style='font-size:20px; position: relative; top:-.10px;'>#" & visiting_team.Rank & "</sup>" & UCase(visiting_team.GetTeamAbbrev()) & "</label>"
        Else
            sHtml1 &= "<label style='font-family:Industry Test; font-size:35px; color:white; position:fixed; left:890px; top:715px; text-align: right; display: inline-block; width:100px;'>" & UCase(visiting_team.GetTeamAbbrev()) & "</label>"
        End If

        ' The score starts at 0, possession starts empty, and the timeout and foul line starts
        ' with placeholder text. Each carries an id (awayscore, awayposs, awayline), and the home
        ' side mirrors them with homescore, homeposs and homeline. Those names must stay unique on
        ' the page so lookups by id find the right side.
        sHtml1 &= "<label style='font-family:Industry Test; font-size:50px; font-style:italic; font-weight:bold; color:white; position:fixed; text-align: right; left:1000px; top:710px; width:100px' id='awayscore'>0</label>"
        sHtml1 &= "<label style='color:white; position:fixed; left:1000px; top:753px' id='awayposs'></label>"
        sHtml1 &= "<label style='font-family:Industry Test; font-size:15px; color:white; position:fixed; left:790px; top:753px; text-align: right; display: inline-block; width:200px; margin-top:0px' id='awayline'>TO - 1/3 &nbsp;&nbsp;&nbsp FOULS - 0</label>"
        sHtml1 &= "<label style='font-family:Industry Test; font-size:25px; color:" & sVisitor2ndColor & "; position:fixed; left:423px; top:790px;'>" & UCase(visiting_team.GetSchoolName() & " " & visiting_team.GetMascotName()) & "</label>"
        ' This crops the logo. The box is 60px tall with overflow hidden, and the 300px logo
        ' inside it is shifted up 120px, so only the band from 120px to 180px of the scaled image
        ' shows.
        sHtml1 &= "<div style='overflow:hidden; position: fixed; left:484px; top:715px; height:60px; width:300px'>"
        sHtml1 &= "<img style='position:absolute; left:0px; top:-120px; width:300px; height:300px' src=disk://graphics/logos/" & visiting_team.GetLogoPath() & ">"
        sHtml1 &= "</div>"
        webui.html("#visitorscorearea", sHtml1 & "", False)

        sHtml1 = ""

        'MAIN TEAM STATS

        sHtml1 &= "<label style='font-size:25px; font-family:Score Board; color:rgba(" & colVisitorColor.R & ", " & colVisitorColor.G & ", " & colVisitorColor.B & ", .5); position:fixed; left:902px; top:782px; width: 150px; display: inline-block'>&nbsp;&nbsp;<i class='chart bar icon'></i>" & UCase(visiting_team.GetTeamAbbrev()) & "</label>"
        sHtml1 &= "<div style='position:fixed; left:902px; top:805px; width:150px'>"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labassists1'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='laboffrebs1'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labrebs1'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labblocks1'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labsteals1'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labturnovers1'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labfg1'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labfgpct1'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labft1'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labftpct1'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='lab3p1'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='lab3ppct1'>0</label><br />"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        webui.html("#visitorteamstats", sHtml1 & "", False)

        ' The strip fades from the primary color to black from left to right. The home strip uses
        ' "to left", so the two headers mirror each other.
        sHtml1 = "<div class='column' style='height:40px; width:100%; background-color:" & sVisitorColor & "; background-image: linear-gradient(to right, " & sVisitorColor & " , rgba(0,0,0,1));'>"

        ' The 50px-high box hides overflow, and the 150px logo sits 55px up at 30% opacity. This
        ' leaves the band from 55px to 105px of the logo visible as a watermark.
        sHtml1 &= "<div style='overflow:hidden; position:relative; left:200px; top:-10px; width:150px; height:50px'>"
        sHtml1 &= "<img style='position:absolute; opacity:0.3; left:0px; top:-55px; width:150px; height:150px' src=disk://graphics/logos/" & visiting_team.GetLogoPath() & ">"
        sHtml1 &= "</div>"
        webui.html("#visitorheader", sHtml1 & "", False)

        sHtml1 = "<div class='column' style='height:60px; width:100%; background-color:" & sVisitorColor & "; background-image: linear-gradient(to right, " & sVisitorColor & " , rgba(0,0,0,1));'>"
        sHtml1 &= "</div>"
        webui.html("#visitorscoreheader", sHtml1 & "", False)

        sHtml1 = "<button class='ui mini button' style='width:100%; color:white; background-color: " & sVisitorColor & "'>"
        ' The button label is the school name in upper case. Names of 10 characters or fewer pass
        ' whole, while a 14-character name is cut to its first 10 by Substring(0, 10).
        If visiting_team.GetSchoolName.Length <= 10 Then
            sHtml1 &= UCase(visiting_team.GetSchoolName())
        Else
            sHtml1 &= UCase(visiting_team.GetSchoolName.Substring(0, 10))
        End If
        sHtml1 &= "</button>"
        webui.html("#butvisitorteamcontrol", sHtml1 & "", False)
        sVisitorColor = sVisitorColor
        ' The logo path is kept in a variable because the control box that uses it is built only
        ' after the court has been chosen.
        sVisitorLogo = visiting_team.GetLogoPath()
        'set home team globals

        Dim home_team As clsTeam = TeamList.Item(HomeTeamTemp)
        ' The home side repeats the visitor steps using HomeTeamTemp and HomeJerseyTemp. A jersey
        ' value outside 0 to 2 leaves the home kit strings Nothing in the same way.
        sHomeColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(home_team.PrimeColor))
        colHomeColor = ColorTranslator.FromOle(home_team.PrimeColor)
        sHome2ndColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(home_team.SecondColor))
        If HomeJerseyTemp = 0 Then
            sHomeJersey = "disk://graphics/jerseys/" & home_team.GetHomeJerseyPath()
            sHomeNumberColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(home_team.NumberColorHome))
            sHomeOutline = ColorTranslator.ToHtml(ColorTranslator.FromOle(home_team.OutlineColorHome))
        ElseIf HomeJerseyTemp = 1 Then
            sHomeJersey = "disk://graphics/jerseys/" & home_team.GetAwayJerseyPath()
            sHomeNumberColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(home_team.NumberColorAway))
            sHomeOutline = ColorTranslator.ToHtml(ColorTranslator.FromOle(home_team.OutlineColorAway))
        ElseIf HomeJerseyTemp = 2 Then
            sHomeJersey = "disk://graphics/jerseys/" & home_team.GetAlternateJerseyPath()
            sHomeNumberColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(home_team.NumberColorAlternate))
            sHomeOutline = ColorTranslator.ToHtml(ColorTranslator.FromOle(home_team.OutlineColorAlternate))
        End If
        sHtml1 = ""

        sHtml1 &= "<div style='background-color: rgba(" & colHomeColor.R & ", " & colHomeColor.G & ", " & colHomeColor.B & ", 0.5); width:380px; height:565px'>"

        'MAIN TEAM LOGO IMAGE BEHIND EVERYTHING
        sHtml1 &= "<img style='position:fixed; left:20px; top:270px; width:380px; height:380px; opacity:0.2' src=disk://graphics/logos/" & home_team.GetLogoPath() & ">"

        sHtml1 &= "</div>"
        webui.html("#homesidebg", sHtml1 & "", False)

        sHtml1 = "<div style='background-color: rgba(" & colHomeColor.R & ", " & colHomeColor.G & ", " & colHomeColor.B & ", 0.5); width:469px; height:300px'>"

        webui.html("#homestatsbg", sHtml1 & "", False)

        sHtml1 = ""

        'MAIN TEAM CITY, NICKNAME, AND SCOREBOARD
        If home_team.Rank > 0 Then
            sHtml1 &= "<label style='font-family:Industry Test; font-size:35px; color:white; position:fixed; left:1350px; top:715px; text-align: left; display: inline-block; width:100px;'><sup style='font-size:20px; position: relative; top:-.10px;'>#" & home_team.Rank & "</sup>" & UCase(home_team.GetTeamAbbrev()) & "</label>"
        Else
            sHtml1 &= "<label style='font-family:Industry Test; font-size:35px; color:white; position:fixed; left:1350px; top:715px; text-align: left; display: inline-block; width:100px;''>" & UCase(home_team.GetTeamAbbrev()) & "</label>"
        End If

        ' Unlike the visitor score, the home score has no fixed width or alignment. It grows to
        ' the right from 1240px, while the visitor score is right-aligned against 1100px.
        sHtml1 &= "<label style='font-family:Industry Test; font-size:50px; font-style:italic; font-weight:bold; color:white; position:fixed; left:1240px; top:710px' id='homescore'>0</label>"
        sHtml1 &= "<label style='color:white; position:fixed; left:1320px; top:753px' id='homeposs'></label>"
        sHtml1 &= "<label style='font-family:Industry Test; font-size:15px; color:white; position:fixed; left:1350px; top:753px; text-align: left; display: inline-block; width:200px; margin-top:0px' id='homeline'>TO - 1/3 &nbsp;&nbsp;&nbsp FOULS - 0</label>"
        sHtml1 &= "<label style='font-family:Industry Test; font-size:25px; color:" & sHome2ndColor & "; position:fixed; left:1460px; top:790px;'>" & UCase(home_team.GetSchoolName() & " " & home_team.GetMascotName()) & "</label>"
        sHtml1 &= "<div style='overflow:hidden; position: fixed; left:1555px; top:715px; height:60px; width:300px'>"
        sHtml1 &= "<img style='position:absolute; left:0px; top:-120px; width:300px; height:300px' src=disk://graphics/logos/" & home_team.GetLogoPath() & ">"
        sHtml1 &= "</div>"
        webui.html("#homescorearea", sHtml1 & "", False)

        sHtml1 = ""

        'MAIN TEAM STATS
        sHtml1 &= "<label style='font-size:25px; font-family:Score Board; color:rgba(" & colHomeColor.R & ", " & colHomeColor.G & ", " & colHomeColor.B & ", .5); position:fixed; left:1288px; top:782px; width: 150px; display: inline-block'>&nbsp;&nbsp;<i class='chart bar icon'></i>" & UCase(home_team.GetTeamAbbrev()) & "</label>"
        sHtml1 &= "<div style='position:fixed; left:1288px; top:805px; width:150px'>"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labassists0'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='laboffrebs0'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labrebs0'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labblocks0'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labsteals0'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labturnovers0'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labfg0'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labfgpct0'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labft0'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='labftpct0'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='lab3p0'>0</label><br />"
        sHtml1 &= "<label style='font-family:Score Board; font-size:20px; color:white; text-align: center; width: 150px; display: inline-block' id='lab3ppct0'>0</label><br />"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        webui.html("#hometeamstats", sHtml1 & "", False)

        sHtml1 = "<div class='column' style='height:40px; width:100%; background-color:" & sHomeColor & "; background-image: linear-gradient(to left, " & sHomeColor & " , rgba(0,0,0,1));'>"

        ' The watermark sits at 610px here against 200px for the visitor. Combined with the
        ' reversed gradient, this places the home logo toward the opposite end of its strip.
        sHtml1 &= "<div style='overflow:hidden; position:relative; left:610px; top:-10px; width:150px; height:50px'>"
        sHtml1 &= "<img style='position:absolute; opacity:0.3; left:0px; top:-55px; width:150px; height:150px' src=disk://graphics/logos/" & home_team.GetLogoPath() & ">"
        sHtml1 &= "</div>"
        webui.html("#homeheader", sHtml1 & "", False)

        sHtml1 = "<div class='column' style='height:60px; width:100%; background-color:" & sHomeColor & "; background-image: linear-gradient(to left, " & sHomeColor & " , rgba(0,0,0,1));'>"
        sHtml1 &= "</div>"
        webui.html("#homescoreheader", sHtml1 & "", False)

        sHtml1 = "<button class='ui mini button' style='width:100%; color:white; background-color: " & sHomeColor & "'>"
        If home_team.GetSchoolName.Length <= 10 Then
            sHtml1 &= UCase(home_team.GetSchoolName())
        Else
            sHtml1 &= UCase(home_team.GetSchoolName.Substring(0, 10))
        End If
        sHtml1 &= "</button>"
        webui.html("#buthometeamcontrol", sHtml1 & "", False)

        sHomeColor = sHomeColor
        sHomeLogo = home_team.GetLogoPath()
        'Set Court

        If TournamentTemp = False Then
            If GamePlayType = 100 Then
                sCourt = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
            Else
                If fileExists(League.GetCourtPath() & home_team.GetCourtPath) Then
                    sCourt = "<img src=disk://graphics/courts/" & home_team.GetCourtPath() & ">"
                Else
                    sCourt = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
                End If
            End If
        Else
            ' Tournament court selection depends on TournamentNumberTemp. A value of 0 gives the
            ' default image, and any other value up to 19 gives that tournament's court. Values 90
            ' to 93 each have their own rule, the remaining values below 100 give a conference
            ' court, and 100 or more gives the home court inside the assn folder.
            If TournamentNumberTemp = 0 Then 'regular season game
                sCourt = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
            ElseIf TournamentNumberTemp <= 19 Then
                Dim filename As String
                ' The court file name comes from the tournament logo name: its last three
                ' characters are cut off and "jpg" is added. For example, "/assn/" plus "cup.png"
                ' becomes "/assn/cup.jpg". This relies on the logo having a three-letter
                ' extension, and the default court is used if the derived file is missing.
                filename = "/assn/" & League.GetTournLogo(TournamentNumberTemp)
                filename = filename.Substring(0, filename.Length - 3)
                filename = filename & "jpg"
                If fileExists(League.GetCourtPath() & filename) Then
                    sCourt = "<img src=disk://graphics/courts/" & filename & ">"
                Else
                    sCourt = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
                End If
            ElseIf TournamentNumberTemp = 90 Then
                ' For 90 the court depends only on League.GameDate and never on the home team.
                ' Below 336 it is main.jpg, except that on date 318 main4.jpg is used when it
                ' exists. From 336 on it is main2.jpg.
                If League.GameDate < 336 Then
                    If League.GameDate = 318 Then
                        If fileExists(League.GetCourtPath() & "/assn/main4.jpg") Then
                            sCourt = "<img src=disk://graphics/courts/assn/main4.jpg>"
                        Else
                            sCourt = "<img src=disk://graphics/courts/assn/main.jpg>"
                        End If
                    Else
                        sCourt = "<img src=disk://graphics/courts/assn/main.jpg>"
                    End If
                Else
                    sCourt = "<img src=disk://graphics/courts/assn/main2.jpg>"
                End If

            ElseIf TournamentNumberTemp = 91 Then
                ' Numbers 91, 92 and 93 follow one pattern. Before the cutoff date (332, 331 and
                ' 332 respectively) the home court is used if it exists, and otherwise the event's
                ' own image. From the cutoff on, the event image is used whether or not a home
                ' court exists.
                If League.GameDate < 332 Then
                    If fileExists(League.GetCourtPath() & home_team.GetCourtPath) Then
                        sCourt = "<img src=disk://graphics/courts/" & home_team.GetCourtPath() & ">"
                    Else
                        sCourt = "<img src=disk://graphics/courts/assn/second.jpg>"
                    End If
                Else
                    sCourt = "<img src=disk://graphics/courts/assn/second.jpg>"
                End If

            ElseIf TournamentNumberTemp = 92 Then
                If League.GameDate < 331 Then
                    If fileExists(League.GetCourtPath() & home_team.GetCourtPath) Then
                        sCourt = "<img src=disk://graphics/courts/" & home_team.GetCourtPath() & ">"
                    Else
                        sCourt = "<img src=disk://graphics/courts/assn/third.jpg>"
                    End If
                Else
                    sCourt = "<img src=disk://graphics/courts/assn/third.jpg>"
                End If

            ElseIf TournamentNumberTemp = 93 Then
                If League.GameDate < 332 Then
                    If fileExists(League.GetCourtPath() & home_team.GetCourtPath) Then
                        sCourt = "<img src=disk://graphics/courts/" & home_team.GetCourtPath() & ">"
                    Else
                        sCourt = "<img src=disk://graphics/courts/assn/fourth.jpg>"
                    End If
                Else
                    sCourt = "<img src=disk://graphics/courts/assn/fourth.jpg>"
                End If

            ElseIf TournamentNumberTemp < 100 Then
                Dim filename As String
                ' Conference courts are indexed by TournamentNumberTemp minus 19, so 25 reads
                ' ConferenceList item 6. The file name is derived from the conference logo by the
                ' same extension swap used above, with the same default fallback.
                filename = "/assn/" & ConferenceList.Item(TournamentNumberTemp - 19).GetLogoPath()
                filename = filename.Substring(0, filename.Length - 3)
                filename = filename & "jpg"
                If fileExists(League.GetCourtPath() & filename) Then
                    sCourt = "<img src=disk://graphics/courts/" & filename & ">"
                Else
                    sCourt = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
                End If
            Else
                ' Numbers of 100 and up look for the home court inside the assn subfolder, both in
                ' the existence check and in the tag. The other home-court branches use the courts
                ' root instead.
                If fileExists(League.GetCourtPath() & "/assn/" & home_team.GetCourtPath) Then
                    sCourt = "<img src=disk://graphics/courts/assn/" & home_team.GetCourtPath() & ">"
                Else
                    sCourt = "<img src=disk://graphics/courts/assn/ddscb.jpg>"
                End If
            End If
        End If

        ' The control bar is a colored strip, the team logo and nine icon buttons placed at fixed
        ' lefts from 60px to 356px, roughly 35 to 39px apart. Visitor button ids end in 1, and the
        ' home copies end in 0, so the id alone tells which team a click belongs to.
        sHtml1 = "<div class='ui label' style='width:100%; height:45px; background-color: " & sVisitorColor & "'></div>"

        sHtml1 &= "<img style='position:fixed; left:25px; top:145px; width:35px; height:35px' src=disk://graphics/logos/" & sVisitorLogo & ">"
        'Full timeout button
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:60px; color:white; background-color: " & sVisitorColor & "' data-tooltip='Full Timeout' data-position='top center' data-inverted='' data-variation='mini' id='butfulltimeout1'>"
        sHtml1 &= "<i class='hourglass icon'></i>"
        sHtml1 &= "</button>"

        '30 second timeout
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:97px; color:white; background-color: " & sVisitorColor & "' data-tooltip='30 Sec Timeout' data-position='top center' data-inverted='' data-variation='mini' id='but30timeout1'>"
        sHtml1 &= "<i class='hourglass end icon'></i>"
        sHtml1 &= "</button>"

        'Verbal Work
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:132px; color:white; background-color: " & sVisitorColor & "' data-tooltip='Work Ref' data-position='top center' data-inverted='' data-variation='mini' id='butworkref1'>"
        sHtml1 &= "<i class='comment icon'></i>"
        sHtml1 &= "</button>"

        'Verbal Yell
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:171px; color:white; background-color: " & sVisitorColor & "' data-tooltip='Confront Ref' data-position='top center' data-inverted='' data-variation='mini' id='butyellref1'>"
        sHtml1 &= "<i class='bullhorn icon'></i>"
        sHtml1 &= "</button>"

        'Offensive Tendencies
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:208px; color:white; background-color: " & sVisitorColor & "' data-tooltip='Offense' data-position='top center' data-inverted='' data-variation='mini' id='butoffensepanel1'>"
        sHtml1 &= "<i class='basketball ball icon'></i>"
        sHtml1 &= "</button>"

        'Defensive Tendencies
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:245px; color:white; background-color: " & sVisitorColor & "' data-tooltip='Defense' data-position='top center' data-inverted='' data-variation='mini' id='butdefensepanel1'>"
        sHtml1 &= "<i class='shield alternate icon'></i>"
        sHtml1 &= "</button>"

        'Matchup Specific
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:282px; color:white; background-color: " & sVisitorColor & "' data-tooltip='Matchups' data-position='top center' data-inverted='' data-variation='mini' id='butmatchuppanel1'>"
        sHtml1 &= "<i class='clipboard outline icon'></i>"
        sHtml1 &= "</button>"

        'Subs
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:319px; color:white; background-color: " & sVisitorColor & "' data-tooltip='Make Subs' data-position='top center' data-inverted='' data-variation='mini' id='butsubs1'>"
        sHtml1 &= "<i class='recycle icon'></i>"
        sHtml1 &= "</button>"

        'Timeout Strategy
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:356px; color:white; background-color: " & sVisitorColor & "' data-tooltip='Timeout Strategy' data-position='top center' data-inverted='' data-variation='mini' id='buttostrat1'>"
        sHtml1 &= "<i class='chess knight icon'></i>"
        sHtml1 &= "</button>"
        webui.html("#visitorcontrolbox", sHtml1 & "", False)

        ' The home control box is identical to the visitor's apart from its color, its logo and
        ' the 0 suffix on every button id.
        sHtml1 = "<div class='ui label' style='width:100%; height:45px; background-color: " & sHomeColor & "'></div>"

        sHtml1 &= "<img style='position:fixed; left:25px; top:145px; width:35px; height:35px' src=disk://graphics/logos/" & sHomeLogo & ">"

        'Full timeout button
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:60px; color:white; background-color: " & sHomeColor & "' data-tooltip='Full Timeout' data-position='top center' data-inverted='' data-variation='mini' id='butfulltimeout0'>"
        sHtml1 &= "<i class='hourglass icon'></i>"
        sHtml1 &= "</button>"

        '30 second timeout
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:97px; color:white; background-color: " & sHomeColor & "' data-tooltip='30 Sec Timeout' data-position='top center' data-inverted='' data-variation='mini' id='but30timeout0'>"
        sHtml1 &= "<i class='hourglass end icon'></i>"
        sHtml1 &= "</button>"

        'Verbal Work
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:132px; color:white; background-color: " & sHomeColor & "' data-tooltip='Work Ref' data-position='top center' data-inverted='' data-variation='mini' id='butworkref0'>"
        sHtml1 &= "<i class='comment icon'></i>"
        sHtml1 &= "</button>"

        'Verbal Yell
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:171px; color:white; background-color: " & sHomeColor & "' data-tooltip='Confront Ref' data-position='top center' data-inverted='' data-variation='mini' id='butyellref0'>"
        sHtml1 &= "<i class='bullhorn icon'></i>"
        sHtml1 &= "</button>"

        'Offensive Tendencies
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:208px; color:white; background-color: " & sHomeColor & "' data-tooltip='Offense' data-position='top center' data-inverted='' data-variation='mini' id='butoffensepanel0'>"
        sHtml1 &= "<i class='basketball ball icon'></i>"
        sHtml1 &= "</button>"

        'Defensive Tendencies
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:245px; color:white; background-color: " & sHomeColor & "' data-tooltip='Defense' data-position='top center' data-inverted='' data-variation='mini' id='butdefensepanel0'>"
        sHtml1 &= "<i class='shield alternate icon'></i>"
        sHtml1 &= "</button>"

        'Matchup Specific
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:282px; color:white; background-color: " & sHomeColor & "' data-tooltip='Matchups' data-position='top center' data-inverted='' data-variation='mini' id='butmatchuppanel0'>"
        sHtml1 &= "<i class='clipboard outline icon'></i>"
        sHtml1 &= "</button>"

        'Subs
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:319px; color:white; background-color: " & sHomeColor & "' data-tooltip='Make Subs' data-position='top center' data-inverted='' data-variation='mini' id='butsubs0'>"
        sHtml1 &= "<i class='recycle icon'></i>"
        sHtml1 &= "</button>"

        'Timeout Strategy
        sHtml1 &= "<button class='ui medium icon button' style='position:fixed; top:144px; left:356px; color:white; background-color: " & sHomeColor & "' data-tooltip='Timeout Strategy' data-position='top center' data-inverted='' data-variation='mini' id='buttostrat0'>"
        sHtml1 &= "<i class='chess knight icon'></i>"
        sHtml1 &= "</button>"

        webui.html("#homecontrolbox", sHtml1 & "", False)

        sHtml1 = ""
        'Game Clock
        sHtml1 &= "<label style='font-family:Oswald; font-size:30px; color:white; position:fixed; left:1113px; top:715px; margin-top:-5px; text-align: center; width: 80px; height: 40px; display: inline-block' id='gameclock'>20:00</label>"
        sHtml1 &= "<label style='font-family:Oswald; font-size:20px; color:#FFCC33; position:fixed; left:1185px; top:715px; margin-top:3px; text-align: center; width: 40px; height: 40px display: inline-block' id='shotclock'>30</label>"
        sHtml1 &= "<label style='font-family:Oswald; font-size:20px; color:white; position:fixed; left:1095px; top:740px; margin-top:5px; text-align: center; width: 150px; height: 20px display: inline-block' id='quarter'>1ST HALF</label>"

        webui.html("#timearea", sHtml1 & "", False)

        'Announcer

        If GamePlayType = 0 Or GamePlayType = 100 Then
            ' GamePlayType 0 or 100 skips the welcome and gets only the tip-off line. Every other
            ' play type gets a welcome, then both school names, then the tip-off line, with each
            ' part separated by <br>.
            sGamePBP = "It's time for the opening tip"
        Else
            If TournamentTemp = True Then
                ' The welcome follows the same TournamentNumberTemp bands as the court, except
                ' that 0 falls into the first band here and is passed to GetTournName. Numbers of
                ' 100 and up, like non-tournament games, welcome fans to the home team's arena.
                If TournamentNumberTemp <= 19 Then
                    sGamePBP = "Welcome to the " & League.GetTournName(TournamentNumberTemp) & " Tournament"
                ElseIf TournamentNumberTemp = 90 Then
                    sGamePBP = "Welcome to the " & League.GetMainTourn() & " Tournament"
                ElseIf TournamentNumberTemp = 91 Then
                    sGamePBP = "Welcome to the " & League.GetSecondTourn() & " Tournament"
                ElseIf TournamentNumberTemp = 92 Then
                    sGamePBP = "Welcome to the " & League.GetThirdTourn() & " Tournament"
                ElseIf TournamentNumberTemp = 93 Then
                    sGamePBP = "Welcome To the " & League.GetFourthTourn() & " Tournament"
                ElseIf TournamentNumberTemp < 100 Then
                    ' The conference name uses the same minus-19 index as the conference court, so
                    ' the welcome and the floor refer to the same ConferenceList entry.
                    sGamePBP = "Welcome To the " & ConferenceList.Item(TournamentNumberTemp - 19).GetConfName() & " Tournament"
                Else
                    sGamePBP = "Welcome To " & TeamList.Item(HomeTeamTemp).GetArena()
                End If
            Else
                sGamePBP = "Welcome To " & TeamList.Item(HomeTeamTemp).GetArena()
            End If
            sGamePBP &= "<br>Tonights game features <br>" & TeamList.Item(AwayTeamTemp).GetSchoolName() & "<br> against <br>" & TeamList.Item(HomeTeamTemp).GetSchoolName()
            sGamePBP &= "<br>It's time for the opening tip"
        End If

        ' FastForward is read here, before it is reset to False near the end of this method. A
        ' value left on from the previous game therefore suppresses both the opening text and the
        ' scroll call. Moving the reset above this check would change what the first screen shows.
        If FastForward = False Then
            webui.html("#pbptxt", sGamePBP & "", False)
            webui.executeJavaScript("vbUpdateScroll()")
        End If

        For i As Integer = 1 To 5
            ' Depth-chart slots 1 to 5 give each side's starting five. The value from
            ' GetDepthChart(i) is used as the PlayerList key, and the jersey number, model number
            ' and last name are copied into the parallel arrays under the same slot. The model
            ' number later selects the figure image through GetModelSource.
            CssAwayJerseyNumber(i) = PlayerList.Item(TeamList.Item(AwayTeamTemp).GetDepthChart(i)).JerseyNum
            CssJerseyNumber(i) = PlayerList.Item(TeamList.Item(HomeTeamTemp).GetDepthChart(i)).JerseyNum

            CssAwayNumberType(i) = PlayerList.Item(TeamList.Item(AwayTeamTemp).GetDepthChart(i)).ModelNumber
            CssNumberType(i) = PlayerList.Item(TeamList.Item(HomeTeamTemp).GetDepthChart(i)).ModelNumber

            CssAwayPlayerName(i) = PlayerList.Item(TeamList.Item(AwayTeamTemp).GetDepthChart(i)).GetLastName()
            CssHomePlayerName(i) = PlayerList.Item(TeamList.Item(HomeTeamTemp).GetDepthChart(i)).GetLastName()

            'Names with spaces in them (first, last)
            CssAwayPlayerName(i) = CssAwayPlayerName(i).Replace(" ", "_")
            ' Replace changes every space, not only the first, so a name like "A B C" becomes
            ' "A_B_C" in the name label.
            CssHomePlayerName(i) = CssHomePlayerName(i).Replace(" ", "_")
        Next

        If GamePlayType = 0 Or GamePlayType = 100 Then
            ' GamePlayType 0 or 100 fixes attendance at 100 and skips both the random shift and
            ' the clamp that the other play types go through.
            iGameAttend = 100
        Else
            'Attendance based partially on homecourt but also on rank and prestige
            If TournamentTemp = True Then
                ' Tournament attendance comes from a fixed band for each number. Up to 14 and for
                ' 91 the band is 80 to 100, 90 is exactly 100, 92 is 70 to 90, and 93 is 60 to 80.
                ' All other numbers below 100, 15 to 19 included, use 70 to 100, and 100 and up
                ' use 60 to 80.
                If TournamentNumberTemp <= 14 Then
                    iGameAttend = RandomRange(80, 100)
                ElseIf TournamentNumberTemp = 90 Then
                    iGameAttend = 100
                ElseIf TournamentNumberTemp = 91 Then
                    iGameAttend = RandomRange(80, 100)
                ElseIf TournamentNumberTemp = 92 Then
                    iGameAttend = RandomRange(70, 90)
                ElseIf TournamentNumberTemp = 93 Then
                    iGameAttend = RandomRange(60, 80)
                ElseIf TournamentNumberTemp < 100 Then
                    iGameAttend = RandomRange(70, 100)
                Else
                    iGameAttend = RandomRange(60, 80)
                End If
            Else
                ' A regular-season crowd adds each team's historical and current prestige,
                ' truncates the sum with Int, and scales it by 0.7 for the home team and 0.4 for
                ' the visitor. With sums of 100 and 80 this gives 70 + 32 = 102 before the random
                ' shift.
                iGameAttend = Int(TeamList.Item(HomeTeamTemp).HistoricalPrestige + TeamList.Item(HomeTeamTemp).CurrentPrestige) * 0.7
                iGameAttend = iGameAttend + (Int(TeamList.Item(AwayTeamTemp).HistoricalPrestige + TeamList.Item(AwayTeamTemp).CurrentPrestige) * 0.4)
            End If
            ' RandomRange(0, 10) - 5 moves every non-fixed result by about five in either
            ' direction, including the tournament bands. The clamp then keeps attendance between
            ' 35 and 100, so a computed 28 becomes 35 and 107 becomes 100.
            iGameAttend = iGameAttend + RandomRange(0, 10) - 5

            If iGameAttend > 100 Then
                iGameAttend = 100
            ElseIf iGameAttend < 35 Then
                iGameAttend = 35
            End If
        End If


        'Crowd
        sHtml1 = sCourt
        ' The court image goes first in the markup, so every absolutely placed crowd, player and
        ' ball element is layered over it. There are six rows of seats, 15px apart and starting at
        ' top -2px, so row 3 sits at 28px. Each row has five blocks of 15px seats with 12, 20, 20,
        ' 20 and 12 seats, giving 84 rolls per row and 504 in all. A seat gets a fan only when its
        ' roll is at most iGameAttend.
        For I As Integer = 1 To 6
            For x As Integer = 1 To 12
                If RandomRange(1, 100) <= iGameAttend Then
                    iCSS = (I - 1) * 15 - 2
                    ' This is the left offset for seat x of the first block. Seat 4 lands at (4 -
                    ' 1) * 15 + 31 = 76px, and seat 12 lands at 196px.
                    sName = (x - 1) * 15 + 31
                    ' Each fan uses one of the numbered crowd images, chosen at random. Every fan
                    ' shares the id imgfan, so a lookup by id finds only the first one, while the
                    ' class fan marks them all.
                    Dim imgrand As Integer = RandomRange(1, 120)
                    sHtml1 &= "<div class='fan' style='position:absolute; top:" & iCSS & "px; left:" & sName & "px; padding-left:0; padding-top:0; max-width:15px; max-height:18px;' id='imgfan'>"
                    sHtml1 &= "<img src=app://html/images/gamescreen2d/crowd/" & imgrand & ".png>"
                    sHtml1 &= "</div>"
                End If
            Next
            For x As Integer = 1 To 20
                If RandomRange(1, 100) <= iGameAttend Then
                    iCSS = (I - 1) * 15 - 2
                    ' The three middle blocks hold 20 seats each. This one spans 256px to 541px,
                    ' the next spans 600px to 885px, and the one after spans 944px to 1229px.
                    sName = (x - 1) * 15 + 256
                    Dim imgrand As Integer = RandomRange(1, 120)
                    sHtml1 &= "<div class='fan' style='position:absolute; top:" & iCSS & "px; left:" & sName & "px; padding-left:0; padding-top:0; max-width:15px; max-height:18px;' id='imgfan'>"
                    sHtml1 &= "<img src=app://html/images/gamescreen2d/crowd/" & imgrand & ".png>"
                    sHtml1 &= "</div>"
                End If
            Next
            For x As Integer = 1 To 20
                If RandomRange(1, 100) <= iGameAttend Then
                    iCSS = (I - 1) * 15 - 2
                    sName = (x - 1) * 15 + 600
                    Dim imgrand As Integer = RandomRange(1, 120)
                    sHtml1 &= "<div class='fan' style='position:absolute; top:" & iCSS & "px; left:" & sName & "px; padding-left:0; padding-top:0; max-width:15px; max-height:18px;' id='imgfan'>"
                    sHtml1 &= "<img src=app://html/images/gamescreen2d/crowd/" & imgrand & ".png>"
                    sHtml1 &= "</div>"
                End If
            Next
            For x As Integer = 1 To 20
                If RandomRange(1, 100) <= iGameAttend Then
                    iCSS = (I - 1) * 15 - 2
                    sName = (x - 1) * 15 + 944
                    Dim imgrand As Integer = RandomRange(1, 120)
                    sHtml1 &= "<div class='fan' style='position:absolute; top:" & iCSS & "px; left:" & sName & "px; padding-left:0; padding-top:0; max-width:15px; max-height:18px;' id='imgfan'>"
                    sHtml1 &= "<img src=app://html/images/gamescreen2d/crowd/" & imgrand & ".png>"
                    sHtml1 &= "</div>"
                End If
            Next
            For x As Integer = 1 To 12
                If RandomRange(1, 100) <= iGameAttend Then
                    iCSS = (I - 1) * 15 - 2
                    ' The last block mirrors the first with 12 seats, spanning 1288px to 1453px.
                    sName = (x - 1) * 15 + 1288
                    Dim imgrand As Integer = RandomRange(1, 120)
                    sHtml1 &= "<div class='fan' style='position:absolute; top:" & iCSS & "px; left:" & sName & "px; padding-left:0; padding-top:0; max-width:15px; max-height:18px;' id='imgfan'>"
                    sHtml1 &= "<img src=app://html/images/gamescreen2d/crowd/" & imgrand & ".png>"
                    sHtml1 &= "</div>"
                End If
            Next
        Next


        'Basketball location
        sHtml1 &= "<div style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:47px; max-height:32px' id='imgballlocation'>"
        sHtml1 &= "<image src='app://html/images/gamescreen2d/balllocation.png'>"
        sHtml1 &= "</div>"

        '5-pf
        sModelSource = GetModelSource(CssAwayNumberType(5))
        ' Each starter is a hidden container at 0,0 that holds four parts: the model figure from
        ' GetModelSource, the team jersey layered with it, the number with the outline color as
        ' stroke and the number color as fill, and the name label. sModelSource is overwritten for
        ' every player, so it must be set just before that player's markup. The ids use the
        ' depth-chart slot, so imgAway5 belongs to the player from GetDepthChart(5).
        sHtml1 &= "<div class='jerseypic' style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:50px; max-height:50px; display:none' id='imgAway5'>"
        sHtml1 &= "<div class='gamemodelparent'>"
        sHtml1 &= "<div class='gamemodelPhoto' id='imgAwayModel5'>"
        sHtml1 &= "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='gamemodelJersey'>"
        sHtml1 &= "<image src='" & sVisitorJersey & "' style='max-width:30px; max-height:69px'>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='centerednumber'>"
        sHtml1 &= "<label style='font-family:League Spartan; font-size:8px; -webkit-text-stroke:0.5px " & sVisitorOutline & "; color:" & sVisitorNumberColor & "' id='labAwayNumber5'>" & CssAwayJerseyNumber(5) & "</label>"


        sHtml1 &= "</div>"
        sHtml1 &= "<div style='margin-top:-10px'>"
        sHtml1 &= "<label style='font-family:Roboto; font-size:7px; color:" & "white" & "; background-color:rgba(33,33,33,0.7); width:28px; display:inline-block; overflow:hidden' id='labAwayName5'>" & CssAwayPlayerName(5) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        ' The start position is stored by slot in LocationAway_L and LocationAway_T. The same
        ' numbers are repeated by hand in the vbgsapInitial call below, so changing one place
        ' without the other puts the stored and displayed positions out of step.
        LocationAway_L(5) = 708 : LocationAway_T(5) = 267
        '4-c
        sModelSource = GetModelSource(CssAwayNumberType(4))
        sHtml1 &= "<div class='jerseypic' style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:50px; max-height:50px; display:none' id='imgAway4'>"
        sHtml1 &= "<div class='gamemodelparent'>"
        sHtml1 &= "<div class='gamemodelPhoto' id='imgAwayModel4'>"
        sHtml1 &= "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='gamemodelJersey'>"
        sHtml1 &= "<image src='" & sVisitorJersey & "' style='max-width:30px; max-height:69px;'>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='centerednumber'>"
        sHtml1 &= "<label style='font-family:League Spartan; font-size:8px; -webkit-text-stroke:0.5px " & sVisitorOutline & "; color:" & sVisitorNumberColor & "' id='labAwayNumber4'>" & CssAwayJerseyNumber(4) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div style='margin-top:-10px'>"

        sHtml1 &= "<label style='font-family:Roboto; font-size:7px; color:" & "white" & "; background-color:rgba(33,33,33,0.7); width:28px; display:inline-block; overflow:hidden' id='labAwayName4'>" & CssAwayPlayerName(4) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        LocationAway_L(4) = 665 : LocationAway_T(4) = 350
        '3-sf
        sModelSource = GetModelSource(CssAwayNumberType(3))
        sHtml1 &= "<div class='jerseypic' style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:50px; max-height:50px; display:none' id='imgAway3'>"
        sHtml1 &= "<div class='gamemodelparent'>"
        sHtml1 &= "<div class='gamemodelPhoto' id='imgAwayModel3'>"
        sHtml1 &= "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='gamemodelJersey'>"
        sHtml1 &= "<image src='" & sVisitorJersey & "' style='max-width:30px; max-height:69px;'>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='centerednumber'>"
        sHtml1 &= "<label style='font-family:League Spartan; font-size:8px; -webkit-text-stroke:0.5px " & sVisitorOutline & "; color:" & sVisitorNumberColor & "' id='labAwayNumber3'>" & CssAwayJerseyNumber(3) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div style='margin-top:-10px'>"
        sHtml1 &= "<label style='font-family:Roboto; font-size:7px; color:" & "white" & "; background-color:rgba(33,33,33,0.7); width:28px; display:inline-block; overflow:hidden' id='labAwayName3'>" & CssAwayPlayerName(3) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        LocationAway_L(3) = 645 : LocationAway_T(3) = 206
        '2-sg
        sModelSource = GetModelSource(CssAwayNumberType(2))
        sHtml1 &= "<div class='jerseypic' style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:50px; max-height:50px; display:none' id='imgAway2'>"
        sHtml1 &= "<div class='gamemodelparent'>"
        sHtml1 &= "<div class='gamemodelPhoto' id='imgAwayModel2'>"
        sHtml1 &= "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='gamemodelJersey'>"
        sHtml1 &= "<image src='" & sVisitorJersey & "' style='max-width:30px; max-height:69px;'>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='centerednumber'>"
        sHtml1 &= "<label style='font-family:League Spartan; font-size:8px; -webkit-text-stroke:0.5px " & sVisitorOutline & "; color:" & sVisitorNumberColor & "' id='labAwayNumber2'>" & CssAwayJerseyNumber(2) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div style='margin-top:-10px'>"
        sHtml1 &= "<label style='font-family:Roboto; font-size:7px; color:" & "white" & "; background-color:rgba(33,33,33,0.7); width:28px; display:inline-block; overflow:hidden' id='labAwayName2'>" & CssAwayPlayerName(2) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        LocationAway_L(2) = 526 : LocationAway_T(2) = 248
        '1-pg
        sModelSource = GetModelSource(CssAwayNumberType(1))
        sHtml1 &= "<div class='jerseypic' style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:50px; max-height:50px; display:none' id='imgAway1'>"
        sHtml1 &= "<div class='gamemodelparent'>"
        sHtml1 &= "<div class='gamemodelPhoto' id='imgAwayModel1'>"
        sHtml1 &= "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='gamemodelJersey'>"
        sHtml1 &= "<image src='" & sVisitorJersey & "' style='max-width:30px; max-height:69px;'>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='centerednumber'>"
        sHtml1 &= "<label style='font-family:League Spartan; font-size:8px; -webkit-text-stroke:0.5px " & sVisitorOutline & "; color:" & sVisitorNumberColor & "' id='labAwayNumber1'>" & CssAwayJerseyNumber(1) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div style='margin-top:-10px'>"
        sHtml1 &= "<label style='font-family:Roboto; font-size:7px; color:" & "white" & "; background-color:rgba(33,33,33,0.7); width:28px; display:inline-block; overflow:hidden' id='labAwayName1'>" & CssAwayPlayerName(1) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        ' Away slot 1 at (473, 323) is the first pair in the vbgsapInitial call. That call lists
        ' away slots 1 to 5 first, then home slots 1 to 5.
        LocationAway_L(1) = 473 : LocationAway_T(1) = 323

        '5-pf
        sModelSource = GetModelSource(CssNumberType(5))

        ' The home starters repeat the away markup with Home ids, sHomeJersey and the home number
        ' and outline colors. Because of that, a bad HomeJerseyTemp empties only this side's kit.
        sHtml1 &= "<div class='jerseypic' style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:50px; max-height:50px; display:none' id='imgHome5'>"
        sHtml1 &= "<div class='gamemodelparent'>"
        sHtml1 &= "<div class='gamemodelPhoto' id='imgHomeModel5'>"
        sHtml1 &= "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='gamemodelJersey'>"
        sHtml1 &= "<image src='" & sHomeJersey & "' style='max-width:30px; max-height:69px;'>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='centerednumber'>"
        sHtml1 &= "<label style='font-family:League Spartan; font-size:8px; -webkit-text-stroke:0.5px " & sHomeOutline & "; color:" & sHomeNumberColor & "' id='labHomeNumber5'>" & CssJerseyNumber(5) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div style='margin-top:-10px'>"
        sHtml1 &= "<label style='font-family:Roboto; font-size:7px; color:" & "white" & "; background-color:rgba(33,33,33,0.7); width:28px; display:inline-block; overflow:hidden' id='labHomeName5'>" & CssHomePlayerName(5) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        ' Home slot 5 starts at (760, 267), 52px to the right of away slot 5 at (708, 267) on the
        ' same line.
        LocationHome_L(5) = 760 : LocationHome_T(5) = 267

        '4-c
        sModelSource = GetModelSource(CssNumberType(4))

        sHtml1 &= "<div class='jerseypic' style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:50px; max-height:50px; display:none' id='imgHome4'>"
        sHtml1 &= "<div class='gamemodelparent'>"
        sHtml1 &= "<div class='gamemodelPhoto' id='imgHomeModel4'>"
        sHtml1 &= "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='gamemodelJersey'>"
        sHtml1 &= "<image src='" & sHomeJersey & "' style='max-width:30px; max-height:69px;'>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='centerednumber'>"
        sHtml1 &= "<label style='font-family:League Spartan; font-size:8px; -webkit-text-stroke:0.5px " & sHomeOutline & "; color:" & sHomeNumberColor & "' id='labHomeNumber4'>" & CssJerseyNumber(4) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div style='margin-top:-10px'>"
        sHtml1 &= "<label style='font-family:Roboto; font-size:7px; color:" & "white" & "; background-color:rgba(33,33,33,0.7); width:28px; display:inline-block; overflow:hidden' id='labHomeName4'>" & CssHomePlayerName(4) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        LocationHome_L(4) = 783 : LocationHome_T(4) = 350

        '3-sf
        sModelSource = GetModelSource(CssNumberType(3))

        sHtml1 &= "<div class='jerseypic' style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:50px; max-height:50px; display:none' id='imgHome3'>"
        sHtml1 &= "<div class='gamemodelparent'>"
        sHtml1 &= "<div class='gamemodelPhoto' id='imgHomeModel3'>"
        sHtml1 &= "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='gamemodelJersey'>"
        sHtml1 &= "<image src='" & sHomeJersey & "' style='max-width:30px; max-height:69px;'>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='centerednumber'>"
        sHtml1 &= "<label style='font-family:League Spartan; font-size:8px; -webkit-text-stroke:0.5px " & sHomeOutline & "; color:" & sHomeNumberColor & "' id='labHomeNumber3'>" & CssJerseyNumber(3) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div style='margin-top:-10px'>"
        sHtml1 &= "<label style='font-family:Roboto; font-size:7px; color:" & "white" & "; background-color:rgba(33,33,33,0.7); width:28px; display:inline-block; overflow:hidden' id='labHomeName3'>" & CssHomePlayerName(3) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        LocationHome_L(3) = 786 : LocationHome_T(3) = 206

        '2-sg
        sModelSource = GetModelSource(CssNumberType(2))

        sHtml1 &= "<div class='jerseypic' style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:50px; max-height:50px; display:none' id='imgHome2'>"
        sHtml1 &= "<div class='gamemodelparent'>"
        sHtml1 &= "<div class='gamemodelPhoto' id='imgHomeModel2'>"
        sHtml1 &= "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='gamemodelJersey'>"
        sHtml1 &= "<image src='" & sHomeJersey & "' style='max-width:30px; max-height:69px;'>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='centerednumber'>"
        sHtml1 &= "<label style='font-family:League Spartan; font-size:8px; -webkit-text-stroke:0.5px " & sHomeOutline & "; color:" & sHomeNumberColor & "' id='labHomeNumber2'>" & CssJerseyNumber(2) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div style='margin-top:-10px'>"
        sHtml1 &= "<label style='font-family:Roboto; font-size:7px; color:" & "white" & "; background-color:rgba(33,33,33,0.7); width:28px; display:inline-block; overflow:hidden' id='labHomeName2'>" & CssHomePlayerName(2) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        LocationHome_L(2) = 918 : LocationHome_T(2) = 248

        '1-pg
        sModelSource = GetModelSource(CssNumberType(1))

        sHtml1 &= "<div class='jerseypic' style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:50px; max-height:50px; display:none' id='imgHome1'>"
        sHtml1 &= "<div class='gamemodelparent'>"
        sHtml1 &= "<div class='gamemodelPhoto' id='imgHomeModel1'>"
        sHtml1 &= "<image src='" & sModelSource & "' style='max-width:30px; max-height:69px';>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='gamemodelJersey'>"
        sHtml1 &= "<image src='" & sHomeJersey & "' style='max-width:30px; max-height:69px;'>"
        sHtml1 &= "</div>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div class='centerednumber'>"
        sHtml1 &= "<label style='font-family:League Spartan; font-size:8px; -webkit-text-stroke:0.5px " & sHomeOutline & "; color:" & sHomeNumberColor & "' id='labHomeNumber1'>" & CssJerseyNumber(1) & "</label>"
        sHtml1 &= "</div>"
        sHtml1 &= "<div style='margin-top:-10px'>"
        sHtml1 &= "<label style='font-family:Roboto; font-size:7px; color:" & "white" & "; background-color:rgba(33,33,33,0.7); width:28px; display:inline-block; overflow:hidden' id='labHomeName1'>" & CssHomePlayerName(1) & "</label>"
        sHtml1 &= "</div>"


        sHtml1 &= "</div>"
        ' Home slot 1 at (984, 323) shares its top value with away slot 1 at (473, 323), so the
        ' two begin level with each other.
        LocationHome_L(1) = 984 : LocationHome_T(1) = 323

        sHtml1 &= "<div class='ballpic' style='position:absolute; top:0px; left:0px; padding-left:0; padding-top:0; max-width:18px; max-height:18px; display:none' id='imgball'>"
        sHtml1 &= "<image src='app://html/images/gamescreen/ball.png'>"
        sHtml1 &= "</div>"
        ' The ball starts hidden with stored position (740, 273). These are the 21st and 22nd
        ' values passed to vbgsapInitial, and they must change together with them.
        LocationBall_L = 740 : LocationBall_T = 273

        sHtml1 &= "<div style ='position:fixed; top:168px; left:849px; width:638px; height:33px; padding-left:0; padding-top:0' id='tableboard'>"
        sHtml1 &= "<image src=''>"
        sHtml1 &= "</div>"

        sHtml1 &= "<div class='refpic' style='position:absolute; top:60px; left:679px; padding-left:0; padding-top:0; max-width:90px; max-height:90px;' id='imgref'>"
        sHtml1 &= "<image src=''>"
        sHtml1 &= "</div>"

        ' All the court content goes into #court in this one call. None of the crowd, player or
        ' ball elements is on the page before this line, and the script calls that follow run
        ' after it.
        webui.html("#court", sHtml1 & "", False)

        ' The starting coordinates go to the page as text in a fixed order: away slots 1 to 5,
        ' home slots 1 to 5, the ball pair and one further pair, each given as left then top. The
        ' values are typed in here and are not read from the Location globals. The call goes
        ' through the global g_webUI rather than the webui parameter.
        g_webUI.executeJavaScript("vbgsapInitial('473', '323', '526', '248', '645', '206', '665', '350', '708', '267', '984', '323', '918', '248', '786', '206', '783', '350', '760', '267', '740', '273', '725', '298')")

        'Part 1.5: Create Half time timer object

        HalftimeTimer = New Timers.Timer
        ' A new timer is created on every load. With AutoReset set to True it fires every 1000 ms
        ' once started, but a System.Timers.Timer stays disabled until Start is called or Enabled
        ' is set, and neither happens here. intCount is reset alongside it.
        AddHandler HalftimeTimer.Elapsed, AddressOf onHalftimeTimerEvent
        HalftimeTimer.AutoReset = True
        HalftimeTimer.Interval = 1000 'cinematic mode
        intCount = 0

        'Part 2: Fresh setup stuff
        GameSimSpeed = 8
        ' These per-game settings go back to their starting values only after the screen is drawn.
        ' sGameOver is a String holding "No", not a Boolean, so any test of it has to compare the
        ' text.
        FastForward = False
        sGameOver = "No"
        AutoSub = False
        PauseAtStops = True
        ShowHalf = True
        GameSounds = True
        GCcount = 0
        ' GCcount returns to 0, and slots 1 to 20 of the four parallel GC arrays are cleared
        ' together. This keeps each index's time, team, play and score consistent as one entry.
        For i As Integer = 1 To 20
            GCtime(i) = "" : GCteam(i) = "" : GCplay(i) = "" : GCscore(i) = ""
        Next i

        ' InitializeGame runs only after the markup, the start positions and the reset globals are
        ' all in place. The page's vbGameInit is called last.
        InitializeGame()

        g_webUI.executeJavaScript("vbGameInit()")

    End Sub

End Class
