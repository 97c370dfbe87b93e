' Writes one team's stats web page as an HTML file in the current save's folder. It fills in
' default path and logo values, opens file number 4, and writes the page head and any custom
' snippet. It then writes a banner in the team's color with record and per-game averages, a row of
' links to the team's other pages, and the player tables produced by OutputPlayerStats. A static
' stats key and a footer follow. OutputPlayerStats writes to the same open file number, so it must
' run between FileOpen and FileClose.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.IO
Imports System.Drawing
Imports ElectricUI

Partial Module modHTMLReports

#Region "Team Pages"
    ''' <summary>
    ''' iTeam indexes TeamList. That team's TeamID then indexes TeamStatsList and is passed to
    ''' GetStreak. The parameters are ByRef, so a caller that passes an empty variable gets the
    ''' default value written back into it.
    ''' </summary>
    Public Sub CreateTeamStatsReport(ByRef iTeam As Integer,
                                        Optional ByRef sPath As String = "",
                                         Optional ByRef sImage As String = "",
                                          Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")

        ' One buffer is used twice: first for the whole banner, then for the navigation row. Each
        ' is printed as a single line.
        Dim rExport As String

        ' Holds the record text first, then is reused for each navigation link's file name.
        Dim moneyString As String
        Dim streakString As String
        ' Set inside the With block and used later for the navigation link colors, so that
        ' assignment must stay ahead of the navigation row.
        Dim moneyColor As String
        Dim RGB As Color
        Dim rankPrefix As String
        Dim netRank As String
        Dim ppg As Double
        Dim oppg As Double
        Dim apg As Double
        Dim rpg As Double

        If sLogo = "" Then
            sLogo = League.GetLogoPath()
        End If

        ' The path is joined straight between the save name and the file name, so it needs a
        ' backslash at both ends. For example, save "S" gives
        ' ...\app\disk\saves\S\HTML\ABC_Stats.html.
        If sPath = "" Then
            sPath = "\HTML\"
        End If

        If sImage = "" Then
            sImage = "../../../HTML/images/"
        End If

        'open report file
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath) Then
            ' The existence check comes first because MkDir raises an error when the folder
            ' already exists.
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath)
        End If
        FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath & TeamList(iTeam).GetTeamAbbrev() & "_Stats.html", OpenMode.Output)

        PrintLine(4, "<html>")
        PrintLine(4, "<head>")
        ' Styling and scripts come from public CDNs (jQuery and Fomantic UI), so without network
        ' access the page shows unstyled.
        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(4, "<meta name='viewport' content='width=device-width, initial-scale=1.0'>")
        ' The href starts at the site root, so it resolves only when the pages are served from a
        ' web root.
        PrintLine(4, "<link rel ='stylesheet' href='/styles/custom.css'>")
        PrintLine(4, "<title>" & League.SeasonID & " " & TeamList(iTeam).GetSchoolName() & " Stats</title>")
        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")
        PrintLine(4, "</head>")
        PrintLine(4, "<body style='background-color:white'>")
        PrintLine(4, "<font face='Roboto'>")


        ' The custom snippet is always read from the save's \Website\custom folder, whatever sPath
        ' is. It is printed unescaped, so any HTML in it lands in the page. If the file is
        ' missing, nothing is written.
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt") Then
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt")
            PrintLine(4, fileReader)
        End If

        PrintLine(4, "<div class='ui one column grid'>")
        PrintLine(4, "<div class='column' style='width:100%;'>")

        With TeamList(iTeam)

            ' PrimeColor is an OLE color value. FromOle turns it into a Color, and ToHtml gives
            ' the string used in the banner gradient and the link colors.
            RGB = ColorTranslator.FromOle(.PrimeColor)
            moneyColor = ColorTranslator.ToHtml(RGB)
            ' Overall record, then conference record in parentheses. For example, 20 wins, 8
            ' losses and an 11-5 conference mark give "20-8 (11-5)".
            moneyString = .Wins & "-" & .Losses & " (" & .ConfWins & "-" & .ConfLosses & ")"
            ' Only a positive rank gets the prefix: 7 gives "#7 ", while 0 or below leaves the
            ' name bare.
            If .Rank > 0 Then
                rankPrefix = "#" & .Rank & " "
            Else
                rankPrefix = ""
            End If
            ' The ".000" format drops the leading zero and keeps three decimals. RPIRank 12 with
            ' RPI 0.6234 shows "12 (.623)".
            netRank = .RPIRank & " (" & Format(.RPI, ".000") & ")"
            ' Without this guard a team with no games would divide by zero and print non-numbers.
            ' Instead all averages show 0.0 and the streak shows "-".
            If TeamStatsList(.TeamID).TeamG > 0 Then

                ' Each total is divided by games played: 310 points over 10 games gives 31.0.
                ppg = TeamStatsList(.TeamID).TeamPoints / TeamStatsList(.TeamID).TeamG
                oppg = TeamStatsList(.TeamID).OpponentPoints / TeamStatsList(.TeamID).TeamG
                apg = TeamStatsList(.TeamID).TeamAssists / TeamStatsList(.TeamID).TeamG
                ' Rebounds per game add offensive and defensive boards first: (80 + 220) / 10 =
                ' 30.0.
                rpg = (TeamStatsList(.TeamID).TeamOffRebounds + TeamStatsList(.TeamID).TeamDefRebounds) / TeamStatsList(.TeamID).TeamG
                streakString = GetStreak(.TeamID)
            Else
                ppg = 0
                oppg = 0
                apg = 0
                rpg = 0
                streakString = "-"
            End If

            ' The banner fills with the team color and fades to half-transparent black toward the
            ' right.
            rExport = "<div class='column' style='padding:0px !important; height:100%: width:100%; background-color:" & moneyColor & "; background-image: linear-gradient(to right, " & moneyColor & " , rgba(0,0,0,0.5));'>"
            rExport = rExport & "<div class='ui two column grid'>"
            ' The logo cell is 6% wide, and the image is capped at 90px so wide screens don't
            ' enlarge it.
            rExport = rExport & "<div class='column' style='width:6%'><img class='ui image' src='" & sLogo & .GetLogoPath() & "' style='height:auto; width:100%; max-width:90px'></div>"
            rExport = rExport & "<div class='column' style='width:94%; margin-top:15px'>"
            ' Rank and school name are bold, and both school and mascot names are upper-cased.
            rExport = rExport & "<font color='white' size='36pt'><b>" & rankPrefix & UCase(.GetSchoolName) & "</b> " & UCase(.GetMascotName) & "</font>"
            rExport = rExport & "<div class='ui divider'></div>"

            ' Eight stat cells follow. Their widths (32+15+8×5+13) add up to 100%.
            rExport = rExport & "<div class='ui eight column grid'>"

            rExport = rExport & "<div class='column' style='width:32%'>"
            ' Spaces in the conference abbreviation become underscores to form the standings file
            ' name, so "A B" links to A_B_Standings.html in the same folder.
            rExport = rExport & "<div class='ui mini horizontal statistic'><div class='value'><a style='color:white'; href=" & Replace(ConferenceList(.ConferenceID).GetConfAbbrev, " ", "_") & "_Standings.html>" & ConferenceList(.ConferenceID).GetConfName & "</a></div><div class='label' style='color:white'></div></div></div>"
            rExport = rExport & "<div class='column' style='width:15%'>"
            rExport = rExport & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & moneyString & "</div><div class='label' style='color:white'>Record</div></div></div>"
            rExport = rExport & "<div class='column' style='width:8%'>"
            rExport = rExport & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & streakString & "</div><div class='label' style='color:white'>Streak</div></div></div>"
            rExport = rExport & "<div class='column' style='width:8%'>"
            ' Every average uses the "0.0" format, one decimal place.
            rExport = rExport & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(ppg, "0.0") & "</div><div class='label' style='color:white'>PPG</div></div></div>"
            rExport = rExport & "<div class='column' style='width:8%'>"
            rExport = rExport & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(oppg, "0.0") & "</div><div class='label' style='color:white'>OPPG</div></div></div>"
            rExport = rExport & "<div class='column' style='width:8%'>"
            rExport = rExport & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(apg, "0.0") & "</div><div class='label' style='color:white'>APG</div></div></div>"
            rExport = rExport & "<div class='column' style='width:8%'>"
            rExport = rExport & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(rpg, "0.0") & "</div><div class='label' style='color:white'>RPG</div></div></div>"
            rExport = rExport & "<div class='column' style='width:13%'>"
            rExport = rExport & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & netRank & "</div><div class='label' style='color:white'>NET Rank</div></div></div>"
            ' These closing tags end, in order, the eight-column grid, the 94% text column, the
            ' two-column grid and the banner column.
            rExport = rExport & "</div>"
            rExport = rExport & "</div>"

            rExport = rExport & "</div>"

            rExport = rExport & "</div>"

        End With

        ' The banner is printed only after the With block ends, as one long line.
        PrintLine(4, rExport)

        PrintLine(4, "</div>")
        PrintLine(4, "</div>")

        ' A seven-column row holds one label cell and six links. Every link is a bare relative
        ' file name, so the team's other pages must sit in this same folder.
        rExport = "<br><div class='ui seven column grid' style='margin-top:1px'>"
        rExport = rExport & "<div class='ui column'>"
        rExport = rExport & "<h4 class='ui header'><i class='compass icon'></i>" & "<div class='content'>" & "Team Navigation" & "</div></h4>"
        rExport = rExport & "</div>"
        rExport = rExport & "<div class='ui column'>"
        moneyString = TeamList(iTeam).GetTeamAbbrev & "_Info.html"
        rExport = rExport & "<h4 class='ui header'><i class='info circle icon'></i>" & "<div class='content'>" & "<a style='color:" & moneyColor & "'; href=" & moneyString & ">School Information</a>" & "</div></h4>"
        rExport = rExport & "</div>"
        rExport = rExport & "<div class='ui column'>"
        moneyString = TeamList(iTeam).GetTeamAbbrev & "_Roster.html"
        rExport = rExport & "<h4 class='ui header'><i class='users icon'></i>" & "<div class='content'>" & "<a style='color:" & moneyColor & "'; href=" & moneyString & ">Team Roster</a>" & "</div></h4>"
        rExport = rExport & "</div>"
        rExport = rExport & "<div class='ui column'>"
        moneyString = TeamList(iTeam).GetTeamAbbrev & "_Ratings.html"
        rExport = rExport & "<h4 class='ui header'><i class='id badge icon'></i>" & "<div class='content'>" & "<a style='color:" & moneyColor & "'; href=" & moneyString & ">Player Ratings</a>" & "</div></h4>"
        rExport = rExport & "</div>"
        rExport = rExport & "<div class='ui column'>"
        moneyString = TeamList(iTeam).GetTeamAbbrev & "_Depth.html"
        rExport = rExport & "<h4 class='ui header'><i class='sitemap icon'></i>" & "<div class='content'>" & "<a style='color:" & moneyColor & "'; href=" & moneyString & ">Depth Chart</a>" & "</div></h4>"
        rExport = rExport & "</div>"
        rExport = rExport & "<div class='ui column'>"
        ' This link points back to the page being written.
        moneyString = TeamList(iTeam).GetTeamAbbrev & "_Stats.html"
        rExport = rExport & "<h4 class='ui header'><i class='chart bar icon'></i>" & "<div class='content'>" & "<a style='color:" & moneyColor & "'; href=" & moneyString & ">Player Stats</a>" & "</div></h4>"
        rExport = rExport & "</div>"
        rExport = rExport & "<div class='ui column'>"
        moneyString = TeamList(iTeam).GetTeamAbbrev & "_Schedule.html"
        rExport = rExport & "<h4 class='ui header'><i class='calendar icon'></i>" & "<div class='content'>" & "<a style='color:" & moneyColor & "'; href=" & moneyString & ">Team Schedule</a>" & "</div></h4>"
        rExport = rExport & "</div>"
        rExport = rExport & "</div>"

        PrintLine(4, rExport)

        ' Player tables go into file number 4 here, between the navigation row and the key. Moving
        ' this call after FileClose would leave it with no open file to write to.
        OutputPlayerStats(iTeam)

        ' The key is fixed text, written the same way for every team, in four groups separated by
        ' dividers.
        PrintLine(4, "<div class='ui message'>")
        PrintLine(4, "<div class='header'>")
        PrintLine(4, "Stats Key")
        PrintLine(4, "</div>")
        PrintLine(4, "<p><b>GP - </b>Games Played</p>")
        PrintLine(4, "<p><b>GS - </b>Games Started</p>")
        PrintLine(4, "<p><b>MIN - </b>Minutes Played</p>")
        PrintLine(4, "<p><b>FGM - </b>Field Goals Made</p>")
        PrintLine(4, "<p><b>FGA - </b>Field Goals Attempted</p>")
        PrintLine(4, "<p><b>FG% - </b>Field Goal Percentage</p>")
        PrintLine(4, "<p><b>3PM - </b>3 Pointers Made</p>")
        PrintLine(4, "<p><b>3PA - </b>3 Pointers Attempted</p>")
        PrintLine(4, "<p><b>3P% - </b>3 Point Percentage</p>")
        PrintLine(4, "<p><b>FTM - </b>Free Throws Made</p>")
        PrintLine(4, "<p><b>FTA - </b>Free Throws Attempted</p>")
        PrintLine(4, "<p><b>FT% - </b>Free Throw Percentage</p>")
        PrintLine(4, "<p><b>ORB - </b>Offensive Rebounds</p>")
        PrintLine(4, "<p><b>DRB - </b>Defensive Rebounds</p>")
        PrintLine(4, "<p><b>TRB - </b>Total Rebounds</p>")
        PrintLine(4, "<p><b>AST - </b>Assists</p>")
        PrintLine(4, "<p><b>STL - </b>Steals</p>")
        PrintLine(4, "<p><b>BLK - </b>Blocks</p>")
        PrintLine(4, "<p><b>TOV - </b>Turnovers</p>")
        PrintLine(4, "<p><b>PF - </b>Personal Fouls</p>")
        PrintLine(4, "<p><b>PTS - </b>Points</p>")
        PrintLine(4, "<div class='ui divider'></div>")
        ' These shot-zone entries describe the shot distribution columns. The range labels read as
        ' feet bands out to the three-point line.
        PrintLine(4, "<p><b>2PA - </b>Percent of shots as 2 pointers</p>")
        PrintLine(4, "<p><b>0-3A - </b>Percent of shots within 3 feet</p>")
        PrintLine(4, "<p><b>3-10A - </b>Percent of shots from 3-10 feet</p>")
        PrintLine(4, "<p><b>10-16A - </b>Percent of shots from 10-16 feet</p>")
        PrintLine(4, "<p><b>16-3PA - </b>Percent of shots from 16 feet to 3 point line</p>")
        PrintLine(4, "<p><b>3PA - </b>Percent of shots as 3 pointers</p>")
        PrintLine(4, "<p><b>2P% - </b>Field Goal Percentage from 2 point range</p>")
        PrintLine(4, "<p><b>0-3% - </b>Field Goal Percentage within 3 feet</p>")
        PrintLine(4, "<p><b>3-10% - </b>Field Goal Percentage from 3-10 feet</p>")
        PrintLine(4, "<p><b>10-16% - </b>Field Goal Percentage from 10-16 feet</p>")
        PrintLine(4, "<p><b>16-3P% - </b>Field Goal Percentage from 16 feet to 3 point line</p>")
        PrintLine(4, "<p><b>3P% - </b>Field Goal Percentage from 3 point range</p>")
        PrintLine(4, "<div class='ui divider'></div>")
        ' The on/off and advanced-rate labels are written with the whole line in bold, unlike the
        ' earlier groups.
        PrintLine(4, "<p><b>ON - +/- While on court </b></p>")
        PrintLine(4, "<p><b>OFF - +/- While off court </b></p>")
        PrintLine(4, "<p><b>NET - Net +/- </b></p>")
        PrintLine(4, "<p><b>PER - Player Efficiency Rating </b></p>")
        PrintLine(4, "<p><b>TS% - True Shooting Percentage</b></p>")
        PrintLine(4, "<p><b>EFG% - Effective Field Goal Percentage</b></p>")
        PrintLine(4, "<p><b>ORB% - Offensive Rebound Percentage</b></p>")
        PrintLine(4, "<p><b>DRB% - Defensive Rebound Percentage</b></p>")
        PrintLine(4, "<p><b>TRB% - Total Rebound Percentage</b></p>")
        PrintLine(4, "<p><b>AST% - Assist Percentage</b></p>")
        PrintLine(4, "<p><b>STL% - Steal Percentage</b></p>")
        PrintLine(4, "<p><b>BLK% - Block Percentage</b></p>")
        PrintLine(4, "<p><b>TO% - Turnover Percentage</b></p>")
        PrintLine(4, "<p><b>A/TO - Assist to Turnover Ratio</b></p>")
        PrintLine(4, "<p><b>USG% - Usage Percentage</b></p>")
        PrintLine(4, "<div class='ui divider'></div>")
        ' The last group covers defensive and ball-handling counts such as drives, touches,
        ' charges and technicals.
        PrintLine(4, "<p><b>DRVS - </b>Drives Stopped</p>")
        PrintLine(4, "<p><b>DRVF - </b>Drives Faced</p>")
        PrintLine(4, "<p><b>STP% - </b>Percentage of drives stopped</p>")
        PrintLine(4, "<p><b>TOFC - </b>Turnovers Forced</p>")
        PrintLine(4, "<p><b>PTAL - </b>Points Allowed</p>")
        PrintLine(4, "<p><b>SHTF - </b>Shots Faced</p>")
        PrintLine(4, "<p><b>PA/SF - </b>Points Allowed per Shots Faced</p>")
        PrintLine(4, "<p><b>TCHS - </b>Touches</p>")
        PrintLine(4, "<p><b>TO/TCH - </b>Turnovers per Touches</p>")
        PrintLine(4, "<p><b>A/TCH - </b>Assists per Touches</p>")
        PrintLine(4, "<p><b>CHRG - </b>Charges Taken</p>")
        PrintLine(4, "<p><b>TECH - </b>Technical Fouls</p>")
        PrintLine(4, "</div>")


        ' The footer is a one-row, full-width table with centered bold credit text.
        PrintLine(4, "<br><table width='100%'>")
        'footer
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='Sample Studio' href='http://www.samplestudio.example'>http: //www.samplestudio.example</a></td></tr>")
        PrintLine(4, "</table>")
        ' PrintLine with only a file number writes an empty line.
        PrintLine(4)
        PrintLine(4, "</body>")
        PrintLine(4)
        PrintLine(4, "</html>")

        ' Closing file number 4 flushes the page and frees that number for the next report, which
        ' opens it again.
        FileClose(4)

    End Sub
#End Region

End Module
