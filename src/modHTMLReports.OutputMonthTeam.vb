' Writes one month's block of a team's schedule as HTML table markup to file number 4, which the
' caller must already have open. The month number picks a span of consecutive day indexes in
' ScheduleList, and every game on those days that involves the team becomes one row. TeamList,
' PlayerList, HexRGB, ConvertShortDate and ShowTournamentName supply the colours, names, dates and
' tournament labels. Completed games, marked by a home score above zero, get a link to their game
' page, the final score and the game's leaders in points, rebounds and assists, while other games
' get dashes. Rows alternate between plain and grey backgrounds, counting only the rows actually
' written.
Partial Module modHTMLReports
    ''' <summary>
    ''' iMonth selects the month and iTeam the team whose games are listed; no parameter is assigned
    ''' inside the method, so passing them ByRef leaves the caller's variables unchanged.
    ''' </summary>
    Public Sub OutputMonthTeam(ByRef iMonth As Integer, ByRef sPath As String, ByRef sImage As String, ByRef iTeam As Integer)

        ' **************************************************************
        ' PURPOSE: Output Schedule Information
        '
        ' PARAMETERS: iMonth - Month being processed
        '             sPath - directory to store HTML files
        '             sImage - path to team image being displayed
        '             iTeam - team being processed
        '
        ' RETURNS: Nothing
        '
        ' **************************************************************
        Dim sMS As String
        Dim iX As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim iDate As Integer
        Dim iHSAssists As Integer, sHSAssists As String
        Dim iHSPoints As Integer, sHSPoints As String
        Dim iHSRebounds As Integer, sHSRebounds As String
        Dim sOpponent As String
        Dim sTeamName As String
        Dim sHTML As String

        ' Both strings start empty, so an iMonth outside 1 to 6, which matches no Case, writes an
        ' empty anchor and heading; j and i then stay at their default of zero, so the loop below
        ' scans only ScheduleList(0).
        sHTML = ""
        sMS = ""

        ' Determine Month Code and Month description
        Select Case iMonth
            ' Each case sets the anchor name, the heading text and the inclusive first (j) and
            ' last (i) day index of the month. The spans run back to back from day 1: November
            ' covers 18 days (1 to 18), December 31 (19 to 49) and February 28 (81 to 108). A game
            ' on day index 25, for example, is listed only when iMonth is 2.
            Case 1
                sHTML = "november"
                sMS = "November"
                j = 1
                i = 18
            Case 2
                sHTML = "december"
                sMS = "December"
                j = 19
                i = 49
            Case 3
                sHTML = "january"
                sMS = "January"
                j = 50
                i = 80
            Case 4
                sHTML = "february"
                sMS = "February"
                j = 81
                i = 108
            Case 5
                sHTML = "march"
                sMS = "March"
                j = 109
                i = 139
            ' April covers only day indexes 140 to 142, three days.
            Case 6
                sHTML = "april"
                sMS = "April"
                j = 140
                i = 142
        End Select

        ' Output Header Information
        PrintLine(4, "  <TABLE border=0 style=""border-collapse: collapse"" bordercolor=""#111111"" cellpadding=""2"">")
        PrintLine(4, "<tr>")
        PrintLine(4, "<td><p align=""left""><font face=""Verdana"" size=""2""></font></td>")
        PrintLine(4, "</tr>")
        PrintLine(4, "<TR>")
        PrintLine(4, "<TD>")
        ' The named anchor takes the lower-case month, such as december, so links elsewhere in the
        ' page can jump to this month's block by that name.
        PrintLine(4, "  <p align=""left""><b><font size=""2"" face=""Verdana""><a name=""" & sHTML & """></a>" & sMS & "</font></b></p>")

        ' ===================================================================================================================================================
        ' Output Individual Dates

        PrintLine(4, "      <TABLE border=0 cellpadding=""2"" style=""border-collapse: collapse"" bordercolor=""#111111"" align=""left"" width=""750"">")

        ' Header row: every cell uses the team's primary colour, converted by HexRGB, as its
        ' background with white text. The three leader headings span two columns each, one for the
        ' player name and one for the number.
        PrintLine(4, "        <TR>")
        PrintLine(4, "          <TD align=""left"" width=""74"" bgColor=" & HexRGB(TeamList(iTeam).PrimeColor) & ">")
        PrintLine(4, "          <b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Date</font></b></TD>")
        PrintLine(4, "          <TD align=""left"" width=""180"" bgColor=" & HexRGB(TeamList(iTeam).PrimeColor) & ">")
        PrintLine(4, "          <b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Game</font></b></TD>")
        PrintLine(4, "          <TD align=center width=""63"" bgColor=" & HexRGB(TeamList(iTeam).PrimeColor) & ">")
        PrintLine(4, "          <b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Result</font></b></TD>")
        PrintLine(4, "          <TD align=center width=""153"" bgColor=" & HexRGB(TeamList(iTeam).PrimeColor) & " colspan=""2"">")
        PrintLine(4, "          <p align=""left""><b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">")
        PrintLine(4, "          High Points</font></b></TD>")
        PrintLine(4, "          <TD align=center width=""176"" bgColor=" & HexRGB(TeamList(iTeam).PrimeColor) & " colspan=""2"">")
        PrintLine(4, "          <p align=""left""><b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">")
        PrintLine(4, "          High Rebounds</font></b></TD>")
        PrintLine(4, "          <TD align=center width=""149"" bgColor=" & HexRGB(TeamList(iTeam).PrimeColor) & " colspan=""2"">")
        PrintLine(4, "          <p align=""left""><b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">High")
        PrintLine(4, "          Assists</font></b></TD>")
        PrintLine(4, "          </TR>")

        ' iX counts rows written and starts at 1, so the first row of this month is treated as
        ' odd. It advances only for games that involve the team, so the striping alternates over
        ' listed rows rather than over schedule entries.
        iX = 1
        ' Days are visited in increasing order and games within a day in collection order from 1
        ' to Count, which fixes the order of the rows.
        For iDate = j To i
            With ScheduleList(iDate)
                For k = 1 To .Count
                    ' The leader names are cleared for each entry so one game never shows the
                    ' previous game's leaders. The matching numbers are not cleared, but they are
                    ' printed only on the completed-game path, where they are set first.
                    sHSAssists = ""
                    sHSPoints = ""
                    sHSRebounds = ""
                    With ScheduleList(iDate).Item(k)
                        ' Only games where the team is home or visitor produce a row; every other
                        ' entry for the day is skipped without touching iX.
                        If .Home = iTeam Or .Visitor = iTeam Then
                            ' A home score above zero marks the game as played; the same test
                            ' later chooses between the completed and future row layouts.
                            If .HomeScore > 0 Then
                                ' For each statistic the larger of the two teams' high marks wins,
                                ' and a tie goes to the visitor through the Else branch. With 8
                                ' home assists and 8 visitor assists, the visitor's assists leader
                                ' is shown with 8.
                                If .HomeHighAssists > .VisitorHighAssists Then
                                    iHSAssists = .HomeHighAssists
                                    sHSAssists = PlayerList.Item(.HomeHighAssistsPlayer).GetFirstName & " " & PlayerList.Item(.HomeHighAssistsPlayer).GetLastName
                                Else
                                    iHSAssists = .VisitorHighAssists
                                    sHSAssists = PlayerList.Item(.VisitorHighAssistsPlayer).GetFirstName & " " & PlayerList.Item(.VisitorHighAssistsPlayer).GetLastName
                                End If
                                If .HomeHighPoints > .VisitorHighPoints Then
                                    iHSPoints = .HomeHighPoints
                                    sHSPoints = PlayerList.Item(.HomeHighPointsPlayer).GetFirstName & " " & PlayerList.Item(.HomeHighPointsPlayer).GetLastName
                                Else
                                    iHSPoints = .VisitorHighPoints
                                    sHSPoints = PlayerList.Item(.VisitorHighPointsPlayer).GetFirstName & " " & PlayerList.Item(.VisitorHighPointsPlayer).GetLastName
                                End If
                                If .HomeHighRebounds > .VisitorHighRebounds Then
                                    iHSRebounds = .HomeHighRebounds
                                    sHSRebounds = PlayerList.Item(.HomeHighReboundsPlayer).GetFirstName & " " & PlayerList.Item(.HomeHighReboundsPlayer).GetLastName
                                Else
                                    iHSRebounds = .VisitorHighRebounds
                                    sHSRebounds = PlayerList.Item(.VisitorHighReboundsPlayer).GetFirstName & " " & PlayerList.Item(.VisitorHighReboundsPlayer).GetLastName
                                End If
                            End If
                            ' sTeamName ends up holding the visitor's label and sOpponent the home
                            ' team's, shown as "visitor @ home". Both stay empty when either team
                            ' index is zero or less.
                            sTeamName = ""
                            sOpponent = ""
                            If .Home > 0 And .Visitor > 0 Then
                                ' A rank above zero is prefixed as "#" and the number, so a
                                ' visitor ranked 5 reads "#5 " followed by the school name; a rank
                                ' of zero or below shows the plain name.
                                If .VisitorRank > 0 Then
                                    sTeamName = "#" & .VisitorRank & " " & TeamList.Item(.Visitor).GetSchoolName
                                Else
                                    sTeamName = TeamList.Item(.Visitor).GetSchoolName
                                End If
                                If .HomeRank > 0 Then
                                    sOpponent = "#" & .HomeRank & " " & TeamList.Item(.Home).GetSchoolName
                                Else
                                    sOpponent = TeamList.Item(.Home).GetSchoolName
                                End If
                                ' The tournament label goes only on the home side, in brackets
                                ' after its name.
                                If .Tournament Then
                                    sOpponent = sOpponent & " [" & ShowTournamentName(.TournamentNumber) & "]"
                                End If
                            End If

                            ' Odd rows take the page background, while even rows paint every cell
                            ' #C0C0C0. The two branches otherwise write the same cells, so a
                            ' change to one layout must be made in both.
                            If iX Mod 2 = 1 Then  ' Odd Row
                                PrintLine(4, "        <TR>")
                                PrintLine(4, "          <TD width=""74""><font face=""Verdana"" size=""1"">" & ConvertShortDate(iDate) & "</font></TD>")
                                If .HomeScore > 0 Then  ' Completed Game
                                    ' The winner's name is bolded. A higher home score bolds the
                                    ' home side, and any other completed result, including a tie,
                                    ' bolds the visitor.
                                    If .HomeScore > .VisitorScore Then  ' Home > Visitor
                                        ' The link target is built from the game number, so game
                                        ' 37 links to Game37.html.
                                        PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html""" & ">" & sTeamName & " @ <B>" & sOpponent & "</B></a></font></TD>")
                                    Else  ' Visitor > Home
                                        PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html""" & "><B>" & sTeamName & "</B> @ " & sOpponent & "</a></font></TD>")
                                    End If
                                    ' The result is written visitor score first, matching the
                                    ' "visitor @ home" order of the game cell: 71-68 when the
                                    ' visitor scored 71 and the home team 68.
                                    PrintLine(4, "          <TD width=""72"" align=""center""><font face=""Verdana"" size=""1"">" & .VisitorScore & "-" & .HomeScore & "</font></TD>")
                                    PrintLine(4, "          <TD width=""181""><font face=""Verdana"" size=""1"">" & sHSPoints & "</font></TD>")
                                    PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & iHSPoints & "</font></TD>")
                                    PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">" & sHSRebounds & "</font></TD>")
                                    PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & iHSRebounds & "</font></TD>")
                                    PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">" & sHSAssists & "</font></TD>")
                                    PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & iHSAssists & "</font></TD>")
                                Else  ' Future Game
                                    ' Unplayed games get no link and dashes in the text cells. The
                                    ' number cells are left empty, keeping the nine columns of the
                                    ' header.
                                    PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1"">" & sTeamName & " @ " & sOpponent & "</font></TD>")
                                    PrintLine(4, "          <TD width=""72"" align=""center""><font face=""Verdana"" size=""1"">-</font></TD>")
                                    PrintLine(4, "          <TD width=""181""><font face=""Verdana"" size=""1"">-</font></TD>")
                                    PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                                    PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">-</font></TD>")
                                    PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                                    PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">-</font></TD>")
                                    PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                                End If
                            Else  ' Even Row
                                ' These are the same cells as the odd branch, with the grey
                                ' background set on each cell; the row's own #808080 colour is
                                ' covered by its cells.
                                PrintLine(4, "        <TR bgColor=#808080>")
                                PrintLine(4, "          <TD width=""74"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & ConvertShortDate(iDate) & "</font></TD>")
                                If .HomeScore > 0 Then  ' Completed Game
                                    If .HomeScore > .VisitorScore Then  ' Home > Visitor
                                        PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html""" & ">" & sTeamName & " @ <B>" & sOpponent & "</B></a></font></TD>")
                                    Else  ' Visitor > Home
                                        PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html""" & "><B>" & sTeamName & "</B> @ " & sOpponent & "</a></font></TD>")
                                    End If
                                    PrintLine(4, "          <TD width=""72"" align=""center"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & .VisitorScore & "-" & .HomeScore & "</font></TD>")
                                    PrintLine(4, "          <TD width=""181"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHSPoints & "</font></TD>")
                                    PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & iHSPoints & "</font></TD>")
                                    PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHSRebounds & "</font></TD>")
                                    PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & iHSRebounds & "</font></TD>")
                                    PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHSAssists & "</font></TD>")
                                    PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & iHSAssists & "</font></TD>")
                                Else  ' Future Game
                                    PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sTeamName & " @ " & sOpponent & "</font></TD>")
                                    PrintLine(4, "          <TD width=""72"" align=""center"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                    PrintLine(4, "          <TD width=""181"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                    PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                                    PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                    PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                                    PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                                    PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                                End If
                            End If
                            ' The row is closed for both layouts before the counter moves on.
                            PrintLine(4, "          </TR>")
                            ' Incrementing here, inside the team check, is what keeps the stripes
                            ' tied to listed rows.
                            iX += 1
                        End If
                    End With
                Next k
            End With
        Next iDate
        ' Closes the inner table of game rows; the outer cell opened before the heading is still
        ' open at this point.
        PrintLine(4, "  </TABLE>")

        ' A spacer row follows the inner table, and the footer then closes the cell that holds it.
        PrintLine(4, "<tr>")
        PrintLine(4, "<td><p align=""left""><font face=""Verdana"" size=""2""></font></td>")
        PrintLine(4, "</tr>")

        ' ===================================================================================================================================================
        ' Footer Information
        PrintLine(4, "</TD>")
    End Sub
End Module
