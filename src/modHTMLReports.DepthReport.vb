' Writes one team's depth chart page as a standalone HTML file in the current save's folder,
' printing it top to bottom on file number 4. CreateTeamDepthReport opens the file and prints the
' head and any custom markup. It then prints a banner in the team's color with record and per-game
' averages and a navigation row of links to the team's other pages. It calls OutputDepthChart and
' OutputInjuries, then prints the footer and closes the file. Because the page is written strictly
' in sequence, the place of those two calls in the page is fixed by call order alone.
Option Strict Off
Option Explicit On

Imports EVVITO.modGlobals
Imports System.Data.SQLite
Imports System.IO.File
Imports System.IO
Imports System.Drawing

Partial Module modHTMLReports

    ''' <summary>
    ''' Defaults are filled by assigning to the ByRef optional parameters, so a caller that passes
    ''' its own empty string variable gets the default written back into that variable.
    ''' </summary>
    Public Sub CreateTeamDepthReport(ByRef iTeam As Integer, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "", Optional ByRef sBanner As String = "")
        Dim sRecord As String
        Dim sTeamName As String
        Dim sRank As String
        Dim sString As String
        Dim sStat As String
        Dim sHTML As String
        Dim sColor As String
        Dim sStreak As String
        Dim dPPG As Double, dOPPG As Double, dAPG As Double, dRPG As Double

        If sLogo = "" Then
            sLogo = League.GetLogoPath
        End If

        ' sPath is placed directly between the save name and the file name, so a custom value
        ' needs leading and trailing backslashes like the default.
        If sPath = "" Then
            sPath = "\HTML\"
        End If

        If sImage = "" Then
            sImage = "../../../HTML/images/"
        End If

        ' The output folder is created on first use because FileOpen below needs it; Output mode
        ' then replaces any earlier page of the same name.
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath) Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath)
        End If

        ' File number 4 is used by every PrintLine in this method until the FileClose at the end.
        ' The name, team abbreviation plus _Depth.html, matches the Depth Chart link built in the
        ' navigation row.
        FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath & TeamList.Item(iTeam).GetTeamAbbrev & "_Depth.html", OpenMode.Output)

        PrintLine(4, "<html>")

        PrintLine(4, "<head>")

        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")

        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")

        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")

        PrintLine(4, "<meta name='viewport' content='width=device-width, initial-scale=1.0'>")

        PrintLine(4, "<link rel ='stylesheet' href='/styles/custom.css'>")

        PrintLine(4, "<title>" & League.SeasonID & " " & TeamList.Item(iTeam).GetSchoolName & " Depth Chart</title>")

        PrintLine(4, "<style>")

        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")

        PrintLine(4, "a:hover {color:#999999; !important;}")

        PrintLine(4, "</style>")

        PrintLine(4, "</head>")

        PrintLine(4, "<body style='background-color:white'>")

        PrintLine(4, "<font face='Roboto'>")

        ' Per-save custom markup is copied verbatim into the body, after the font tag and before
        ' the banner, so it appears at the top of the page.
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\Website\custom\custom.txt") Then
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\Website\custom\custom.txt")
            PrintLine(4, fileReader)
        End If

        PrintLine(4, "<div class='ui one column grid'>")

        PrintLine(4, "<div class='column' style='width:100%;'>")

        With TeamList.Item(iTeam)

            ' PrimeColor is read as an OLE color, which keeps red in the lowest byte, so a stored
            ' value of 255 renders as pure red. The resulting HTML color string also tints the
            ' navigation links.
            sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.PrimeColor))

            ' Overall record with the conference record in parentheses, e.g. 20 wins, 8 losses, 11
            ' and 5 in conference gives "20-8 (11-5)".
            sRecord = CStr(.Wins) & "-" & CStr(.Losses) & " (" & CStr(.ConfWins) & "-" & CStr(.ConfLosses) & ")"

            ' A rank of zero or below counts as unranked and adds no prefix; rank 5 gives "#5 "
            ' ahead of the school name.
            If .Rank > 0 Then
                sRank = "#" & CStr(.Rank) & " "
            Else
                sRank = ""
            End If

            ' The ".000" format drops the leading zero and rounds to three places, so RPIRank 12
            ' with RPI 0.6234 shows "12 (.623)" under the NET Rank label.
            sString = CStr(.RPIRank) & " (" & Format(.RPI, ".000") & ")"

            ' Team stats are looked up by TeamID, while TeamList is indexed by iTeam. The
            ' games-played check avoids dividing by zero before a team has played, when every
            ' average shows 0.0 and the streak shows "-".
            If TeamStatsList.Item(.TeamID).TeamG > 0 Then
                dPPG = CType(TeamStatsList.Item(.TeamID).TeamPoints / TeamStatsList.Item(.TeamID).TeamG, Double)
                dOPPG = CType(TeamStatsList.Item(.TeamID).OpponentPoints / TeamStatsList.Item(.TeamID).TeamG, Double)
                dAPG = CType(TeamStatsList.Item(.TeamID).TeamAssists / TeamStatsList.Item(.TeamID).TeamG, Double)
                ' Rebounds per game add offensive and defensive boards before dividing, e.g. 200
                ' plus 500 over 20 games gives 35.0.
                dRPG = CType((TeamStatsList.Item(.TeamID).TeamOffRebounds + TeamStatsList.Item(.TeamID).TeamDefRebounds) / TeamStatsList.Item(.TeamID).TeamG, Double)
                sStreak = GetStreak(.TeamID)
            Else
                dPPG = 0
                dOPPG = 0
                dAPG = 0
                dRPG = 0
                sStreak = "-"
            End If

            ' The banner fades from the solid team color on the left to half-transparent black on
            ' the right.
            sHTML = "<div class='column' style='padding:0px !important; height:100%: width:100%; background-color:" & sColor & "; background-image: linear-gradient(to right, " & sColor & " , rgba(0,0,0,0.5));'>"

            sHTML = sHTML & "<div class='ui two column grid'>"

            ' sLogo is a folder prefix joined directly to the team's own logo path, so it should
            ' end with a separator.
            sHTML = sHTML & "<div class='column' style='width:6%'><img class='ui image' src='" & sLogo & .GetLogoPath & "' style='height:auto; width:100%; max-width:90px'></div>"

            sHTML = sHTML & "<div class='column' style='width:94%; margin-top:15px'>"

            sHTML = sHTML & "<font color='white' size='36pt'><b>" & sRank & UCase(.GetSchoolName) & "</b> " & UCase(.GetMascotName) & "</font>"

            sHTML = sHTML & "<div class='ui divider'></div>"

            sHTML = sHTML & "<div class='ui eight column grid'>"

            ' The eight banner column widths add up to 100 percent: 32 for the conference, 15 for
            ' the record, 8 each for streak, PPG, OPPG, APG and RPG, and 13 for the NET rank.
            sHTML = sHTML & "<div class='column' style='width:32%'>"
            ' Spaces in the conference abbreviation become underscores because the href is
            ' unquoted and also builds the standings file name, e.g. "A B" links to
            ' A_B_Standings.html.
            sHTML = sHTML & "<div class='ui mini horizontal statistic'><div class='value'><a style='color:white'; href=" & Strings.Replace(ConferenceList.Item(.ConferenceID).GetConfAbbrev, " ", "_") & "_Standings.html>" & ConferenceList.Item(.ConferenceID).GetConfName & "</a></div><div class='label' style='color:white'></div></div></div>"
            sHTML = sHTML & "<div class='column' style='width:15%'>"
            sHTML = sHTML & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sRecord & "</div><div class='label' style='color:white'>Record</div></div></div>"
            sHTML = sHTML & "<div class='column' style='width:8%'>"
            sHTML = sHTML & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sStreak & "</div><div class='label' style='color:white'>Streak</div></div></div>"
            sHTML = sHTML & "<div class='column' style='width:8%'>"
            sHTML = sHTML & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dPPG, "0.0") & "</div><div class='label' style='color:white'>PPG</div></div></div>"
            sHTML = sHTML & "<div class='column' style='width:8%'>"
            sHTML = sHTML & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dOPPG, "0.0") & "</div><div class='label' style='color:white'>OPPG</div></div></div>"
            sHTML = sHTML & "<div class='column' style='width:8%'>"
            sHTML = sHTML & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dAPG, "0.0") & "</div><div class='label' style='color:white'>APG</div></div></div>"
            sHTML = sHTML & "<div class='column' style='width:8%'>"
            sHTML = sHTML & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & Format(dRPG, "0.0") & "</div><div class='label' style='color:white'>RPG</div></div></div>"
            sHTML = sHTML & "<div class='column' style='width:13%'>"
            sHTML = sHTML & "<div class='ui mini horizontal statistic'><div class='value' style='color:white'>" & sString & "</div><div class='label' style='color:white'>NET Rank</div></div></div>"
            sHTML = sHTML & "</div>"

            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"

            sHTML = sHTML & "</div>"

        End With

        PrintLine(4, sHTML)

        PrintLine(4, "</div>")

        PrintLine(4, "</div>")

        ' The navigation row has seven columns: a label, then six relative links. Each link shares
        ' this page's abbreviation prefix, so the sibling pages are expected in the same folder.
        sStat = "<br><div class='ui seven column grid' style='margin-top:1px'>"

        sStat = sStat & "<div class='ui column'>"
        sStat = sStat & "<h4 class='ui header'><i class='compass icon'></i><div class='content'>Team Navigation</div></h4>"
        sStat = sStat & "</div>"

        sStat = sStat & "<div class='ui column'>"
        sTeamName = TeamList.Item(iTeam).GetTeamAbbrev & "_Info.html"
        sStat = sStat & "<h4 class='ui header'><i class='info circle icon'></i><div class='content'><a style='color:" & sColor & "'; href=" & sTeamName & ">School Information</a></div></h4>"
        sStat = sStat & "</div>"

        sStat = sStat & "<div class='ui column'>"
        sTeamName = TeamList.Item(iTeam).GetTeamAbbrev & "_Roster.html"
        sStat = sStat & "<h4 class='ui header'><i class='users icon'></i><div class='content'><a style='color:" & sColor & "'; href=" & sTeamName & ">Team Roster</a></div></h4>"
        sStat = sStat & "</div>"

        sStat = sStat & "<div class='ui column'>"
        sTeamName = TeamList.Item(iTeam).GetTeamAbbrev & "_Ratings.html"
        sStat = sStat & "<h4 class='ui header'><i class='id badge icon'></i><div class='content'><a style='color:" & sColor & "'; href=" & sTeamName & ">Player Ratings</a></div></h4>"
        sStat = sStat & "</div>"

        sStat = sStat & "<div class='ui column'>"
        ' This page links to itself so the navigation row looks the same on every team page.
        sTeamName = TeamList.Item(iTeam).GetTeamAbbrev & "_Depth.html"
        sStat = sStat & "<h4 class='ui header'><i class='sitemap icon'></i><div class='content'><a style='color:" & sColor & "'; href=" & sTeamName & ">Depth Chart</a></div></h4>"
        sStat = sStat & "</div>"

        sStat = sStat & "<div class='ui column'>"
        sTeamName = TeamList.Item(iTeam).GetTeamAbbrev & "_Stats.html"
        sStat = sStat & "<h4 class='ui header'><i class='chart bar icon'></i><div class='content'><a style='color:" & sColor & "'; href=" & sTeamName & ">Player Stats</a></div></h4>"
        sStat = sStat & "</div>"

        sStat = sStat & "<div class='ui column'>"
        sTeamName = TeamList.Item(iTeam).GetTeamAbbrev & "_Schedule.html"
        sStat = sStat & "<h4 class='ui header'><i class='calendar icon'></i><div class='content'><a style='color:" & sColor & "'; href=" & sTeamName & ">Team Schedule</a></div></h4>"

        sStat = sStat & "</div>"

        sStat = sStat & "</div>"

        PrintLine(4, sStat)

        ' These run after the navigation row and before the footer, so anything they add to the
        ' open file lands between the two.
        OutputDepthChart(iTeam)

        OutputInjuries(iTeam)

        PrintLine(4, "<br><table width='100%'>")
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='Example Game Studio' href='http://www.examplegamestudio.example'>http: //www.examplegamestudio.example</a></td></tr>")
        PrintLine(4, "</table>")
        PrintLine(4)
        PrintLine(4, "</body>")

        PrintLine(4)

        PrintLine(4, "</html>")

        ' Closing file number 4 flushes the page to disk and frees the number for the next report.
        FileClose(4)

    End Sub

End Module
