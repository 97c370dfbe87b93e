' Writes two static HTML pages for one team, a roster page and a player ratings page, into a
' folder under the current league's save directory. Both subs follow the same order. They fill in
' default paths, make sure the output folder exists and open file number 4 for output. They then
' write the head and any custom markup, build a colored banner from the team's record and per-game
' averages, and write a navigation bar linking the team's sibling pages. Finally they hand off to
' a body routine, write a footer and close the file. They read shared league state from League,
' TeamList, TeamStatsList and ConferenceList, and reuse the module's fileReader variable; because
' both use the fixed file number 4, they cannot both be writing at once.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite
Imports VB = Microsoft.VisualBasic
Imports System.IO.Directory
Imports System.IO
Imports ElectricUI

Partial Module modHTMLReports
    ''' <summary>
    ''' Builds &lt;abbrev&gt;_Roster.html for the team at index iTeam in TeamList. The arguments are
    ''' ByRef, so when a caller passes a variable holding an empty string, the default filled in
    ''' below is written back to that variable. sPath is joined straight between the save folder and
    ''' the file name, so it needs a leading and a trailing backslash, as the default "\HTML\" has.
    ''' </summary>
    Public Sub CreateTeamRosterReport(ByRef iTeam As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")
        'Creates HTML file for team roster

        Dim PPG, OPPG, APG, RPG As Double
        Dim tColor As String
        Dim strRank As String
        Dim sRecord As String
        Dim sRank As String
        Dim sStreak As String

        Dim sHead As String

        Dim sLink As String

        ' Empty arguments fall back to defaults. sLogo is later prefixed directly to the team's
        ' own logo path, so it must already end with whatever separator that path expects.
        If sLogo = "" Then sLogo = League.GetLogoPath()
        If sPath = "" Then sPath = "\HTML\"
        If sImage = "" Then sImage = "../../../HTML/images/"

        ' MkDir raises an error when the folder already exists, so it runs only when this check
        ' fails; for a save named S with the default path, the folder is <application
        ' folder>\app\disk\saves\S\HTML\.
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath) Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath)
        End If

        ' OpenMode.Output creates the file or truncates an existing one, so each call rewrites the
        ' page from scratch; file number 4 stays open until FileClose at the end, and every
        ' PrintLine below writes to it.
        FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath & TeamList.Item(iTeam).GetTeamAbbrev & "_Roster.html", OpenMode.Output)

        PrintLine(4, "<html>")
        PrintLine(4, "<head>")
        ' The head pulls jQuery and Fomantic UI from public CDNs, so the grid, statistic and icon
        ' classes used below only render when those are reachable; the custom.css link is
        ' root-relative.
        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(4, "<meta name='viewport' content='width=device-width, initial-scale=1.0'>")
        PrintLine(4, "<link rel ='stylesheet' href='/styles/custom.css'>")
        ' The title is the season ID, a space, the school name and " Roster".
        PrintLine(4, "<title>" & CStr(League.SeasonID) & " " & TeamList.Item(iTeam).GetSchoolName & " Roster</title>")
        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")
        PrintLine(4, "</head>")
        PrintLine(4, "<body style='background-color:white'>")
        PrintLine(4, "<font face='Roboto'>")
        ' When the save has Website\custom\custom.txt, its whole text is copied verbatim right
        ' after the body opens, so any markup in it becomes part of the page; fileReader is not
        ' declared in this method and still holds the text afterwards.
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt") Then fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt") : PrintLine(4, fileReader)
        PrintLine(4, "<div class='ui one column grid'>")
        PrintLine(4, "<div class='column' style='width:100%;'>")

        With TeamList.Item(iTeam)
            ' PrimeColor holds an OLE color value, which FromOle converts and ToHtml turns into an
            ' HTML color string; tColor is reused in the banner gradient and in every navigation
            ' link, so it must be set before those strings are built.
            tColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
            ' Overall record, then conference record: 20 wins, 5 losses, 12 conference wins and 3
            ' conference losses give "20-5 (12-3)".
            sRecord = CStr(.Wins) & "-" & CStr(.Losses) & " (" & CStr(.ConfWins) & "-" & CStr(.ConfLosses) & ")"
            ' A Rank of 0 or less shows no ranking; rank 7 gives the prefix "#7 " before the
            ' upper-cased school name.
            If .Rank > 0 Then
                sRank = "#" & CStr(.Rank) & " "
            Else
                sRank = ""
            End If
            ' The ".000" format drops the leading zero, so RPIRank 15 with RPI 0.6234 shows as "15
            ' (.623)".
            strRank = CStr(.RPIRank) & " (" & Format(.RPI, ".000") & ")"
            ' The averages divide by games played, so this guard keeps a team with no games from
            ' dividing by zero. Such a team shows 0.0 for all four averages and "-" for the
            ' streak, and GetStreak is not called. TeamStatsList is indexed by the team's TeamID,
            ' not by iTeam.
            If TeamStatsList.Item(.TeamID).TeamG > 0 Then
                ' 2100 points over 28 games gives 75, shown as "75.0" by the "0.0" format below.
                PPG = TeamStatsList.Item(.TeamID).TeamPoints / TeamStatsList.Item(.TeamID).TeamG
                OPPG = TeamStatsList.Item(.TeamID).OpponentPoints / TeamStatsList.Item(.TeamID).TeamG
                APG = TeamStatsList.Item(.TeamID).TeamAssists / TeamStatsList.Item(.TeamID).TeamG
                ' Rebounds add offensive and defensive boards: 300 plus 700 over 28 games is
                ' 35.714…, shown as "35.7".
                RPG = (TeamStatsList.Item(.TeamID).TeamOffRebounds + TeamStatsList.Item(.TeamID).TeamDefRebounds) / TeamStatsList.Item(.TeamID).TeamG
                sStreak = GetStreak(.TeamID)
            Else
                PPG = 0
                OPPG = 0
                APG = 0
                RPG = 0
                sStreak = "-"
            End If
            ' The whole banner is assembled in one string and written by a single PrintLine; its
            ' background runs from the team color on the left toward half-transparent black on the
            ' right.
            sHead = "<div class='column' style='padding:0px !important; height:100%: width:100%; background-color:" & tColor & "; background-image: linear-gradient(to right, " & tColor & " , rgba(0,0,0,0.5));'>"
            sHead = sHead & "<div class='ui two column grid'>"
            ' The logo URL is sLogo followed directly by the team's logo path, with no separator
            ' added between them.
            sHead = sHead & "<div class='column' style='width:6%'><img class='ui image' src='" & sLogo & .GetLogoPath & "' style='height:auto; width:100%; max-width:90px'></div>"
            sHead = sHead & "<div class='column' style='width:94%; margin-top:15px'>"
            sHead = sHead & "<font color='white' size='36pt'><b>" & sRank & UCase(.GetSchoolName) & "</b> " & UCase(.GetMascotName) & "</font>"
            sHead = sHead & "<div class='ui divider'></div>"
            ' The eight statistic columns below have widths of 32, 15, five times 8, and 13
            ' percent, which add up to exactly 100.
            sHead = sHead & "<div class='ui eight column grid'>"
            sHead = sHead & "<div class='column' style='width:32%'>"
            ' The conference link targets a standings page in the same folder, named from the
            ' conference abbreviation with spaces turned into underscores, so "AB CD" becomes
            ' AB_CD_Standings.html. The href is written without quotes, so a space left in it
            ' would end the attribute.
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value'><a style='color:white'; href=" & Replace(ConferenceList.Item(.ConferenceID).GetConfAbbrev, " ", "_") & "_Standings.html>" & ConferenceList.Item(.ConferenceID).GetConfName & "</a></div><div class='label' style='color:white'></div></div></div>"
            sHead = sHead & "<div class='column' style='width:15%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sRecord & "</div><div class='label' style='color:white'>Record</div></div></div>"
            sHead = sHead & "<div class='column' style='width:8%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sStreak & "</div><div class='label' style='color:white'>Streak</div></div></div>"
            sHead = sHead & "<div class='column' style='width:8%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(PPG, "0.0") & "</div><div class='label' style='color:white'>PPG</div></div></div>"
            sHead = sHead & "<div class='column' style='width:8%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(OPPG, "0.0") & "</div><div class='label' style='color:white'>OPPG</div></div></div>"
            sHead = sHead & "<div class='column' style='width:8%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(APG, "0.0") & "</div><div class='label' style='color:white'>APG</div></div></div>"
            sHead = sHead & "<div class='column' style='width:8%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(RPG, "0.0") & "</div><div class='label' style='color:white'>RPG</div></div></div>"
            sHead = sHead & "<div class='column' style='width:13%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & strRank & "</div><div class='label' style='color:white'>NET Rank</div></div></div>"
            ' These four closing tags end, in order, the eight-column grid, the 94% column, the
            ' two-column grid and the banner column opened at the start of sHead.
            sHead = sHead & "</div>"
            sHead = sHead & "</div>"
            sHead = sHead & "</div>"
            sHead = sHead & "</div>"
        End With
        PrintLine(4, sHead)

        ' These close the full-width column and the one-column grid that were opened before the
        ' With block.
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")
        ' sHead is reused for the navigation bar: a label column plus six links, seven columns in
        ' all.
        sHead = "<br><div class='ui seven column grid' style='margin-top:1px'>"
        sHead = sHead & "<div class='ui column'>"
        sHead = sHead & "<h4 class='ui header'><i class='compass icon'></i><div class='content'>Team Navigation</div></h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        ' Each link is the team abbreviation plus a fixed suffix, relative to the current folder,
        ' so the sibling pages must be written to the same sPath for these links to resolve.
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Info.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='info circle icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">School Information</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        ' On this page the Team Roster link points back at the page itself.
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Roster.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='users icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">Team Roster</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Ratings.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='id badge icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">Player Ratings</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Depth.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='sitemap icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">Depth Chart</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Stats.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='chart bar icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">Player Stats</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Schedule.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='calendar icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">Team Schedule</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "</div>"
        PrintLine(4, sHead)

        ' The roster body comes from OutputRosterInfo, called while file number 4 is still open
        ' and after the navigation bar, so whatever it prints to that number lands between the
        ' navigation bar and the footer.
        OutputRosterInfo(iTeam)

        ' Footer: a centered credit line in a full-width table, followed by the closing body and
        ' html tags.
        PrintLine(4, "<br><table width='100%'>")
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='CynoNo' href='http://www.cynono.com'>http: //www.cynono.com</a></td></tr>")
        PrintLine(4, "</table>")
        PrintLine(4, "")

        PrintLine(4, "</body>")
        PrintLine(4, "")
        PrintLine(4, "</html>")

        ' Closing file number 4 flushes the page to disk and frees the number for the next report,
        ' including CreateTeamRatingsReport.
        FileClose(4)

    End Sub
    ''' <summary>
    ''' Builds &lt;abbrev&gt;_Ratings.html with the same defaults, folder handling, banner and
    ''' navigation as the roster report. Only the output file name, the title and the body routine
    ''' differ, so a change to the shared parts has to be made in both subs.
    ''' </summary>
    Public Sub CreateTeamRatingsReport(ByRef iTeam As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")
        'Creates HTML file for team player ratings

        Dim PPG, OPPG, APG, RPG As Double
        Dim tColor As String
        Dim strRank As String
        Dim sRecord As String
        Dim sRank As String
        Dim sStreak As String

        Dim sHead As String

        Dim sLink As String

        ' Same defaults as the roster report; because the parameters are ByRef, they are again
        ' written back to any variables the caller passed.
        If sLogo = "" Then sLogo = League.GetLogoPath()
        If sPath = "" Then sPath = "\HTML\"
        If sImage = "" Then sImage = "../../../HTML/images/"

        ' The folder is created only when missing, because MkDir fails on an existing folder.
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath) Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath)
        End If

        ' Output mode rewrites any existing ratings page for this team; file number 4 must not
        ' already be open, for example by a roster report that has not yet reached FileClose.
        FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath & TeamList.Item(iTeam).GetTeamAbbrev & "_Ratings.html", OpenMode.Output)

        PrintLine(4, "<html>")
        PrintLine(4, "<head>")
        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(4, "<meta name='viewport' content='width=device-width, initial-scale=1.0'>")
        PrintLine(4, "<link rel ='stylesheet' href='/styles/custom.css'>")
        ' The title differs from the roster page only by ending in "Player Ratings".
        PrintLine(4, "<title>" & CStr(League.SeasonID) & " " & TeamList.Item(iTeam).GetSchoolName & " Player Ratings</title>")
        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")
        PrintLine(4, "</head>")
        PrintLine(4, "<body style='background-color:white'>")
        PrintLine(4, "<font face='Roboto'>")
        ' Same optional custom.txt copy as on the roster page, so editing that one file changes
        ' both kinds of page.
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt") Then fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt") : PrintLine(4, fileReader)
        PrintLine(4, "<div class='ui one column grid'>")
        PrintLine(4, "<div class='column' style='width:100%;'>")

        With TeamList.Item(iTeam)
            ' The banner values below are computed exactly as on the roster page; tColor must be
            ' set here before the navigation links use it.
            tColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
            sRecord = CStr(.Wins) & "-" & CStr(.Losses) & " (" & CStr(.ConfWins) & "-" & CStr(.ConfLosses) & ")"
            If .Rank > 0 Then
                sRank = "#" & CStr(.Rank) & " "
            Else
                sRank = ""
            End If
            strRank = CStr(.RPIRank) & " (" & Format(.RPI, ".000") & ")"
            ' With zero games played, the averages fall back to 0.0 and the streak to "-", so no
            ' division by zero occurs.
            If TeamStatsList.Item(.TeamID).TeamG > 0 Then
                PPG = TeamStatsList.Item(.TeamID).TeamPoints / TeamStatsList.Item(.TeamID).TeamG
                OPPG = TeamStatsList.Item(.TeamID).OpponentPoints / TeamStatsList.Item(.TeamID).TeamG
                APG = TeamStatsList.Item(.TeamID).TeamAssists / TeamStatsList.Item(.TeamID).TeamG
                RPG = (TeamStatsList.Item(.TeamID).TeamOffRebounds + TeamStatsList.Item(.TeamID).TeamDefRebounds) / TeamStatsList.Item(.TeamID).TeamG
                sStreak = GetStreak(.TeamID)
            Else
                PPG = 0
                OPPG = 0
                APG = 0
                RPG = 0
                sStreak = "-"
            End If
            sHead = "<div class='column' style='padding:0px !important; height:100%: width:100%; background-color:" & tColor & "; background-image: linear-gradient(to right, " & tColor & " , rgba(0,0,0,0.5));'>"
            sHead = sHead & "<div class='ui two column grid'>"
            sHead = sHead & "<div class='column' style='width:6%'><img class='ui image' src='" & sLogo & .GetLogoPath & "' style='height:auto; width:100%; max-width:90px'></div>"
            sHead = sHead & "<div class='column' style='width:94%; margin-top:15px'>"
            sHead = sHead & "<font color='white' size='36pt'><b>" & sRank & UCase(.GetSchoolName) & "</b> " & UCase(.GetMascotName) & "</font>"
            sHead = sHead & "<div class='ui divider'></div>"
            sHead = sHead & "<div class='ui eight column grid'>"
            sHead = sHead & "<div class='column' style='width:32%'>"
            ' Same standings link rule as the roster page: spaces in the conference abbreviation
            ' become underscores before "_Standings.html" is added.
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value'><a style='color:white'; href=" & Replace(ConferenceList.Item(.ConferenceID).GetConfAbbrev, " ", "_") & "_Standings.html>" & ConferenceList.Item(.ConferenceID).GetConfName & "</a></div><div class='label' style='color:white'></div></div></div>"
            sHead = sHead & "<div class='column' style='width:15%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sRecord & "</div><div class='label' style='color:white'>Record</div></div></div>"
            sHead = sHead & "<div class='column' style='width:8%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sStreak & "</div><div class='label' style='color:white'>Streak</div></div></div>"
            sHead = sHead & "<div class='column' style='width:8%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(PPG, "0.0") & "</div><div class='label' style='color:white'>PPG</div></div></div>"
            sHead = sHead & "<div class='column' style='width:8%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(OPPG, "0.0") & "</div><div class='label' style='color:white'>OPPG</div></div></div>"
            sHead = sHead & "<div class='column' style='width:8%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(APG, "0.0") & "</div><div class='label' style='color:white'>APG</div></div></div>"
            sHead = sHead & "<div class='column' style='width:8%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(RPG, "0.0") & "</div><div class='label' style='color:white'>RPG</div></div></div>"
            sHead = sHead & "<div class='column' style='width:13%'>"
            sHead = sHead & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & strRank & "</div><div class='label' style='color:white'>NET Rank</div></div></div>"
            sHead = sHead & "</div>"
            sHead = sHead & "</div>"
            sHead = sHead & "</div>"
            sHead = sHead & "</div>"
        End With
        ' The banner is written in one PrintLine, and the two closing tags that follow end the
        ' outer column and grid opened before the With block.
        PrintLine(4, sHead)

        PrintLine(4, "</div>")
        PrintLine(4, "</div>")
        ' The navigation bar is identical to the roster page's; here it is the Player Ratings link
        ' that points back at this page.
        sHead = "<br><div class='ui seven column grid' style='margin-top:1px'>"
        sHead = sHead & "<div class='ui column'>"
        sHead = sHead & "<h4 class='ui header'><i class='compass icon'></i><div class='content'>Team Navigation</div></h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Info.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='info circle icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">School Information</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Roster.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='users icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">Team Roster</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Ratings.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='id badge icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">Player Ratings</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Depth.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='sitemap icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">Depth Chart</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Stats.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='chart bar icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">Player Stats</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "<div class='ui column'>"
        sLink = TeamList.Item(iTeam).GetTeamAbbrev & "_Schedule.html"
        sHead = sHead & "<h4 class='ui header'>" & _
            "<i class='calendar icon'></i>" & _
            "<div class='content'>" & _
            "<a style='color:" & tColor & "'; href=" & sLink & ">Team Schedule</a>" & _
            "</div>" & _
            "</h4>"
        sHead = sHead & "</div>"
        sHead = sHead & "</div>"
        PrintLine(4, sHead)

        ' OutputPlayerRatings produces the ratings body while file number 4 is still open, so its
        ' output falls between the navigation bar and the footer.
        OutputPlayerRatings(iTeam)

        PrintLine(4, "<br><table width='100%'>")
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='CynoNo' href='http://www.cynono.com'>http: //www.cynono.com</a></td></tr>")
        PrintLine(4, "</table>")
        PrintLine(4, "")

        PrintLine(4, "</body>")
        PrintLine(4, "")
        PrintLine(4, "</html>")

        ' Closing file number 4 finishes the ratings page and lets the next report open the same
        ' number.
        FileClose(4)

    End Sub
End Module
