' Writes two static HTML pages for one team into the save's output folder: an information page and
' a schedule page. Both routines fill in defaults for the optional path and logo prefix, make sure
' the folder exists, and open file number 4 for output. They then write the head, any custom HTML
' from the save's custom.txt, a banner of team figures, and a navigation bar. Next they call
' OutputTeamInfo or OutputSchedule while file 4 is still open, then write the footer and close the
' file. The banner and navigation code is the same in both routines, so a change to one normally
' belongs in the other too.
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports EVVITO.ModGlobals
Imports Steamworks.Data

Partial Module modHTMLReports

    ''' <summary>
    ''' Builds TeamAbbrev_Info.html for the team at index iTeam in TeamList. The optional arguments
    ''' are ByRef, so when a caller passes its own variables holding "", the defaults chosen below
    ''' are written back into them.
    ''' </summary>
    Public Sub CreateTeamInfoReport(ByRef iTeam As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")

        Dim Temp As String
        Dim TeamColor As String
        Dim Record As String
        Dim Rank As String
        Dim RPI As String

        Dim ppg As Double
        Dim oppg As Double
        Dim apg As Double
        Dim rpg As Double

        Dim Streak As String

        ' An empty logo prefix falls back to the league's logo path. The prefix is joined to the
        ' team's logo path with no separator added, so it must supply its own trailing slash.
        If sLogo = "" Then
            sLogo = League.GetLogoPath
        End If

        ' sPath is placed between the save folder and the file name, so it needs a leading and a
        ' trailing backslash, as the default "\HTML\" has.
        If sPath = "" Then
            sPath = "\HTML\"
        End If

        If sImage = "" Then
            sImage = "../../../HTML/images/"
        End If

        ' Directory.Exists returns False when the folder is missing. Only then is
        ' the output folder created, so repeat runs do not fail on an existing folder.
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath) Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath)
        End If

        ' OpenMode.Output truncates or creates the file, so each run rewrites the page in full.
        ' File number 4 stays open until FileClose at the end, and every PrintLine(4, ...) in
        ' between appends to this page.
        FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath & TeamList(iTeam).GetTeamAbbrev & "_Info.html", OpenMode.Output)

        PrintLine(4, "<html>")

        PrintLine(4, "<head>")

        ' The page loads jQuery and Fomantic UI from public CDNs, so the "ui ... grid",
        ' "statistic", "header" and icon classes used below only render when the browser is
        ' online.
        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")

        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")

        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")

        PrintLine(4, "<meta name='viewport' content='width=device-width, initial-scale=1.0'>")
        PrintLine(4, "<link rel ='stylesheet' href='/styles/custom.css'>")

        PrintLine(4, "<title>" & League.SeasonID & " " & TeamList(iTeam).GetSchoolName & " Information</title>")

        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")

        PrintLine(4, "</head>")

        PrintLine(4, "<body style='background-color:white'>")

        PrintLine(4, "<font face='Roboto'>")

        ' When the save has a Website\custom\custom.txt, its whole text is pasted as is into the
        ' body, before the banner. This lets a league inject its own markup or scripts on every
        ' team page.
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt") Then

            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt")

            PrintLine(4, fileReader)

        End If

        PrintLine(4, "<div class='ui one column grid'>")
        PrintLine(4, "<div class='column' style='width:100%;'>")

        ' Create Team Banner

        With TeamList(iTeam)

            ' PrimeColor is stored as an OLE color value. FromOle turns it into a Color and ToHtml
            ' into an HTML color string, which the banner background and every navigation link
            ' reuse.
            TeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))

            ' The record shows overall then conference results, for example 20 wins, 8 losses,
            ' 11-5 in conference gives "20-8 (11-5)".
            Record = .Wins & "-" & .Losses & " (" & .ConfWins & "-" & .ConfLosses & ")"

            ' A rank of zero or below means unranked, so the "#5 " prefix is dropped and the
            ' school name starts the title on its own.
            If .Rank > 0 Then
                Rank = "#" & .Rank & " "
            Else
                Rank = ""
            End If

            ' Format ".000" prints the value with three decimals and no leading zero. An RPIRank
            ' of 12 with RPI 0.6123 becomes "12 (.612)".
            RPI = .RPIRank & " (" & Format(.RPI, ".000") & ")"

            ' Per-game figures divide by games played. The guard keeps a team with no games from
            ' showing NaN from 0/0, shows 0.0 and "-" instead, and only calls GetStreak once games
            ' exist.
            If TeamStatsList(.TeamID).TeamG > 0 Then
                ppg = TeamStatsList(.TeamID).TeamPoints / TeamStatsList(.TeamID).TeamG
                oppg = TeamStatsList(.TeamID).OpponentPoints / TeamStatsList(.TeamID).TeamG
                apg = TeamStatsList(.TeamID).TeamAssists / TeamStatsList(.TeamID).TeamG
                ' Rebounds per game add offensive and defensive boards before dividing. For
                ' example, (300 + 700) / 28 games = 35.71, which Format "0.0" prints as 35.7.
                rpg = (TeamStatsList(.TeamID).TeamOffRebounds + TeamStatsList(.TeamID).TeamDefRebounds) / TeamStatsList(.TeamID).TeamG

                Streak = GetStreak(.TeamID)

            Else
                ppg = 0
                oppg = 0
                apg = 0
                rpg = 0
                Streak = "-"
            End If

            ' The banner is assembled in Temp and written in a single PrintLine after the With
            ' block. The gradient runs from the team color on the left to half-transparent black
            ' on the right.
            Temp = "<div class='column' style='padding:0px !important; height:100%: width:100%; background-color:" & TeamColor & "; background-image: linear-gradient(to right, " & TeamColor & " , rgba(0,0,0,0.5));'>"

            Temp = Temp & "<div class='ui two column grid'>"

            ' The logo column takes 6% of the width and caps the image at 90px. The title column
            ' beside it takes the other 94%.
            Temp = Temp & "<div class='column' style='width:6%'><img class='ui image' src='" & sLogo & .GetLogoPath() & "' style='height:auto; width:100%; max-width:90px'></div>"

            Temp = Temp & "<div class='column' style='width:94%; margin-top:15px'>"
            Temp = Temp & "<font color='white' size='36pt'><b>" & Rank & UCase(.GetSchoolName()) & "</b> " & UCase(.GetMascotName()) & "</font>"

            Temp = Temp & "<div class='ui divider'></div>"

            ' The eight stat columns add up to the full width: 32 + 15 + 8 + 8 + 8 + 8 + 8 + 13 =
            ' 100%.
            Temp = Temp & "<div class='ui eight column grid'>"

            Temp = Temp & "<div class='column' style='width:32%'>"
            ' The conference link is built from the conference abbreviation with spaces turned
            ' into underscores, because the href value is not quoted. "Big East" becomes
            ' Big_East_Standings.html.
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value'><a style='color:white'; href=" & Replace(ConferenceList(.ConferenceID).GetConfAbbrev, " ", "_") & "_Standings.html>" & ConferenceList(.ConferenceID).GetConfName & "</a></div><div class='label' style='color:white'></div></div></div>"

            Temp = Temp & "<div class='column' style='width:15%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Record & "</div><div class='label' style='color:white'>Record</div></div></div>"

            Temp = Temp & "<div class='column' style='width:8%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Streak & "</div><div class='label' style='color:white'>Streak</div></div></div>"

            Temp = Temp & "<div class='column' style='width:8%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(ppg, "0.0") & "</div><div class='label' style='color:white'>PPG</div></div></div>"

            Temp = Temp & "<div class='column' style='width:8%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(oppg, "0.0") & "</div><div class='label' style='color:white'>OPPG</div></div></div>"

            Temp = Temp & "<div class='column' style='width:8%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(apg, "0.0") & "</div><div class='label' style='color:white'>APG</div></div></div>"

            Temp = Temp & "<div class='column' style='width:8%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(rpg, "0.0") & "</div><div class='label' style='color:white'>RPG</div></div></div>"

            Temp = Temp & "<div class='column' style='width:13%'>"
            ' The NET Rank column shows the rank with the RPI value.
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & RPI & "</div><div class='label' style='color:white'>NET Rank</div></div></div>"
            Temp = Temp & "</div>"
            Temp = Temp & "</div>"
            Temp = Temp & "</div>"
            Temp = Temp & "</div>"

        End With

        ' Temp now holds the closed banner markup. The two closing divs that follow end the
        ' one-column grid opened before the banner.
        PrintLine(4, Temp)

        PrintLine(4, "</div>")
        PrintLine(4, "</div>")

        ' The navigation bar has seven columns: a label, then six relative links that all start
        ' with the team abbreviation. They resolve only when the sibling pages sit in the same
        ' folder as this one.
        Temp = "<br><div class='ui seven column grid' style='margin-top:1px'>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='compass icon'></i><div class='content'>Team Navigation</div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        ' Each link takes the team color, so it stands out from the grey a:link rule in the page's
        ' style block. The page also links to itself.
        Temp = Temp & "<h4 class='ui header'><i class='info circle icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Info.html>School Information</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='users icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Roster.html>Team Roster</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='id badge icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Ratings.html>Player Ratings</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='sitemap icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Depth.html>Depth Chart</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='chart bar icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Stats.html>Player Stats</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='calendar icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Schedule.html>Team Schedule</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "</div>"

        PrintLine(4, Temp)

        ' OutputTeamInfo is called while file 4 is still open, so it must run after the navigation
        ' bar and before the footer. Moving it changes where its content lands on the page.
        OutputTeamInfo(iTeam)

        ' The footer table and the closing body and html tags end the document. Their order must
        ' match the tags opened above.
        PrintLine(4, "<br><table width='100%'>")
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='Northwind Games' href='http://www.northwindgames.example'>http: //www.northwindgames.example</a></td></tr>")
        PrintLine(4, "</table>")
        PrintLine(4)
        PrintLine(4, "</body>")
        PrintLine(4)
        PrintLine(4, "</html>")

        ' Closing file 4 flushes the page and frees the number, which the schedule routine reuses
        ' for its own file.
        FileClose(4)

    End Sub
    ''' <summary>
    ''' Builds TeamAbbrev_Schedule.html. It follows CreateTeamInfoReport step for step, with the
    ''' same defaults, folder check, head, custom HTML, banner and navigation. Only the title, the
    ''' file name and the body routine called near the end differ.
    ''' </summary>
    Public Sub CreateTeamScheduleReport(ByRef iTeam As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")

        Dim Temp As String
        Dim TeamColor As String
        Dim Record As String
        Dim Rank As String
        Dim RPI As String

        Dim ppg As Double
        Dim oppg As Double
        Dim apg As Double
        Dim rpg As Double

        Dim Streak As String

        If sLogo = "" Then
            sLogo = League.GetLogoPath
        End If

        If sPath = "" Then
            sPath = "\HTML\"
        End If

        If sImage = "" Then
            sImage = "../../../HTML/images/"
        End If

        ' The folder is created only when it is missing. This covers a schedule page written
        ' before any info page in a new save folder.
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath) Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath)
        End If

        ' Output mode replaces any earlier schedule page for this team. File number 4 is the same
        ' one the info routine uses, so the two routines must not be open at the same time.
        FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath & TeamList(iTeam).GetTeamAbbrev & "_Schedule.html", OpenMode.Output)

        PrintLine(4, "<html>")

        PrintLine(4, "<head>")

        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")

        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")

        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")

        PrintLine(4, "<meta name='viewport' content='width=device-width, initial-scale=1.0'>")
        PrintLine(4, "<link rel ='stylesheet' href='/styles/custom.css'>")

        ' The title joins the season ID and the school name, for example "<SeasonID> <School>
        ' Schedule".
        PrintLine(4, "<title>" & League.SeasonID & " " & TeamList(iTeam).GetSchoolName & " Schedule</title>")

        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")

        PrintLine(4, "</head>")

        PrintLine(4, "<body style='background-color:white'>")

        PrintLine(4, "<font face='Roboto'>")

        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt") Then

            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt")

            PrintLine(4, fileReader)

        End If

        PrintLine(4, "<div class='ui one column grid'>")
        PrintLine(4, "<div class='column' style='width:100%;'>")

        ' Create Team Banner

        With TeamList(iTeam)

            ' The same OLE-to-HTML color conversion as on the info page is used, so both pages
            ' show identical banner colors and link colors.
            TeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))

            Record = .Wins & "-" & .Losses & " (" & .ConfWins & "-" & .ConfLosses & ")"

            If .Rank > 0 Then
                Rank = "#" & .Rank & " "
            Else
                Rank = ""
            End If

            RPI = .RPIRank & " (" & Format(.RPI, ".000") & ")"

            ' The same zero-games guard applies here. A team with TeamG = 0 shows 0.0 for every
            ' average and "-" for the streak.
            If TeamStatsList(.TeamID).TeamG > 0 Then
                ppg = TeamStatsList(.TeamID).TeamPoints / TeamStatsList(.TeamID).TeamG
                oppg = TeamStatsList(.TeamID).OpponentPoints / TeamStatsList(.TeamID).TeamG
                apg = TeamStatsList(.TeamID).TeamAssists / TeamStatsList(.TeamID).TeamG
                rpg = (TeamStatsList(.TeamID).TeamOffRebounds + TeamStatsList(.TeamID).TeamDefRebounds) / TeamStatsList(.TeamID).TeamG

                Streak = GetStreak(.TeamID)

            Else
                ppg = 0
                oppg = 0
                apg = 0
                rpg = 0
                Streak = "-"
            End If

            Temp = "<div class='column' style='padding:0px !important; height:100%: width:100%; background-color:" & TeamColor & "; background-image: linear-gradient(to right, " & TeamColor & " , rgba(0,0,0,0.5));'>"

            Temp = Temp & "<div class='ui two column grid'>"

            Temp = Temp & "<div class='column' style='width:6%'><img class='ui image' src='" & sLogo & .GetLogoPath() & "' style='height:auto; width:100%; max-width:90px'></div>"

            Temp = Temp & "<div class='column' style='width:94%; margin-top:15px'>"
            Temp = Temp & "<font color='white' size='36pt'><b>" & Rank & UCase(.GetSchoolName()) & "</b> " & UCase(.GetMascotName()) & "</font>"

            Temp = Temp & "<div class='ui divider'></div>"

            Temp = Temp & "<div class='ui eight column grid'>"

            Temp = Temp & "<div class='column' style='width:32%'>"
            ' The standings link uses the same underscore-for-space naming as on the info page.
            ' Both pages therefore point to the same conference standings file.
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value'><a style='color:white'; href=" & Replace(ConferenceList(.ConferenceID).GetConfAbbrev, " ", "_") & "_Standings.html>" & ConferenceList(.ConferenceID).GetConfName & "</a></div><div class='label' style='color:white'></div></div></div>"

            Temp = Temp & "<div class='column' style='width:15%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Record & "</div><div class='label' style='color:white'>Record</div></div></div>"

            Temp = Temp & "<div class='column' style='width:8%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Streak & "</div><div class='label' style='color:white'>Streak</div></div></div>"

            Temp = Temp & "<div class='column' style='width:8%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(ppg, "0.0") & "</div><div class='label' style='color:white'>PPG</div></div></div>"

            Temp = Temp & "<div class='column' style='width:8%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(oppg, "0.0") & "</div><div class='label' style='color:white'>OPPG</div></div></div>"

            Temp = Temp & "<div class='column' style='width:8%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(apg, "0.0") & "</div><div class='label' style='color:white'>APG</div></div></div>"

            Temp = Temp & "<div class='column' style='width:8%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(rpg, "0.0") & "</div><div class='label' style='color:white'>RPG</div></div></div>"

            Temp = Temp & "<div class='column' style='width:13%'>"
            Temp = Temp & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & RPI & "</div><div class='label' style='color:white'>NET Rank</div></div></div>"
            Temp = Temp & "</div>"
            Temp = Temp & "</div>"
            Temp = Temp & "</div>"
            Temp = Temp & "</div>"

        End With

        PrintLine(4, Temp)

        PrintLine(4, "</div>")
        PrintLine(4, "</div>")

        ' The navigation links are identical to the info page, so a reader can move between the
        ' six team pages from either one.
        Temp = "<br><div class='ui seven column grid' style='margin-top:1px'>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='compass icon'></i><div class='content'>Team Navigation</div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='info circle icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Info.html>School Information</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='users icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Roster.html>Team Roster</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='id badge icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Ratings.html>Player Ratings</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='sitemap icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Depth.html>Depth Chart</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='chart bar icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Stats.html>Player Stats</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "<div class='ui column'>"
        Temp = Temp & "<h4 class='ui header'><i class='calendar icon'></i><div class='content'><a style='color:" & TeamColor & "'; href=" & TeamList(iTeam).GetTeamAbbrev & "_Schedule.html>Team Schedule</a></div></h4>"
        Temp = Temp & "</div>"

        Temp = Temp & "</div>"

        PrintLine(4, Temp)

        ' OutputSchedule fills the body between the navigation bar and the footer. It relies on
        ' file 4 still being open when it is called.
        OutputSchedule(iTeam)

        PrintLine(4, "<br><table width='100%'>")
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='Northwind Games' href='http://www.northwindgames.example'>http: //www.northwindgames.example</a></td></tr>")
        PrintLine(4, "</table>")
        PrintLine(4)
        PrintLine(4, "</body>")
        PrintLine(4)
        PrintLine(4, "</html>")

        ' Closing here flushes the schedule page. Any later report can then open file number 4
        ' again.
        FileClose(4)

    End Sub


End Module
