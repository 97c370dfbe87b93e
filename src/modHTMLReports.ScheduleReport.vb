' Writes one HTML schedule page for the current save, with one table per schedule day that has
' games, and writes box scores for recent played games along the way. Player, team and schedule
' data come from the shared lists ScheduleList, PlayerList and TeamList. League supplies the save
' name, season and logo path. Output goes through the legacy file number 4, which is opened before
' the page is written and closed in a Finally block. The custom include is read into the
' module-level fileReader.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.IO
Imports System.Text
Partial Module modHTMLReports

    ''' <summary>
    ''' All three parameters are ByRef, so the defaults filled in below are written back to the
    ''' caller's variables. sPath is a folder path relative to the save folder, sImage is passed on
    ''' to CreateBoxScore, and sLogo is put in front of each team's logo file name.
    ''' </summary>
    Public Sub CreateScheduleReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")
        Dim sResult As String
        Dim lTeam2 As Integer
        Dim lTeam1 As Integer
        Dim sAssists As String
        Dim sHome As String
        Dim sPoints As String
        Dim sVisitor As String
        Dim sRebounds As String
        Dim i As Integer
        Dim s As Integer
        Dim schedText As New StringBuilder

        If sPath = "" Then sPath = "\HTML\"
        If sLogo = "" Then sLogo = League.GetLogoPath
        If sImage = "" Then sImage = "../../../HTML/images/"

        ' The folder is created only when it is missing, since MkDir raises an error on a folder
        ' that already exists.
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath) Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath)
        End If

        'SCHEDULE.html
        FileOpen(4, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath & "Schedule.html", OpenMode.Output)
        ' The Finally block closes file number 4 even if a lookup below throws, so the number is
        ' free for the next report. Rows written before the error remain in the file.
        Try

        'Start output of HTML file
        PrintLine(4, "<html>")
        PrintLine(4, "<head>")
        ' The page loads jQuery and the Fomantic UI script and stylesheet from public CDNs, so the
        ' table classes used below only render when those URLs can be reached.
        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(4, "<meta name='viewport' content='width=device-width, initial-scale=1.0'>")
        PrintLine(4, "<link rel ='stylesheet' href='/styles/custom.css'>")
        PrintLine(4, "<title>" & League.SeasonID & " Schedule</title>")
        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")
        PrintLine(4, "</head>")
        PrintLine(4, "<body style='background-color:#F6F6F6'>")
        PrintLine(4, "<font face='Roboto'>")

        'INSERT LEAGUE DEFINED CODE TO HELP WITH MENU AND LOGOS ETC.
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\Website\custom\custom.txt") = True Then
            ' The custom file is inserted verbatim into the page, so any markup it holds must be
            ' valid where it lands, right after the opening font tag.
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\Website\custom\custom.txt")
            PrintLine(4, fileReader)
        End If

        'put main body
        PrintLine(4, "<div class='ui three column grid'>")
        ' This is a three-column grid of 10%, 80% and 10% width, and all schedule tables go in the
        ' white middle column that this div opens.
        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "<div class='ui column' style='width:80%; background-color:white'>")
        PrintLine(4, "<h2><font face='Roboto'>" & League.SeasonID & " Schedule</font></h2>")

        ' Each value of s is one schedule day. A day whose list is empty gets no table at all.
        For s = 1 To 142
            ' A fresh builder for each day keeps one day's rows from carrying into the next table.
            schedText = New StringBuilder()
            If ScheduleList(s).Count > 0 Then
                PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
                schedText.Append("<thead><tr><th style='width:5%'>Date</th><th style='width:19%'>Away</th><th style='width:19%'>Home</th><th style='width:12%'>Result</th><th style='width:15%'>High Pts</th><th style='width:15%'>High Ast</th><th style='width:15%'>High Reb</th></tr></thead>")
                schedText.Append("<tbody>")
                ' The leader strings are cleared only once per day. Each played game sets all
                ' three before its row is built, so a stale value is never written.
                sPoints = ""
                sAssists = ""
                sRebounds = ""
                ' Items are read from index 1 up to Count, so each day's collection is treated as
                ' 1-based.
                For i = 1 To ScheduleList(s).Count
                    ' An unplayed game keeps "-" as its result.
                    sResult = "-"
                    With ScheduleList(s).Item(i)
                        ' A game counts as played only when HomeScore is above zero. The same test
                        ' picks the row form lower down.
                        If .HomeScore > 0 Then
                            'only output items past this date
                            If League.LastHTML = 338 Then League.LastHTML = 337
                            ' Box scores are written only for days near or after LastHTML. For
                            ' example, with LastHTML 300, day 104 passes (300 >= 300) but day 103
                            ' does not (299). The 338-to-337 change just above is written back to
                            ' League, so it persists after this method returns.
                            If s + 196 >= League.LastHTML Then
                                CreateBoxScore(s, CStr(.GameNo), sPath, sImage, "images/")
                            End If
                            ' The home leader wins only on a strictly higher count. On a tie the
                            ' visitor's player is shown.
                            If .HomeHighAssists > .VisitorHighAssists Then
                                ' Each leader cell links to the player's UniquePID page and shows
                                ' the first initial, the last name and the count, e.g. "J. Smith
                                ' 12".
                                sAssists = "<a href=" & CStr(PlayerList(ScheduleList(s).Item(i).HomeHighAssistsPlayer).UniquePID) & ".html>" & Trim(Mid(PlayerList(ScheduleList(s).Item(i).HomeHighAssistsPlayer).GetFirstName(), 1, 1)) & ". " & PlayerList(ScheduleList(s).Item(i).HomeHighAssistsPlayer).GetLastName() & "</a> " & ScheduleList(s).Item(i).HomeHighAssists
                            Else
                                sAssists = "<a href=" & PlayerList(ScheduleList(s).Item(i).VisitorHighAssistsPlayer).UniquePID & ".html>" & Trim(Mid(PlayerList(ScheduleList(s).Item(i).VisitorHighAssistsPlayer).GetFirstName(), 1, 1)) & ". " & PlayerList(ScheduleList(s).Item(i).VisitorHighAssistsPlayer).GetLastName() & "</a> " & ScheduleList(s).Item(i).VisitorHighAssists
                            End If
                            If .HomeHighPoints > .VisitorHighPoints Then
                                sPoints = "<a href=" & PlayerList(ScheduleList(s).Item(i).HomeHighPointsPlayer).UniquePID & ".html>" & Trim(Mid(PlayerList(ScheduleList(s).Item(i).HomeHighPointsPlayer).GetFirstName(), 1, 1)) & ". " & PlayerList(ScheduleList(s).Item(i).HomeHighPointsPlayer).GetLastName() & "</a> " & ScheduleList(s).Item(i).HomeHighPoints
                            Else
                                sPoints = "<a href=" & PlayerList(ScheduleList(s).Item(i).VisitorHighPointsPlayer).UniquePID & ".html>" & Trim(Mid(PlayerList(ScheduleList(s).Item(i).VisitorHighPointsPlayer).GetFirstName(), 1, 1)) & ". " & PlayerList(ScheduleList(s).Item(i).VisitorHighPointsPlayer).GetLastName() & "</a> " & ScheduleList(s).Item(i).VisitorHighPoints
                            End If
                            If .HomeHighRebounds > .VisitorHighRebounds Then
                                sRebounds = "<a href=" & PlayerList(ScheduleList(s).Item(i).HomeHighReboundsPlayer).UniquePID & ".html>" & Trim(Mid(PlayerList(ScheduleList(s).Item(i).HomeHighReboundsPlayer).GetFirstName(), 1, 1)) & ". " & PlayerList(ScheduleList(s).Item(i).HomeHighReboundsPlayer).GetLastName() & "</a> " & ScheduleList(s).Item(i).HomeHighRebounds
                            Else
                                sRebounds = "<a href=" & PlayerList(ScheduleList(s).Item(i).VisitorHighReboundsPlayer).UniquePID & ".html>" & Trim(Mid(PlayerList(ScheduleList(s).Item(i).VisitorHighReboundsPlayer).GetFirstName(), 1, 1)) & ". " & PlayerList(ScheduleList(s).Item(i).VisitorHighReboundsPlayer).GetLastName() & "</a> " & ScheduleList(s).Item(i).VisitorHighRebounds
                            End If
                            ' The score is shown visitor first. For example, visitor 72 and home
                            ' 68, with either OT count above zero, gives "72-68 OT". Then the
                            ' score is wrapped in a link to Game plus GameNo plus .html.
                            sResult = .VisitorScore & "-" & .HomeScore
                            If .HomeOT > 0 Or .VisitorOT > 0 Then
                                sResult = sResult & " OT"
                            End If
                            sResult = "<a href = Game" & CStr(.GameNo) & ".html>" & sResult & "</a>"
                        End If
                        ' A team index of zero means the opponent is not yet set, so "TBD" is
                        ' shown and lTeam1 is set to 0, which keeps the logo lookup below from
                        ' running.
                        If ScheduleList(s).Item(i).Visitor > 0 Then
                            ' Ranked teams get a prefix, e.g. rank 5 gives "#5 School Mascot". A
                            ' rank of zero or less shows no number.
                            If TeamList(ScheduleList(s).Item(i).Visitor).Rank > 0 Then
                                sVisitor = "#" & TeamList(ScheduleList(s).Item(i).Visitor).Rank & " " & TeamList(ScheduleList(s).Item(i).Visitor).GetSchoolName() & " " & TeamList(ScheduleList(s).Item(i).Visitor).getMascotName
                            Else
                                sVisitor = TeamList(ScheduleList(s).Item(i).Visitor).GetSchoolName() & " " & TeamList(ScheduleList(s).Item(i).Visitor).getMascotName
                            End If
                            lTeam1 = ScheduleList(s).Item(i).Visitor
                            sVisitor = "<a href=" & TeamList(ScheduleList(s).Item(i).Visitor).GetTeamAbbrev & "_Roster.html>" & sVisitor & "</a>"
                        Else
                            sVisitor = "TBD"
                            lTeam1 = 0
                        End If
                        ' The home side follows the same rules, filling lTeam2 for the logo
                        ' lookup.
                        If ScheduleList(s).Item(i).Home > 0 Then
                            If TeamList(ScheduleList(s).Item(i).Home).Rank > 0 Then
                                sHome = "#" & CStr(TeamList(ScheduleList(s).Item(i).Home).Rank) & " " & TeamList(ScheduleList(s).Item(i).Home).GetSchoolName() & " " & TeamList(ScheduleList(s).Item(i).Home).getMascotName
                            Else
                                sHome = TeamList(ScheduleList(s).Item(i).Home).GetSchoolName() & " " & TeamList(ScheduleList(s).Item(i).Home).getMascotName
                            End If
                            lTeam2 = ScheduleList(s).Item(i).Home
                            sHome = "<a href=" & TeamList(ScheduleList(s).Item(i).Home).GetTeamAbbrev & "_Roster.html>" & sHome & "</a>"
                        Else
                            sHome = "TBD"
                            lTeam2 = 0
                        End If
                        If .HomeScore > 0 Then
                            ' The home team is bolded only when its score is strictly higher.
                            ' Otherwise, ties included, the visitor is bolded.
                            If .HomeScore > .VisitorScore Then
                                'highlight the winning team
                                sHome = "<b>" & sHome & "</b>"
                            Else
                                sVisitor = "<b>" & sVisitor & "</b>"
                            End If
                            ' Column order is points (sPoints), assists (sAssists), rebounds (sRebounds),
                            ' which differs from the order the variables are filled in. The date
                            ' cell is GameDate + 196 passed through ConvertShortDate.
                            schedText.Append("<tr><td>" & ConvertShortDate(.GameDate + 196) & "</td><td><image src='" & sLogo & TeamList(lTeam1).GetLogoPath & "' height='20px' width='20px'> " & sVisitor & "</td><td><image src='" & sLogo & TeamList(lTeam2).GetLogoPath & "' height='20px' width='20px'> " & sHome & "</td><td data-label='Result'>" & sResult & "</td><td>" & sPoints & "</td><td>" & sAssists & "</td><td>" & sRebounds & "</td></tr>")
                        ElseIf lTeam1 > 0 And lTeam2 > 0 Then
                            ' This row is for an unplayed game with both teams known: logos and
                            ' links are shown, and all stat cells are "-".
                            schedText.Append("<tr><td>" & ConvertShortDate(.GameDate + 196) & "</td><td><image src='" & sLogo & TeamList(lTeam1).GetLogoPath & "' height='20px' width='20px'> " & sVisitor & "</td><td><image src='" & sLogo & TeamList(lTeam2).GetLogoPath & "' height='20px' width='20px'> " & sHome & "</td><td data-label='Result'>-</td><td>-</td><td>-</td><td>-</td></tr>")
                        Else
                            ' When either side is TBD, no logos are looked up and the team cells
                            ' hold plain text or links only.
                            schedText.Append("<tr><td>" & ConvertShortDate(.GameDate + 196) & "</td><td>" & sVisitor & "</td><td>" & sHome & "</td><td data-label='Result'>-</td><td>-</td><td>-</td><td>-</td></tr>")
                        End If
                    End With
                Next i
                schedText.Append("</tbody>")
                ' The whole day's table body is written in one PrintLine, after the table tag
                ' printed above.
                PrintLine(4, schedText.ToString)
                PrintLine(4, "</table>")
            End If
        Next s


        ' The footer table and the closing divs finish the middle column and the grid opened
        ' before the day loop.
        PrintLine(4, "<br><table width='100%'>")
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='Northwind Games' href='http://www.northwindgames.example'>http: //www.northwindgames.example</a></td></tr>")
        PrintLine(4, "</table>")
        PrintLine(4, "</div>")
        PrintLine(4, "<div class='ui column' style='width:10%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")
        'end body 

        PrintLine(4)
        PrintLine(4, "</body>")
        PrintLine(4)
        PrintLine(4, "</html>")

        Finally
        ' Closing here flushes the buffered output to Schedule.html.
        FileClose(4)
        End Try
    End Sub

End Module
