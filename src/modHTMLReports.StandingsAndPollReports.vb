' Writes HTML report pages into the current save's folder: one standings page per conference and
' one page of polls and rankings. Both subs build the output folder from the application
' directory, the save name and sPath, create it if missing, and open file number 4 for output.
' They then write the page head, any custom text, a grid body and a footer, and close the file.
' The standings sub hands each conference's table to DoConference, while the poll sub builds its
' own lists. Both use file number 4 and the module-level fileReader, so they cannot run at the
' same time.
Partial Module modHTMLReports

    ''' <summary>
    ''' Writes one page per conference, named from its abbreviation with spaces turned into
    ''' underscores plus "_Standings.html". Because the three parameters are ByRef, the defaults
    ''' filled in for the first conference that gets a page are written back to the caller's
    ''' variables and reused for later conferences. If no conference qualifies, those variables stay
    ''' empty.
    ''' </summary>
    Public Sub CreateStandingsReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")

        Dim conf_index As Integer
        Dim i As Integer
        Dim bDoConf As Boolean

        For conf_index = 1 To ConferenceList.Count

            ' With bDoHumanOnly set, a conference gets a page only if at least one of its teams is
            ' human-owned. The scan keeps going after a match, but nothing resets the flag to
            ' False. Without the option, every conference gets a page.
            If bDoHumanOnly Then
                bDoConf = False
                For i = 1 To ConferenceList.Item(conf_index).NumTeams
                    If TeamList.Item(ConferenceList.Item(conf_index).GetTeams(i)).HumanOwned = True Then bDoConf = True
                Next
            Else
                bDoConf = True
            End If

            If bDoConf = True Then
                ' create standings report file for selected conference
                If sPath = "" Then
                    sPath = "\HTML\"
                End If
                If sLogo = "" Then
                    sLogo = League.GetLogoPath
                End If
                If sImage = "" Then
                    sImage = "../../../HTML/images/"
                End If
                ' The file name is appended straight after sPath, so a caller's sPath needs
                ' leading and trailing backslashes like the default "\HTML\".
                If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath) Then
                    MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath)
                End If
                ' OpenMode.Output replaces any existing file of the same name, so each run
                ' overwrites the previous page. File number 4 stays open until FileClose below.
                FileOpen(4, (My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath & Replace(ConferenceList.Item(conf_index).GetConfAbbrev, " ", "_") & "_Standings.html"), OpenMode.Output)

                PrintLine(4, "<html>")
                PrintLine(4, "<head>")
                PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
                PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
                PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
                PrintLine(4, "<meta name='viewport' content='width=device-width, initial-scale=1.0'>")
                PrintLine(4, "<link rel ='stylesheet' href='/styles/custom.css'>")
                PrintLine(4, "<title>" & League.SeasonID & " " & ConferenceList.Item(conf_index).GetConfName & " Standings</title>")
                PrintLine(4, "<style>")
                PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
                PrintLine(4, "a:hover {color:#999999; !important;}")
                PrintLine(4, "</style>")
                PrintLine(4, "</head>")
                PrintLine(4, "<body style='background-color:#F6F6F6'>")
                PrintLine(4, "<font face='Roboto'>")

                ' If the save has Website\custom\custom.txt, its whole text is copied verbatim
                ' into the page right after the body opens. It passes through the module-level
                ' fileReader.
                If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt") Then
                    fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt")
                    PrintLine(4, fileReader)
                End If

                PrintLine(4, "<div class='ui three column grid'>")
                PrintLine(4, "<div class='ui column' style='width:15%'>")
                PrintLine(4, "</div>")
                PrintLine(4, "<div class='ui column' style='width:70%; background-color:white'>")
                PrintLine(4, "<h2><font face='Roboto'>" & League.SeasonID & " " & ConferenceList.Item(conf_index).GetConfName & " Standings</font></h2>")
                ' DoConference is called while file 4 is still open, between the heading and the
                ' footer table.
                DoConference(conf_index)
                PrintLine(4, "<br><table width='100%'>")
                PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='Northgate Games' href='http://www.northgategames.example'>http: //www.northgategames.example</a></td></tr>")
                PrintLine(4, "</table>")
                PrintLine(4, "</div>")
                PrintLine(4, "<div class='ui column' style='width:15%'>")
                PrintLine(4, "</div>")
                PrintLine(4, "</div>")

                PrintLine(4)
                PrintLine(4, "</body>")
                PrintLine(4)
                PrintLine(4, "</html>")

                ' Closing here, inside the loop, frees file number 4 for the next conference's
                ' FileOpen.
                FileClose(4)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes a single Polls.html with three columns: the media poll, the coaches poll and the full
    ''' NET list. It applies the same ByRef defaults and the same sPath form as the standings sub.
    ''' </summary>
    Public Sub CreatePollReport(Optional ByRef sPath As String = "", Optional ByRef sImage As String = "", Optional ByRef sLogo As String = "")

        Dim i As Integer
        Dim j As Integer
        Dim sWL As String
        ' Both arrays are filled from index 1, so they have room for 363 teams.
        Dim rank(363) As Object
        Dim TeamID(363) As Integer
        Dim oTemp As Object
        Dim iTemp As Integer

        ' create rankings report file

        If sPath = "" Then
            sPath = "\HTML\"
        End If
        If sLogo = "" Then
            sLogo = League.GetLogoPath
        End If
        If sImage = "" Then
            sImage = "../../../HTML/images/"
        End If
        If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath) Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath)
        End If
        FileOpen(4, (My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & sPath & "Polls.html"), OpenMode.Output)

        PrintLine(4, "<html>")
        PrintLine(4, "<head>")
        PrintLine(4, "<script type = 'text/javascript' src='https://code.jquery.com/jquery-3.5.1.min.js'></script>")
        PrintLine(4, "<link rel ='stylesheet' href='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.css'>")
        PrintLine(4, "<script src='https://cdnjs.cloudflare.com/ajax/libs/fomantic-ui/2.8.7/semantic.min.js'></script>")
        PrintLine(4, "<meta name='viewport' content='width=device-width, initial-scale=1.0'>")
        PrintLine(4, "<link rel ='stylesheet' href='/styles/custom.css'>")
        PrintLine(4, "<title>" & League.SeasonID & " Polls & Rankings</title>")
        PrintLine(4, "<style>")
        PrintLine(4, "a:link, a:visited {color:#333333; !important;}")
        PrintLine(4, "a:hover {color:#999999; !important;}")
        PrintLine(4, "</style>")
        PrintLine(4, "</head>")
        PrintLine(4, "<body style='background-color:#F6F6F6'>")
        PrintLine(4, "<font face='Roboto'>")

        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt") Then
            fileReader = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\Website\custom\custom.txt")
            PrintLine(4, fileReader)
        End If

        PrintLine(4, "<div class='ui three column grid'>")
        PrintLine(4, "<div class='ui column'>")
        PrintLine(4, "<h2><font face='Roboto'> MEDIA POLL</font></h2>")

        PrintLine(4, "<div id='mediapoll'>")
        PrintLine(4, "<div class='ui ordered list'>")
        For i = 1 To 25
            ' Column 1 of GetAPPoll gives the team at position i. Column 2 is then searched for
            ' the same TeamID, and the position found there is what the movement marker compares
            ' against.
            Dim t As clsTeam = TeamList.Item(League.GetAPPoll(i, 1))
            ' ii starts at 26, one past the 25 positions, so a team missing from column 2 counts
            ' as coming from 26. For example, a team at position 20 shows "up 6".
            Dim ii As Integer = 26
            For j = 1 To 25
                If League.GetAPPoll(j, 2) = t.TeamID Then
                    sWL = j
                    ii = j
                    ' Setting j to 25 makes Next step it to 26, which ends the search at the first
                    ' match.
                    j = 25
                End If
            Next
            Dim sMovement = ""
            ' Movement appears only once GameDate is 204 or later. For example, position 3 with ii
            ' = 7 gives a green up caret showing 4, position 9 with ii = 5 gives a red down caret
            ' showing 4, and equal positions show nothing.
            If League.GameDate >= 204 Then
                If i < ii Then
                    sMovement = "<i class='caret square up green icon' style='display:inline;'>&nbsp;" & (ii - i) & "</i>"
                ElseIf i > ii Then
                    sMovement = "<i class='caret square down red icon' style='display:inline;'>&nbsp;" & i - ii & "</i>"
                Else
                    sMovement = ""
                End If
            Else
                sMovement = ""
            End If

            ' Each entry shows the logo (sLogo followed by the team's logo path), a team-link
            ' anchor carrying the TeamID as an attribute, and the overall and conference records.
            PrintLine(4, "<div class='item'>&nbsp;&nbsp;<img src='" & sLogo & t.GetLogoPath & "' height='22px' width='22px'>&nbsp;&nbsp;<a teamID = " & t.TeamID & " class ='team-link' style='text-decoration:none; color:#545661'>" & t.GetSchoolName & " " & t.GetMascotName & "</a> (" & t.Wins & "-" & t.Losses & ", " & t.ConfWins & "-" & t.ConfLosses & ")" & "&nbsp;&nbsp;" & sMovement & "</div>")
            t = Nothing
        Next
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")

        PrintLine(4, "<div class='ui column'>")
        PrintLine(4, "<h2><font face='Roboto'> COACHES POLL</font></h2>")

        PrintLine(4, "<div id='coachespoll'>")
        PrintLine(4, "<div class='ui ordered list'>")
        For i = 1 To 25
            ' Mirrors the media-poll loop using GetWSPoll, with the same search, the same 26
            ' default and the same GameDate gate.
            Dim t As clsTeam = TeamList.Item(League.GetWSPoll(i, 1))
            Dim ii As Integer = 26
            For j = 1 To 25
                If League.GetWSPoll(j, 2) = t.TeamID Then
                    sWL = j
                    ii = j
                    j = 25
                End If
            Next
            Dim sMovement = ""
            If League.GameDate >= 204 Then
                If i < ii Then
                    sMovement = "<i class='caret square up green icon' style='display:inline;'>&nbsp;" & (ii - i) & "</i>"
                ElseIf i > ii Then
                    sMovement = "<i class='caret square down red icon' style='display:inline;'>&nbsp;" & i - ii & "</i>"
                Else
                    sMovement = ""
                End If
            Else
                sMovement = ""
            End If
            PrintLine(4, "<div class='item'>&nbsp;&nbsp;<img src='" & sLogo & t.GetLogoPath & "' height='22px' width='22px'>&nbsp;&nbsp;<a teamID = " & t.TeamID & " class ='team-link' style='text-decoration:none; color:#545661'>" & t.GetSchoolName & " " & t.GetMascotName & "</a> (" & t.Wins & "-" & t.Losses & ", " & t.ConfWins & "-" & t.ConfLosses & ")" & "&nbsp;&nbsp;" & sMovement & "</div>")
            t = Nothing
        Next
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")

        PrintLine(4, "<div Class='ui column'>")
        PrintLine(4, "<h2><font face='Roboto'> NET RANKINGS</font></h2>")
        PrintLine(4, "<div id='rpipoll' style='overflow-y: scroll; height:790px;'>")
        PrintLine(4, "<div class='ui ordered list'>")

        ' sort by rank
        For i = 1 To TeamList.Count
            ' rank holds RPI values typed as Object, so the comparison in the sort is late-bound
            ' on whatever type RPI returns.
            rank(i) = TeamList.Item(i).RPI
            TeamID(i) = TeamList.Item(i).TeamID
        Next i
        ' Bubble sort into descending RPI order. It makes Count passes over Count-1 adjacent pairs
        ' and swaps whenever the left value is smaller, moving the TeamID along with it so both
        ' arrays stay aligned. For example, 0.52 followed by 0.61 gets swapped so the 0.61 team
        ' lists first, while equal values keep their order.
        For i = 1 To TeamList.Count
            For j = 1 To TeamList.Count - 1
                If rank(j) < rank(j + 1) Then
                    oTemp = rank(j)
                    rank(j) = rank(j + 1)
                    rank(j + 1) = oTemp
                    iTemp = TeamID(j)
                    TeamID(j) = TeamID(j + 1)
                    TeamID(j + 1) = iTemp
                End If
            Next j
        Next i
        For i = 1 To TeamList.Count
            ' TeamID(i) is used as the key into TeamList, the same way the poll loops look teams
            ' up by ID.
            Dim t As clsTeam = TeamList.Item(TeamID(i))
            Dim s As String
            ' A team with a positive Rank gets a blue "#rank" badge before its name. A Rank of
            ' zero or less shows only the link.
            If t.Rank > 0 Then
                s = "<sup><a class='ui blue circular mini label'>#" & t.Rank & "</a></sup> <a teamID = " & t.TeamID & " class ='team-link' style='text-decoration:none; color:#545661'>" & t.GetSchoolName & " " & t.GetMascotName & "</a>"
            Else
                s = "<a teamID = " & t.TeamID & " class ='team-link' style='text-decoration:none; color:#545661'>" & t.GetSchoolName & " " & t.GetMascotName & "</a>"
            End If
            ' From position 100 onward, two extra non-breaking spaces go before the logo.
            If i < 100 Then
                PrintLine(4, "<div class='item'>&nbsp;&nbsp;<img src='" & sLogo & t.GetLogoPath & "' height='22px' width='22px'>&nbsp;&nbsp;" & s & " (" & t.Wins & "-" & t.Losses & ", " & t.ConfWins & "-" & t.ConfLosses & ")</div>")
            Else
                PrintLine(4, "<div class='item'>&nbsp;&nbsp;&nbsp;&nbsp;<img src='" & sLogo & t.GetLogoPath & "' height='22px' width='22px'>&nbsp;&nbsp;" & s & " (" & t.Wins & "-" & t.Losses & ", " & t.ConfWins & "-" & t.ConfLosses & ")</div>")
            End If
            t = Nothing
        Next
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")
        PrintLine(4, "<br><table width='100%'>")
        PrintLine(4, "<tr><td style = 'text-align: center; font-weight: bold; padding-top: 15px;'> Powered by Draft Day Sports: College Basketball | <a alt='Northgate Games' href='http://www.northgategames.example'>http: //www.northgategames.example</a></td></tr>")
        PrintLine(4, "</table>")
        PrintLine(4, "</div>")
        PrintLine(4, "<div class='ui column' style='width:15%'>")
        PrintLine(4, "</div>")
        PrintLine(4, "</div>")

        PrintLine(4)
        PrintLine(4, "</body>")
        PrintLine(4)
        PrintLine(4, "</html>")

        ' Closing file 4 finishes the page and frees the file number for the next report.
        FileClose(4)

    End Sub

End Module
