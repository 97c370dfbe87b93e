' Builds the league's HTML report pages inside the current save's folder. CreateWebPages copies
' its five flags into module fields, then writes per-team pages under \Website\ followed by the
' league-wide schedule, standings, poll, headline and player pages. CreateBoxScore writes one
' game's page with a scoreboard header, the body from DoBoxScore and a footer. It reads bBS2 from
' the module fields, so CreateWebPages must run first in a session for its filter to apply.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Drawing

Partial Module modHTMLReports
    ''' <summary>
    ''' bBS1, bBS2 and bBS3 hold the first three flags passed to CreateWebPages; bBS2 limits box
    ''' scores to games involving a human-owned team, and bBS3 set to True suppresses the schedule
    ''' page.
    ''' </summary>
    Private bBS1 As Boolean
    Private bBS2 As Boolean
    Private bBS3 As Boolean
    Private bDoInd As Boolean
    Private bDoHumanOnly As Boolean
    ''' <summary>
    ''' Holds the text of the optional custom.txt file, which CreateBoxScore inserts into each box
    ''' score page.
    ''' </summary>
    Private fileReader As String
    Private intTeamID(50) As Integer
    Private intWins(50) As Integer
    Private intLosses(50) As Integer
    Private intWinPct(50) As Integer
    Private varGB(50) As Double
    Private iTiePoints(50) As Integer
    ''' <summary>
    ''' The flags are ByRef but only read here; each is copied into a module field so that other
    ''' report methods, including later calls to CreateBoxScore, see the same settings.
    ''' </summary>
    Public Sub CreateWebPages(ByRef b1 As Boolean, ByRef b2 As Boolean, ByRef b3 As Boolean, ByRef b4 As Boolean, ByRef b5 As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim Count As Integer = 1
        Dim iStart As Integer
        Dim iEnd As Integer
        Dim iLength As Integer
        Dim iPoint As Integer
        bBS1 = b1
        bBS2 = b2
        bBS3 = b3
        bDoInd = b4
        bDoHumanOnly = b5
        ' Game dates 197 to 338 map onto ScheduleList entries 1 to 142 through iPoint - 196, so
        ' date 200 reads ScheduleList(4); the scan starts just after League.LastHTML and counts
        ' scored games (HomeScore above 0) into Count.
        If (League.GameDate >= 197) And (League.GameDate <= 338) Then
            iStart = League.LastHTML + 1
            For iPoint = iStart To 338
                If iPoint < 197 Then
                Else
                    iLength = ScheduleList(iPoint - 196).Count
                    j = 1
                    Do While j <= iLength
                        With ScheduleList(iPoint - 196).Item(j)
                            If .HomeScore > 0 Then Count = Count + 1
                        End With
                        j = j + 1
                    Loop
                End If
            Next iPoint

        ElseIf League.GameDate > 338 Then
            ' Once the season is past date 338, a LastHTML already at or past 338 makes only date
            ' 338 be scanned again, so the index never runs past entry 142.
            If League.LastHTML >= 338 Then
                iStart = 338
            Else
                iStart = League.LastHTML + 1
            End If
            For iPoint = iStart To 338
                If iPoint < 197 Then
                Else
                    iLength = ScheduleList(iPoint - 196).Count
                    j = 1
                    Do While j <= iLength
                        With ScheduleList(iPoint - 196).Item(j)
                            If .HomeScore > 0 Then Count = Count + 1
                        End With
                        j = j + 1
                    Loop
                End If
            Next iPoint
        End If


        ' TeamList is 1-based here; every team gets its pages unless the human-only flag is set,
        ' in which case teams without HumanOwned are skipped.
        For i = 1 To TeamList.Count

            If bDoHumanOnly Then
                With TeamList.Item(i)
                    If .HumanOwned Then
                        ' The roster, ratings, depth, stats and info reports take the list
                        ' position i, while the schedule report takes the team's TeamID instead.
                        CreateTeamRosterReport(i, "\Website\", "images/", "images/", "images/")
                        CreateTeamRatingsReport(i, "\Website\", "images/", "images/", "images/")
                        CreateTeamDepthReport(i, "\Website\", "images/", "images/", "images/")
                        CreateTeamStatsReport(i, "\Website\", "images/", "images/", "images/")
                        CreateTeamInfoReport(i, "\Website\", "images/", "images/", "images/")
                        CreateTeamScheduleReport(.TeamID, "\Website\", "images/", "images/", "images/")
                    End If
                End With
            Else
                CreateTeamRosterReport(i, "\Website\", "images/", "images/", "images/")
                CreateTeamRatingsReport(i, "\Website\", "images/", "images/", "images/")
                CreateTeamDepthReport(i, "\Website\", "images/", "images/", "images/")
                CreateTeamStatsReport(i, "\Website\", "images/", "images/", "images/")
                CreateTeamInfoReport(i, "\Website\", "images/", "images/", "images/")
                CreateTeamScheduleReport(TeamList.Item(i).TeamID, "\Website\", "images/", "images/", "images/")
            End If
        Next

        ' The schedule page is written only when bBS3 is False and the game date is between 197
        ' and 339 inclusive.
        If bBS3 = False Then
            If League.GameDate >= 197 And League.GameDate <= 339 Then
                CreateScheduleReport("\Website\", "images/", "images/")

            End If

        End If

        ' A human-only run skips the standings page entirely, while the poll and headline pages
        ' are always rebuilt.
        If (Not bDoHumanOnly) Then
            CreateStandingsReport("\Website\", "images/", "images/")

        End If

        CreatePollReport("\Website\", "images/", "images/")

        CreateHeadlineReport("\Website\", "images/", "images/")

        ' Individual player pages are written only when the fourth flag was True.
        If bDoInd Then

            CreatePlayerReport("\Website\", "images/", "images/", "")
        End If

    End Sub

    ' createboxscore
    Public Sub CreateBoxScore(ByRef GameDate As Integer, ByRef GameID As String, Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")
        ' Empty arguments fall back to defaults, so a call with only a date and game number writes
        ' into the save's \HTML\ folder and takes logos from League.GetLogoPath.
        If sPath = "" Then sPath = "\HTML\"
        If sImage = "" Then sImage = "../../../HTML/images/"
        If sLogo = "" Then sLogo = League.GetLogoPath
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath) Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath)
        End If

        Dim i As Integer
        Dim j As Integer
        Dim iIdx As Integer
        Dim iVisitor As Integer
        Dim iAway As Integer
        Dim iHome As Integer
        Dim sAway As String = ""
        Dim sHome As String = ""

        ' File number 5 is opened before the game is found, so every exit path, including the
        ' filtered one below, must close it.
        FileOpen(5, My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath & "Game" & GameID & ".html", OpenMode.Output)

        ' The match is on GameNo, and GameDate indexes ScheduleList directly, without the 196
        ' offset used in CreateWebPages. If several entries share the number, the last one wins.
        For i = 1 To ScheduleList(GameDate).Count
            If ScheduleList(GameDate).Item(i).GameNo = GameID Then
                ' When only human games are wanted and neither side is human-owned, the
                ' half-written file is closed and deleted, leaving no page for that game.
                If bBS2 Then
                    If Not TeamList.Item(ScheduleList(GameDate).Item(i).Home).HumanOwned And Not TeamList.Item(ScheduleList(GameDate).Item(i).Visitor).HumanOwned Then
                        FileClose(5)
                        Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & sPath & "Game" & GameID & ".html")
                        Exit Sub
                    End If
                End If
                iIdx = i
                iAway = ScheduleList(GameDate).Item(i).VisitorScore
                iHome = ScheduleList(GameDate).Item(i).HomeScore
                j = ScheduleList(GameDate).Item(i).Home
                iVisitor = ScheduleList(GameDate).Item(i).Visitor
                ' A rank above zero prefixes the school name, so rank 5 gives "#5 " plus the
                ' school name. An unranked team shows the bare name.
                If (ScheduleList(GameDate).Item(i).VisitorRank > 0) Then
                    sAway = "#" & ScheduleList(GameDate).Item(i).VisitorRank & " " & TeamList.Item(iVisitor).GetSchoolName
                Else
                    sAway = TeamList.Item(iVisitor).GetSchoolName
                End If
                If (ScheduleList(GameDate).Item(i).HomeRank > 0) Then
                    sHome = "#" & ScheduleList(GameDate).Item(i).HomeRank & " " & TeamList.Item(j).GetSchoolName
                Else
                    sHome = TeamList.Item(j).GetSchoolName
                End If
            End If

        Next
        g_webUI.messagePumpAll(1)

        'write out the HTML used for the head section of the page
        PrintLine(5, "<html>")
        PrintLine(5, "<head>")
        PrintLine(5, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(5, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(5, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(5, "<meta name='viewport' content='width=device-width, initial-scale=1.0'>")
        PrintLine(5, "<link rel ='stylesheet' href='/styles/custom.css'>")
        ' The tab title pairs each abbreviation with its score, visitor first, for example "ABC -
        ' 70, XYZ - 65".
        PrintLine(5, "<title>" & TeamList.Item(iVisitor).GetTeamAbbrev & " - " & iAway & ", " & TeamList.Item(j).GetTeamAbbrev & " - " & iHome & "</title>")

        PrintLine(5, "<style>")
        PrintLine(5, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(5, "a:hover {color:#999999; !important;}")
        PrintLine(5, ".bsleft {text-align: left;}")
        PrintLine(5, "</style>")

        PrintLine(5, "</head>")
        PrintLine(5, "<body style='background-color:white'>")
        PrintLine(5, "<font face='Roboto'>")

        ' The custom file is always read from \Website\custom\, whatever sPath is, and its text is
        ' written verbatim into the body before the scoreboard.
        If fileExists(My.Application.Info.DirectoryPath + "\app\disk\saves\" + League.GetSaveName() + "\Website\custom\custom.txt") Then
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath + "\app\disk\saves\" + League.GetSaveName() + "\Website\custom\custom.txt")
            PrintLine(5, fileReader)
        End If

        'start of HTML for box score - scoreboard at the top of the page
        PrintLine(5, "<div class='ui one column grid'>")
        PrintLine(5, "<div class='column' style='width:100%;'>")
        PrintLine(5, "<div class='ui five column grid' style='padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>")

        Dim strVisitorColor As String
        Dim strHomeColor As String

        With ScheduleList(GameDate).Item(iIdx)
            ' PrimeColor is treated as an OLE color value and turned into an HTML color string for
            ' the team's background panels.
            strVisitorColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(TeamList.Item(.Visitor).PrimeColor)))
            strHomeColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(TeamList.Item(.Home).PrimeColor)))
            Dim sVisitorOT As String
            Dim sHomeOT As String
            ' H1, H2 and OT are handled as running totals, so each column shows the difference.
            ' With H1 30, H2 65 and OT 72, the columns read 30, 35 and 7. A zero OT total shows
            ' "-" for a game without overtime.
            If .VisitorOT = 0 Then
                sVisitorOT = "-"
            Else
                sVisitorOT = .VisitorOT - .VisitorH2
            End If

            If .HomeOT = 0 Then
                sHomeOT = "-"
            Else
                sHomeOT = .HomeOT - .HomeH2
            End If

            Dim strLine As String

            ' The scoreboard is built as one string of five grid columns: visitor logo, visitor
            ' name and score, a centre line score, home logo, and home name and score.
            strLine = "<div class='ui column' style='width:10%; background-color:" & strVisitorColor & "; padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
            strLine = strLine & "<img src='" & sLogo & TeamList.Item(.Visitor).GetLogoPath & "'; style='padding-left:5%; height:auto; width:100%; max-width:130px'>"
            strLine = strLine & "</div>"

            strLine = strLine & "<div class='ui column' style='width:27%; background-color:" & strVisitorColor & "'>"
            strLine = strLine & "<div align='right' style='padding-right:5%; padding-top:2%'><font size='6' face='Roboto' color='white'>" & sAway & " " & TeamList.Item(.Visitor).GetMascotName() & "</font><br><br><br><font size='10' color='white' face='League Spartan'>" & .VisitorScore & "</font></div>"
            strLine = strLine & "</div>"

            strLine = strLine & "<div class='ui column' style='width:26%'>"
            strLine = strLine & "<div class='ui column' align='center'>"
            strLine = strLine & "<label id= ''>Final Score</label>"
            strLine = strLine & "</div>"

            strLine = strLine & "<div class='ui seven column grid' style='padding-top:20px'>"
            strLine = strLine & "<div class='ui column'>"
            strLine = strLine & "</div>"
            strLine = strLine & "<div class='ui column'>"
            ' The centre grid's first data column labels the rows with the upper-cased
            ' abbreviations, visitor above home, matching the order of every score column after
            ' it.
            strLine = strLine & "<font size='2' face='League Spartan'> <br>" & UCase(TeamList.Item(.Visitor).GetTeamAbbrev) & "<br>" & UCase(TeamList.Item(.Home).GetTeamAbbrev) & "</font>"
            strLine = strLine & "</div>"
            strLine = strLine & "<div class='ui column' align='center'>"
            strLine = strLine & "<font size='2' face='League Spartan'>1<br>" & .VisitorH1 & "<br>" & .HomeH1 & "</font>"
            strLine = strLine & "</div>"
            strLine = strLine & "<div class='ui column' align='center'>"
            strLine = strLine & "<font size='2' face='League Spartan'>2<br>" & .VisitorH2 - .VisitorH1 & "<br>" & .HomeH2 - .HomeH1 & "</font>"
            strLine = strLine & "</div>"
            strLine = strLine & "<div class='ui column' align='center'>"
            strLine = strLine & "<font size='2' face='League Spartan'>OT<br>" & sVisitorOT & "<br>" & sHomeOT & "</font>"
            strLine = strLine & "</div>"
            strLine = strLine & "<div class='ui column' align='center'>"
            strLine = strLine & "<font size='2' face='League Spartan'>F<br>" & .VisitorScore & "<br>" & .HomeScore & "</font>"
            strLine = strLine & "</div>"
            strLine = strLine & "<div class='ui column'>"
            strLine = strLine & "</div>"
            strLine = strLine & "</div>"

            'Need to finish closing div tags
            strLine = strLine & "</div>"

            strLine = strLine & "<div class='ui column' style='width:10%; background-color:" & strHomeColor & ";  padding-left:0; padding-top:0; padding-right:0; padding-bottom:0'>"
            strLine = strLine & "<img src='" & sLogo & TeamList.Item(.Home).GetLogoPath & "'; style='padding-left:5%; height:auto; width:100%; max-width:130px'>"
            strLine = strLine & "</div>"

            strLine = strLine & "<div class='ui column' style='width:27%; background-color:" & strHomeColor & "'>"
            strLine = strLine & "<div align='right' style='padding-right:5%; padding-top:2%'><font size='6' = face='Roboto' color='white'>" & sHome & " " & TeamList.Item(.Home).GetMascotName() & "</font><br><br><br><font size='10' color='white' face='League Spartan'>" & .HomeScore & "</font></div>"
            strLine = strLine & "</div>"

            PrintLine(5, strLine)

        End With

        'end of HTML for box score - scoreboard at the top of the page
        PrintLine(5, "</div>")
        PrintLine(5, "<br/><b />")
        ' DoBoxScore is called while file 5 is still open and after the scoreboard, receiving the
        ' matched schedule position iIdx. Its output therefore lands between the header and the
        ' footer.
        DoBoxScore(GameDate, GameID, iIdx)

        'write out the end of the page
        PrintLine(5, "<br><table width='100%'>")
        ' The footer row is the same fixed text on every box score page.
        PrintLine(5, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='Hollow Pine Games' href='http://www.hollowpinegames.example'>http: //www.hollowpinegames.example</a></td></tr>")
        PrintLine(5, "</table>")
        PrintLine(5)
        PrintLine(5, "</body>")
        PrintLine(5)
        PrintLine(5, "</html>")

        'close this file
        FileClose(5)

    End Sub

End Module
