' Writes two HTML fragments of a team report to output file number 4: a table of the team's
' injured players and a grid of team information and season statistics. Both routines take a team
' index into TeamList and read the module-level lists (TeamList, PlayerList, InjuryList,
' TeamStatsList, ConferenceList), so those must be filled first. File 4 must already be open for
' output, since every write goes through PrintLine(4, ...). Neither routine changes the team index
' it is passed ByRef.
Partial Module modHTMLReports

    ''' <summary>
    ''' Writes the header and the opening table tag straight away, builds the head and body rows in
    ''' a StringBuilder, and writes them as one line before closing the table; a team with no
    ''' injured players still gets a table with an empty body.
    ''' </summary>
    Public Sub OutputInjuries(ByRef iTeam As Integer)

        Dim I As Integer
        Dim strPName As String
        Dim sb As New Text.StringBuilder

        PrintLine(4, "<h5 class='ui header'><i class='user injured red icon'></i><div class='content'>Injured Players</div></h5>")
        PrintLine(4, "<table class='ui selectable basic table' style='width:100%;'>")
        ' The column headings go into the builder rather than to the file, so they are written in
        ' the same line as the body rows.
        sb.Append("<thead><tr><th>POS</th><th>PLAYER</th><th>INJURY</th></tr></thead>")

        sb.Append("<tbody>")
        'Loop Through team roster, checking PlayersList
        For I = 1 To TeamList(iTeam).NumPlayers
            ' Roster slots run from 1 to NumPlayers, and each slot holds an index into PlayerList,
            ' not the player record itself.
            With PlayerList(TeamList(iTeam).GetCurrentPlayers(I))
                ' A positive InjuryID marks an injured player and also serves as the index into
                ' InjuryList; zero or less means the player is skipped.
                If .InjuryID > 0 Then
                    'Write to row in HTML table here
                    strPName = .GetFirstName & " " & .GetLastName
                    ' Each row links to a page named after the player's UniquePID, so a player
                    ' with ID 1234 links to 1234.html.
                    sb.Append("<tr><td>" & ConvertPosition(.Position) & "</td><td><a href=" & .UniquePID & ".html>" & strPName & "</a></td><td>" & InjuryList(.InjuryID).GetInjuryName() & "</td></tr>")
                End If
            End With
        Next I
        sb.Append("</tbody>")
        ' The whole head and body go out in a single PrintLine call.
        PrintLine(4, sb.ToString)

        PrintLine(4, "</table>")

    End Sub

    ''' <summary>
    ''' Builds the whole five-column grid (5% spacer, 30% information column, 30% statistics column,
    ''' empty 30% column, 5% spacer) in one string and writes it with a single PrintLine at the end.
    ''' </summary>
    Public Sub OutputTeamInfo(ByRef iTeam As Integer)

        Dim strLine As String
        Dim iGames As Integer
        Dim strHexColor As String

        With TeamList(iTeam)
            ' Games played is wins plus losses; it is the divisor for every per-game figure and
            ' decides which statistics branch is used.
            iGames = .Wins + .Losses
            ' PrimeColor is read as an OLE color (red in the low byte), so &H0000FF becomes
            ' #FF0000; this string colors every label background below.
            strHexColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(.PrimeColor))
            strLine = ""
            strLine = "<div class='ui five column grid'>"
            strLine = strLine & "<div class='ui column' style='width:5%'>"
            strLine = strLine & "</div>"
            strLine = strLine & "<div class='ui column' style='width:30%'>"
            strLine = strLine & "<h5 class='ui header'><i class='info circle icon'></i><div class='content'>Team Information</div></h5>"
            strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>City</div>"
            strLine = strLine & (.GetCityName & ", ") & .GetState & "<br /><br />"
            strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>School Prestige</div>"
            ' Prestige shows the sum of the two prestige values, for example 40 current plus 35
            ' historical shows 75.
            strLine = strLine & (.CurrentPrestige + .HistoricalPrestige) & "<br /><br />"
            strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>NET Rank</div>"
            strLine = strLine & .RPIRank & "<br /><br />"
            strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Current Budget</div>"
            ' The format forces at least four digits with a thousands separator, so 1234567 prints
            ' as $1,234,567.
            strLine = strLine & Format(.CurrentBudget, "$0,000") & "<br /><br />"
            strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Scholarships Open</div>"
            strLine = strLine & .ScholarshipsAvail & "<br /><br />"
            strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Conference</div>"
            ' ConferenceID is used as the index into ConferenceList.
            strLine = strLine & ConferenceList(.ConferenceID).GetConfAbbrev & "<br /><br />"
            strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Arena Name</div>"
            ' Arena name is followed by its capacity in parentheses, grouped by thousands.
            strLine = strLine & (.GetArena & " ") & "(" & Format(.Capacity, "0,000") & ")<br /><br />"
            strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Facilities</div>"
            ' Facilities and Academics are numeric ratings passed through ConvertToLetter for
            ' display.
            strLine = strLine & ConvertToLetter(.Facilities) & "<br /><br />"
            strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Academics</div>"
            strLine = strLine & ConvertToLetter(.Academics) & "<br /><br />"
            strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Minimum SAT</div>"
            ' The minimum score is looked up by team index and is the last item in the column, so
            ' no line break follows it before the column closes.
            strLine = strLine & GetMinTestScore(iTeam)
            strLine = strLine & "</div>"
            strLine = strLine & "<div class='ui column' style='width:30%'>"
            strLine = strLine & "<h5 class='ui header'><i class='chart bar icon'></i><div class='content'>Team Statistics</div></h5>"
            ' Only a team with at least one game gets computed averages; otherwise the Else branch
            ' writes the same labels in the same order with zero placeholders, so the layout
            ' matches and no division by zero happens.
            If iGames > 0 Then
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Points Per Game</div>"
                ' Each average is a season total divided by games, for example 1500 points over 20
                ' games gives 75.0.
                strLine = strLine & Format(CDbl(TeamStatsList(iTeam).TeamPoints / iGames), "0.0") & "<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Assists Per Game</div>"
                strLine = strLine & Format(CDbl(TeamStatsList(iTeam).TeamAssists / iGames), "0.0") & "<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Rebounds Per Game</div>"
                ' Rebounds combine offensive and defensive totals before dividing by games.
                strLine = strLine & Format(CDbl((TeamStatsList(iTeam).TeamOffRebounds + TeamStatsList(iTeam).TeamDefRebounds) / iGames), "0.0") & "<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Blocks Per Game</div>"
                strLine = strLine & Format(CDbl(TeamStatsList(iTeam).TeamBlocks / iGames), "0.0") & "<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Steals Per Game</div>"
                strLine = strLine & Format(CDbl(TeamStatsList(iTeam).TeamSteals / iGames), "0.0") & "<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Turnovers Per Game</div>"
                strLine = strLine & Format(CDbl(TeamStatsList(iTeam).TeamTurnovers / iGames), "0.0") & "<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Field Goal %</div>"
                ' Shooting percentages divide by attempts, not games, so each one is guarded by
                ' its own attempts check; the result is a fraction, for example 450 made of 1000
                ' attempts shows 0.450.
                If TeamStatsList(iTeam).TeamFGA > 0 Then
                    strLine = strLine & Format(CDbl(TeamStatsList(iTeam).TeamFGM / TeamStatsList(iTeam).TeamFGA), "0.000") & "<br /><br />"
                Else
                    strLine = strLine & ".000<br /><br />"
                End If
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Three Point %</div>"
                If TeamStatsList(iTeam).TeamFG3PA > 0 Then
                    strLine = strLine & Format(CDbl(TeamStatsList(iTeam).TeamFG3PM / TeamStatsList(iTeam).TeamFG3PA), "0.000") & "<br /><br />"
                Else
                    strLine = strLine & ".000<br /><br />"
                End If
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Free Throw %</div>"
                If TeamStatsList(iTeam).TeamFTA > 0 Then
                    strLine = strLine & Format(CDbl(TeamStatsList(iTeam).TeamFTM / TeamStatsList(iTeam).TeamFTA), "0.000") & "<br /><br />"
                Else
                    strLine = strLine & ".000<br /><br />"
                End If
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Points Allowed Per Game</div>"
                ' Points allowed uses the opponents' season total over the same game count.
                strLine = strLine & Format(CDbl(TeamStatsList(iTeam).OpponentPoints / iGames), "0.0") & "<br /><br />"
            Else
                ' Placeholder branch for a team with no games; the labels mirror the computed
                ' branch one for one.
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Points Per Game</div>"
                strLine = strLine & "0.0<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Assists Per Game</div>"
                strLine = strLine & "0.0<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Rebounds Per Game</div>"
                strLine = strLine & "0.0<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Blocks Per Game</div>"
                strLine = strLine & "0.0<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Steals Per Game</div>"
                strLine = strLine & "0.0<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Turnovers Per Game</div>"
                strLine = strLine & "0.0<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Field Goal %</div>"
                strLine = strLine & ".000<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Three Point %</div>"
                strLine = strLine & ".000<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Free Throw %</div>"
                strLine = strLine & ".000<br /><br />"
                strLine = strLine & "<div class='ui black horizontal label' style='background-color:" & strHexColor & "; color:white'>Points Allowed Per Game</div>"
                strLine = strLine & "0.0<br /><br />"
            End If
            ' Closes the statistics column, then adds the empty 30% column and the right spacer
            ' before closing the grid.
            strLine = strLine & "</div>"
            strLine = strLine & "<div class='ui column' style='width:30%'>"
            strLine = strLine & "</div>"
            strLine = strLine & "<div class='ui column' style='width:5%'>"
            strLine = strLine & "</div>"
            strLine = strLine & "</div>"
            ' The complete grid is written as one line to file 4.
            PrintLine(4, strLine)
        End With

    End Sub

End Module
