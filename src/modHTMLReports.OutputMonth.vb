' Writes one month of the season schedule as HTML rows to file number 4, looking up each game in
' ScheduleList and names in PlayerList and TeamList, and may call CreateBoxScore for recently
' played games. The same module also holds helpers: an in-place selection sort of Sort_Type
' records, a converter from a packed color integer to an HTML hex string, and a standings sorter.
' OrderTeams works in place on shared parallel arrays (intWins, intLosses, intWinPct, intTeamID,
' varGB, iTiePoints) that must stay aligned by index, and it uses slot 50 of each as swap space.
' File 4 must already be open for output before OutputMonth runs.
Option Explicit On

Imports EVVITO.modGlobals
Imports EVVITO.modUserTypes

Partial Module modHTMLReports

    ''' <summary>
    ''' Emits a month heading with an anchor, a header row, then one row per scheduled game across
    ''' the month's day range. Played games get a result, a link to their Game page and the high
    ''' scorer, rebounder and assister; unplayed games get dashes.
    ''' </summary>
    Public Sub OutputMonth(ByRef iMonth As Integer, ByRef sPath As String, ByRef sImage As String)
        'iMonth = {1...6}
        'output 1={Nov}, 2={Dec}, 3={Jan}, 4={Feb}, 5={Mar}, 6={Apr}
        Dim iFirstDay As Integer
        Dim iLastDay As Integer
        Dim sLongMonth As String
        Dim JYear As Integer
        Dim sMonthName As String = ""
        Dim iDay, iGame, iNumGames, iOrderID As Integer
        Dim varHiAssists, varHiPoints, varHiRebounds As Integer
        Dim varHiPointsPlayer, varHiReboundsPlayer, varHiAssistsPlayer As String
        sLongMonth = ""
        'output month head
        If iMonth = 1 Then
            ' Each month maps to a contiguous range of schedule day indices, e.g. December spans
            ' 19 to 49 (31 days). An iMonth outside 1 to 6 leaves both bounds at 0, so the loop
            ' below reads only day index 0.
            sMonthName = "november"
            sLongMonth = "November"
            iFirstDay = 1
            iLastDay = 18
        ElseIf iMonth = 2 Then
            sMonthName = "december"
            sLongMonth = "December"
            iFirstDay = 19
            iLastDay = 49
        ElseIf iMonth = 3 Then
            sMonthName = "january"
            sLongMonth = "January"
            iFirstDay = 50
            iLastDay = 80
        ElseIf iMonth = 4 Then
            sMonthName = "february"
            sLongMonth = "February"
            iFirstDay = 81
            iLastDay = 108
        ElseIf iMonth = 5 Then
            sMonthName = "march"
            sLongMonth = "March"
            iFirstDay = 109
            iLastDay = 139
        ElseIf iMonth = 6 Then
            sMonthName = "april"
            sLongMonth = "April"
            iFirstDay = 140
            iLastDay = 142
        End If

        PrintLine(4, "  <TABLE border=0 style=""border-collapse: collapse"" bordercolor=""#111111"" cellpadding=""2"">")
        PrintLine(4, "<tr>")
        PrintLine(4, "<td><p align=""left""><font face=""Verdana"" size=""2""></font></td>")
        PrintLine(4, "</tr>")
        PrintLine(4, "<TR>")
        PrintLine(4, "<TD>")
        ' The anchor is named by the lower-case month, e.g. "january", so in-page links can jump
        ' to this block.
        PrintLine(4, "  <p align=""left""><b><font size=""2"" face=""Verdana""><a name=""" & sMonthName & """></a>" & sLongMonth & "</font></b></p>")

        'output header info
        PrintLine(4, "      <TABLE border=0 cellpadding=""2"" style=""border-collapse: collapse"" bordercolor=""#111111"" align=""left"" width=""750"">")
        PrintLine(4, "        <TR>")
        PrintLine(4, "          <TD align=""left"" width=""74"" bgColor=#000000>")
        PrintLine(4, "          <b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Date</font></b></TD>")
        PrintLine(4, "          <TD align=""left"" width=""180"" bgColor=#000000>")
        PrintLine(4, "          <b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Game</font></b></TD>")
        PrintLine(4, "          <TD align=center width=""63"" bgColor=#000000>")
        PrintLine(4, "          <b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">Result</font></b></TD>")
        PrintLine(4, "          <TD align=center width=""153"" bgColor=#000000 colspan=""2"">")
        PrintLine(4, "          <p align=""left""><b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">")
        PrintLine(4, "          High Points</font></b></TD>")
        PrintLine(4, "          <TD align=center width=""176"" bgColor=#000000 colspan=""2"">")
        PrintLine(4, "          <p align=""left""><b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">")
        PrintLine(4, "          High Rebounds</font></b></TD>")
        PrintLine(4, "          <TD align=center width=""149"" bgColor=#000000 colspan=""2"">")
        PrintLine(4, "          <p align=""left""><b><font face=""Verdana"" size=""1"" color=""#FFFFFF"">High")
        PrintLine(4, "          Assists</font></b></TD>")
        PrintLine(4, "          </TR>")

        ' Counts games across the whole month rather than per day, so the shading alternates
        ' continuously across day boundaries: odd rows are plain, even rows are grey.
        iOrderID = 1
        'print all games for date range given
        For JYear = iFirstDay To iLastDay
            ' JYear is a schedule day index, not a year; a day with no games gives a count of 0
            ' and the inner loop is skipped.
            iNumGames = ScheduleList(JYear).Count
            For iGame = 1 To iNumGames
                Dim lEvent As String
                Dim sHighPoints, sHighRebounds, sHighAssists As String
                Dim iVisitorRank, iHomeRank As Integer
                Dim sVisitorRank, sHomeRank As String
                Dim sSite, sVisitor As String
                sHighAssists = ""
                sHighPoints = ""
                sHighRebounds = ""
                With ScheduleList(JYear).Item(iGame)
                    ' A home score above zero is the only test for a played game here; unplayed
                    ' games skip the stat lookups and print a row of dashes with no link.
                    If .HomeScore > 0 Then
                        ' Box score pages are rebuilt only for days at or after League.LastHTML
                        ' minus 196; earlier played days are still linked but not regenerated by
                        ' this call.
                        If JYear >= League.LastHTML - 196 Then Call CreateBoxScore(JYear, CStr(.GameNo), sPath, sImage, "images/")

                        'players
                        If .HomeHighAssists > .VisitorHighAssists Then
                            varHiAssists = (.HomeHighAssists)
                            sHighAssists = PlayerList.Item(.HomeHighAssistsPlayer).GetFirstName & " " & PlayerList.Item(.HomeHighAssistsPlayer).GetLastName
                        Else
                            varHiAssists = (.VisitorHighAssists)
                            sHighAssists = PlayerList.Item(.VisitorHighAssistsPlayer).GetFirstName & " " & PlayerList.Item(.VisitorHighAssistsPlayer).GetLastName
                        End If

                        If .HomeHighPoints > .VisitorHighPoints Then
                            varHiPoints = (.HomeHighPoints)
                            sHighPoints = PlayerList.Item(.HomeHighPointsPlayer).GetFirstName & " " & PlayerList.Item(.HomeHighPointsPlayer).GetLastName
                        Else
                            varHiPoints = (.VisitorHighPoints)
                            sHighPoints = PlayerList.Item(.VisitorHighPointsPlayer).GetFirstName & " " & PlayerList.Item(.VisitorHighPointsPlayer).GetLastName
                        End If

                        If .HomeHighRebounds > .VisitorHighRebounds Then
                            varHiRebounds = (.HomeHighRebounds)
                            sHighRebounds = PlayerList.Item(.HomeHighReboundsPlayer).GetFirstName & " " & PlayerList.Item(.HomeHighReboundsPlayer).GetLastName
                        Else
                            varHiRebounds = (.VisitorHighRebounds)
                            sHighRebounds = PlayerList.Item(.VisitorHighReboundsPlayer).GetFirstName & " " & PlayerList.Item(.VisitorHighReboundsPlayer).GetLastName
                        End If

                    End If

                    ' Both labels stay empty when either team id is 0, so such a row shows only "
                    ' @ " in the game cell.
                    sVisitorRank = ""
                    sHomeRank = ""
                    'team
                    If .Home > 0 And .Visitor > 0 Then
                        'rank
                        If .VisitorRank > 0 Then
                            sVisitorRank = "#" & .VisitorRank & " " & TeamList.Item(.Visitor).GetSchoolName
                        Else
                            sVisitorRank = TeamList.Item(.Visitor).GetSchoolName
                        End If

                        If .HomeRank > 0 Then
                            sHomeRank = "#" & .HomeRank & " " & TeamList.Item(.Home).GetSchoolName
                        Else
                            sHomeRank = TeamList.Item(.Home).GetSchoolName
                        End If

                        If .Tournament = True Then
                            ' The tournament name is added only to the home label, so it appears
                            ' after the home school in the game cell.
                            sHomeRank = sHomeRank & " [" & ShowTournamentName(.TournamentNumber) & "]"
                        End If
                    End If

                    ' The odd and even branches print the same nine cells and differ only in the
                    ' grey background, so any column change must be made in both.
                    If iOrderID Mod 2 = 1 Then
                        PrintLine(4, "        <TR>")
                        PrintLine(4, "          <TD width=""74""><font face=""Verdana"" size=""1"">" & ConvertShortDate(JYear) & "</font></TD>")
                        If .HomeScore > 0 Then
                            ' The winner is bolded; because the test is strict, a tied score bolds
                            ' the visitor.
                            If .HomeScore > .VisitorScore Then
                                PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html"">" & sVisitorRank & " @ <B>" & sHomeRank & "</B></a></font></TD>")
                            Else
                                PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html""><B>" & sVisitorRank & "</B> @ " & sHomeRank & "</a></font></TD>")
                            End If
                            ' The score is printed visitor first to match the "visitor @ home"
                            ' order of the game cell.
                            PrintLine(4, "          <TD width=""72"" align=""center""><font face=""Verdana"" size=""1"">" & .VisitorScore & "-" & .HomeScore & "</font></TD>")
                            PrintLine(4, "          <TD width=""181""><font face=""Verdana"" size=""1"">" & sHighPoints & "</font></TD>")
                            ' The stat values are declared outside the loop, but they are always
                            ' set in the played branch above before this row prints them.
                            PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & varHiPoints & "</font></TD>")
                            PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">" & sHighRebounds & "</font></TD>")
                            PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & varHiRebounds & "</font></TD>")
                            PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">" & sHighAssists & "</font></TD>")
                            PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1"">" & varHiAssists & "</font></TD>")
                        Else
                            ' No link is written for an unplayed game, because its Game page is
                            ' only produced once the game has a score.
                            PrintLine(4, "          <TD width=""274""><font face=""Verdana"" size=""1"">" & sVisitorRank & " @ " & sHomeRank & "</font></TD>")
                            PrintLine(4, "          <TD width=""72"" align=""center""><font face=""Verdana"" size=""1"">-</font></TD>")
                            PrintLine(4, "          <TD width=""181""><font face=""Verdana"" size=""1"">-</font></TD>")
                            PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                            PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">-</font></TD>")
                            PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                            PrintLine(4, "          <TD width=""190""><font face=""Verdana"" size=""1"">-</font></TD>")
                            PrintLine(4, "          <TD width=""30""><font face=""Verdana"" size=""1""></font></TD>")
                        End If
                    Else
                        PrintLine(4, "        <TR bgColor=#808080>")
                        PrintLine(4, "          <TD width=""74"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & ConvertShortDate(JYear) & "</font></TD>")
                        If .HomeScore > 0 Then
                            If .HomeScore > .VisitorScore Then
                                PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html"">" & sVisitorRank & " @ <B>" & sHomeRank & "</B></a></font></TD>")
                            Else
                                PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""><a href = ""Game" & .GameNo & ".html""><B>" & sVisitorRank & "</B> @ " & sHomeRank & "</a></font></TD>")
                            End If
                            PrintLine(4, "          <TD width=""72"" align=""center"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & .VisitorScore & "-" & .HomeScore & "</font></TD>")
                            PrintLine(4, "          <TD width=""181"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHighPoints & "</font></TD>")
                            PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & varHiPoints & "</font></TD>")
                            PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHighRebounds & "</font></TD>")
                            PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & varHiRebounds & "</font></TD>")
                            PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sHighAssists & "</font></TD>")
                            PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & varHiAssists & "</font></TD>")
                        Else
                            PrintLine(4, "          <TD width=""274"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">" & sVisitorRank & " @ " & sHomeRank & "</font></TD>")
                            PrintLine(4, "          <TD width=""72"" align=""center"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                            PrintLine(4, "          <TD width=""181"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                            PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                            PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                            PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                            PrintLine(4, "          <TD width=""190"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1"">-</font></TD>")
                            PrintLine(4, "          <TD width=""30"" bgcolor=""#C0C0C0""><font face=""Verdana"" size=""1""></font></TD>")
                        End If
                    End If
                    PrintLine(4, "          </TR>")
                End With
                ' Advances for every game, played or not, so the shading follows the printed row
                ' order.
                iOrderID += 1
            Next iGame
        Next JYear
        ' Closes the inner game table, then adds a blank spacer row and ends the cell opened after
        ' the month heading.
        PrintLine(4, "  </TABLE>")

        'output blank line
        PrintLine(4, "<tr>")
        PrintLine(4, "<td><p align=""left""><font face=""Verdana"" size=""2""></font></td>")
        PrintLine(4, "</tr>")
        PrintLine(4, "</TD>")
    End Sub

    ''' <summary>
    ''' Selection sort in place over indices 1 to iMax; index 0 is never touched. iDir 0 sorts by
    ''' dValue in descending order and 1 in ascending order, while any other value picks no
    ''' candidate and leaves the order unchanged. Example with iDir 0 and values 3, 7, 5: the first
    ''' pass swaps 7 to the front, giving 7, 3, 5, and the second pass swaps 5 forward, giving 7, 5,
    ''' 3. Equal values may change their relative order.
    ''' </summary>
    Public Sub SortPlayers(ByRef oPlayers() As Sort_Type, ByRef iMax As Integer, Optional ByRef iDir As Integer = 0)
        Dim iCntr, iCntr1, iMaxIdx As Integer
        Dim oTemp As Sort_Type

        For iCntr = 1 To iMax - 1
            iMaxIdx = iCntr
            For iCntr1 = iCntr + 1 To iMax
                If iDir = 0 Then
                    If oPlayers(iCntr1).dValue > oPlayers(iMaxIdx).dValue Then
                        iMaxIdx = iCntr1
                    End If
                ElseIf iDir = 1 Then
                    If oPlayers(iCntr1).dValue < oPlayers(iMaxIdx).dValue Then
                        iMaxIdx = iCntr1
                    End If
                End If
            Next iCntr1

            ' Swaps even when iMaxIdx equals iCntr, which is a self-swap with no effect.
            oTemp = oPlayers(iCntr)
            oPlayers(iCntr) = oPlayers(iMaxIdx)
            oPlayers(iMaxIdx) = oTemp

        Next iCntr
    End Sub

    ''' <summary>
    ''' Splits the integer into bytes with red in the lowest byte, then green, then blue, and
    ''' returns "#RRGGBB". Example: 16744512 is hex FF8040, so red is 40, green is 80, blue is FF
    ''' and the result is "#4080FF".
    ''' </summary>
    Private Function HexRGB(ByRef lCdlColor As Integer)

        Dim lColor As Integer
        Dim iRemainder As Integer
        Dim Blue As Object
        Dim Green As Object
        Dim Red As Object
        Dim sBlue As Object
        Dim sGreen As Object
        Dim sRed As Object

        lColor = lCdlColor
        iRemainder = lColor Mod 256

        Red = iRemainder

        ' Shifts the value down one byte so that the next Mod 256 yields the green byte.
        lColor = lColor \ 256
        iRemainder = lColor Mod 256
        Green = iRemainder

        ' Integer division binds tighter than Mod, so this evaluates (lColor \ 256) Mod 256, which
        ' is the third byte of the original value.
        iRemainder = lColor \ 256 Mod 256
        Blue = iRemainder

        sRed = Hex(Red)
        ' Hex gives no leading zero, so single digits are padded, e.g. 5 becomes "05", to keep two
        ' characters per channel.
        If Len(sRed) < 2 Then sRed = "0" & sRed
        sGreen = Hex(Green)
        If Len(sGreen) < 2 Then sGreen = "0" & sGreen
        sBlue = Hex(Blue)
        If Len(sBlue) < 2 Then sBlue = "0" & sBlue

        HexRGB = "#" & sRed & sGreen & sBlue

    End Function

    ''' <summary>
    ''' Orders the teams in positions intFirstNum to intFirstNum + intTotalNum - 1 of the shared
    ''' arrays. The primary key is games behind the leader, then higher win percentage, then a
    ''' larger wins-minus-losses margin, and finally head-to-head points among teams still tied on
    ''' games behind. varGB is recomputed after each reordering so that it is always measured from
    ''' whichever team ends up first.
    ''' </summary>
    Private Sub OrderTeams(intTotalNum As Integer, intFirstNum As Integer)
        Dim intNumTied As Integer, intTiedLoop As Integer
        Dim intFirstLoop As Integer, intSecondLoop As Integer
        Dim intLoops As Integer, intTiedGame As Integer

        varGB(intFirstNum) = 0
        For intFirstLoop = intFirstNum + 1 To (intFirstNum + intTotalNum) - 1
            ' Games behind equals half the win gap plus half the loss gap to the first team.
            ' Example: leader 10-2 and this team 8-4 gives (10-8)/2 + (4-2)/2 = 2.
            varGB(intFirstLoop) = ((intWins(intFirstNum) - intWins(intFirstLoop)) / 2) + ((intLosses(intFirstLoop) - intLosses(intFirstNum)) / 2)
        Next intFirstLoop
        ' Runs intTotalNum bubble passes over adjacent pairs, which is enough passes to fully
        ' order the group.
        For intSecondLoop = 1 To intTotalNum
            For intFirstLoop = intFirstNum To (intFirstNum + intTotalNum) - 2
                ' Lower games behind moves up; all five arrays are swapped together so each index
                ' still describes one team.
                If varGB(intFirstLoop) > varGB(intFirstLoop + 1) Then
                    ' Slot 50 of each array is scratch space, so the arrays need an index 50 and
                    ' the sorted group must not include it.
                    varGB(50) = varGB(intFirstLoop)
                    varGB(intFirstLoop) = varGB(intFirstLoop + 1)
                    varGB(intFirstLoop + 1) = varGB(50)

                    intWinPct(50) = intWinPct(intFirstLoop)
                    intWinPct(intFirstLoop) = intWinPct(intFirstLoop + 1)
                    intWinPct(intFirstLoop + 1) = intWinPct(50)

                    intTeamID(50) = intTeamID(intFirstLoop)
                    intTeamID(intFirstLoop) = intTeamID(intFirstLoop + 1)
                    intTeamID(intFirstLoop + 1) = intTeamID(50)

                    intLosses(50) = intLosses(intFirstLoop)
                    intLosses(intFirstLoop) = intLosses(intFirstLoop + 1)
                    intLosses(intFirstLoop + 1) = intLosses(50)

                    intWins(50) = intWins(intFirstLoop)
                    intWins(intFirstLoop) = intWins(intFirstLoop + 1)
                    intWins(intFirstLoop + 1) = intWins(50)
                ElseIf varGB(intFirstLoop) = varGB(intFirstLoop + 1) Then
                    If intWinPct(intFirstLoop) < intWinPct(intFirstLoop + 1) Then
                        varGB(50) = varGB(intFirstLoop)
                        varGB(intFirstLoop) = varGB(intFirstLoop + 1)
                        varGB(intFirstLoop + 1) = varGB(50)

                        intWinPct(50) = intWinPct(intFirstLoop)
                        intWinPct(intFirstLoop) = intWinPct(intFirstLoop + 1)
                        intWinPct(intFirstLoop + 1) = intWinPct(50)

                        intTeamID(50) = intTeamID(intFirstLoop)
                        intTeamID(intFirstLoop) = intTeamID(intFirstLoop + 1)
                        intTeamID(intFirstLoop + 1) = intTeamID(50)

                        intLosses(50) = intLosses(intFirstLoop)
                        intLosses(intFirstLoop) = intLosses(intFirstLoop + 1)
                        intLosses(intFirstLoop + 1) = intLosses(50)

                        intWins(50) = intWins(intFirstLoop)
                        intWins(intFirstLoop) = intWins(intFirstLoop + 1)
                        intWins(intFirstLoop + 1) = intWins(50)
                    End If
                End If
                ' This is checked after any swap above on the same pair. When win percentages are
                ' equal, the larger wins-minus-losses goes first, e.g. 10-5 (+5) ahead of 4-2
                ' (+2), though both are .667.
                If intWinPct(intFirstLoop) = intWinPct(intFirstLoop + 1) Then
                    If intWins(intFirstLoop) - intLosses(intFirstLoop) < intWins(intFirstLoop + 1) - intLosses(intFirstLoop + 1) Then
                        varGB(50) = varGB(intFirstLoop)
                        varGB(intFirstLoop) = varGB(intFirstLoop + 1)
                        varGB(intFirstLoop + 1) = varGB(50)

                        intWinPct(50) = intWinPct(intFirstLoop)
                        intWinPct(intFirstLoop) = intWinPct(intFirstLoop + 1)
                        intWinPct(intFirstLoop + 1) = intWinPct(50)

                        intTeamID(50) = intTeamID(intFirstLoop)
                        intTeamID(intFirstLoop) = intTeamID(intFirstLoop + 1)
                        intTeamID(intFirstLoop + 1) = intTeamID(50)

                        intLosses(50) = intLosses(intFirstLoop)
                        intLosses(intFirstLoop) = intLosses(intFirstLoop + 1)
                        intLosses(intFirstLoop + 1) = intLosses(50)

                        intWins(50) = intWins(intFirstLoop)
                        intWins(intFirstLoop) = intWins(intFirstLoop + 1)
                        intWins(intFirstLoop + 1) = intWins(50)
                    End If
                End If
            Next intFirstLoop
        Next intSecondLoop

        ' Recomputed because the sort may have put a different team first, and games behind must
        ' be measured from the new leader.
        varGB(intFirstNum) = 0
        For intFirstLoop = intFirstNum + 1 To (intFirstNum + intTotalNum) - 1
            varGB(intFirstLoop) = ((intWins(intFirstNum) - intWins(intFirstLoop)) / 2) + ((intLosses(intFirstLoop) - intLosses(intFirstNum)) / 2)
        Next intFirstLoop

        ' Scans positions 1 to intTotalNum - 1 for runs of equal games behind and breaks each tie
        ' by head-to-head points.
        For intFirstLoop = 1 To (intTotalNum - 1)
            If varGB(intFirstLoop) = varGB(intFirstLoop + 1) Then
                intNumTied = 1
                ' After sorting, equal values sit next to each other, so this count is the length
                ' of the tied block that starts at intFirstLoop.
                For intSecondLoop = intFirstLoop + 1 To intTotalNum
                    If varGB(intFirstLoop) = varGB(intSecondLoop) Then
                        intNumTied = intNumTied + 1
                    End If
                Next intSecondLoop
                ' Clears every tie-point slot 1 to 50 before each tied block is scored.
                For intSecondLoop = 1 To 50
                    iTiePoints(intSecondLoop) = 0
                Next intSecondLoop
                For intSecondLoop = 1 To intNumTied
                    ' Only schedule days 43 through 112 are counted when totalling head-to-head
                    ' points.
                    For intTiedGame = 43 To 112
                        For intLoops = 1 To ScheduleList(intTiedGame).Count
                            If ScheduleList(intTiedGame).Item(intLoops).Home = intTeamID(intFirstLoop + intSecondLoop - 1) Then
                                For intTiedLoop = 1 To intNumTied
                                    If intTiedLoop <> intSecondLoop Then
                                        If ScheduleList(intTiedGame).Item(intLoops).Visitor = intTeamID(intFirstLoop + intTiedLoop - 1) Then
                                            ' Adds this team's own score only from games whose
                                            ' opponent is another member of the tied block.
                                            ' Example: if A beat B 70-65 at home and lost 60-62
                                            ' away, A totals 130 and B totals 127, so A ranks
                                            ' first.
                                            iTiePoints(intFirstLoop + intSecondLoop - 1) = iTiePoints(intFirstLoop + intSecondLoop - 1) + _
                                             ScheduleList(intTiedGame).Item(intLoops).HomeScore
                                        End If
                                    End If
                                Next intTiedLoop
                            ElseIf ScheduleList(intTiedGame).Item(intLoops).Visitor = intTeamID(intFirstLoop + intSecondLoop - 1) Then
                                For intTiedLoop = 1 To intNumTied
                                    If intTiedLoop <> intSecondLoop Then
                                        If ScheduleList(intTiedGame).Item(intLoops).Home = intTeamID(intFirstLoop + intTiedLoop - 1) Then
                                            iTiePoints(intFirstLoop + intSecondLoop - 1) = iTiePoints(intFirstLoop + intSecondLoop - 1) + _
                                             ScheduleList(intTiedGame).Item(intLoops).VisitorScore
                                        End If
                                    End If
                                Next intTiedLoop
                            End If
                        Next intLoops
                    Next intTiedGame
                Next intSecondLoop
                ' Reorders the tied block by descending tie points, comparing each position with
                ' every earlier one in the block and swapping when the later team has more points.
                For intSecondLoop = intFirstLoop To intFirstLoop + intNumTied - 1
                    For intTiedGame = intFirstLoop To intSecondLoop
                        If iTiePoints(intSecondLoop) > iTiePoints(intTiedGame) Then
                            iTiePoints(50) = iTiePoints(intSecondLoop)
                            iTiePoints(intSecondLoop) = iTiePoints(intTiedGame)
                            iTiePoints(intTiedGame) = iTiePoints(50)
                            varGB(50) = varGB(intSecondLoop)
                            varGB(intSecondLoop) = varGB(intTiedGame)
                            varGB(intTiedGame) = varGB(50)
                            intWinPct(50) = intWinPct(intSecondLoop)
                            intWinPct(intSecondLoop) = intWinPct(intTiedGame)
                            intWinPct(intTiedGame) = intWinPct(50)
                            intTeamID(50) = intTeamID(intSecondLoop)
                            intTeamID(intSecondLoop) = intTeamID(intTiedGame)
                            intTeamID(intTiedGame) = intTeamID(50)
                            intLosses(50) = intLosses(intSecondLoop)
                            intLosses(intSecondLoop) = intLosses(intTiedGame)
                            intLosses(intTiedGame) = intLosses(50)
                            intWins(50) = intWins(intSecondLoop)
                            intWins(intSecondLoop) = intWins(intTiedGame)
                            intWins(intTiedGame) = intWins(50)
                        End If
                    Next intTiedGame
                Next intSecondLoop
                ' Jumps past the rest of the tied block; the loop's own increment then moves on to
                ' the first team after it.
                intFirstLoop = intFirstLoop + intNumTied - 1
            End If
        Next intFirstLoop

        ' Recomputed once more because the head-to-head reordering can change which team is first.
        varGB(intFirstNum) = 0
        For intFirstLoop = intFirstNum + 1 To (intFirstNum + intTotalNum) - 1
            varGB(intFirstLoop) = ((intWins(intFirstNum) - intWins(intFirstLoop)) / 2) + ((intLosses(intFirstLoop) - intLosses(intFirstNum)) / 2)
        Next intFirstLoop

    End Sub

End Module
