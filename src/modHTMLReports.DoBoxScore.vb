' Builds the HTML box score for one scheduled game and writes it to an output file that is already
' open. DoBoxScore reads the home and visitor team IDs and rankings from ScheduleList, then scans
' every player in PlayerList for a stats record with the given game ID. Starters go into fixed
' slots, and the other players go into bench slots that are sorted by minutes played. It then
' renders a two-column grid, visitor first and home second, each with a starters table, a bench
' table, a team totals row and a shooting percentage row, and writes the whole string with one
' PrintLine call.
Partial Module modHTMLReports
    ''' <summary>
    ''' The game is looked up as ScheduleList(GameDate).Item(intScheduleChosen), and each player's
    ''' stats are keyed by GameID, so all three arguments must refer to the same game. None of them
    ''' is changed, even though they are passed ByRef.
    ''' </summary>
    Private Sub DoBoxScore(ByRef GameDate As Integer, ByRef GameID As String, ByRef intScheduleChosen As Integer)
        Dim TempHomeID As Integer
        Dim TempVisitorID As Integer
        Dim TempVisitorLogo As String
        ' Slot arrays are indexed 1 to 15, and index 0 is never used. Slots 1 to 5 hold the
        ' PlayerList index of each starter, and slots 6 to 15 hold up to ten non-starters. The
        ' Minutes arrays run parallel to them so the bench can be sorted.
        Dim intHomeStarters(15) As Integer
        Dim intVisitorStarters(15) As Integer
        Dim intHomeMinutes(15) As Integer
        Dim intVisitorMinutes(15) As Integer
        Dim a As Integer
        Dim b As Integer
        ' Set when the current player has a stats record for this game.
        Dim count As Boolean
        Dim temp As Integer
        Dim tempstring As String
        'Assign starters
        Dim intStartCenterHome As Integer
        ' Next free bench slot for each team. Both start at 6 and grow by one for each non-starter
        ' found.
        Dim intStartGuard2Visitor As Integer

        'initialize team totals
        Dim intTmFGMH As Integer
        ' Running totals for the two teams. The visitor tables add into the names ending in H, and
        ' the home tables add into the names ending in V. Each set is read only inside its own
        ' section, so the letters do not say which team a total belongs to.
        Dim intTmFGAH As Integer
        Dim intTmFG3PMH As Integer
        Dim intTmFG3PAH As Integer
        Dim intTmFTMH As Integer
        Dim intTmFTAH As Integer
        Dim intTmDRebsH As Integer
        Dim intTmORebsH As Integer
        Dim intTmAstH As Integer
        Dim intTmPFH As Integer
        Dim intTmStlH As Integer
        Dim intTmTOH As Integer
        Dim intTmBlkH As Integer
        Dim intTmPtsH As Integer
        Dim intTmFGMV As Integer
        Dim intTmFGAV As Integer
        Dim intTmFG3PMV As Integer
        Dim intTmFG3PAV As Integer
        Dim intTmFTMV As Integer
        Dim intTmFTAV As Integer
        Dim intTmDRebsV As Integer
        Dim intTmORebsV As Integer
        Dim intTmAstV As Integer
        Dim intTmPFV As Integer
        Dim intTmStlV As Integer
        Dim intTmTOV As Integer
        Dim intTmBlkV As Integer
        Dim intTmPtsV As Integer

        ' Shooting percentages as display text, or "-" when the team had no attempts of that kind.
        Dim FGPH As String
        Dim FG3PH As String
        Dim FTPH As String
        Dim FGPV As String
        Dim FG3PV As String
        Dim FTPV As String
        ' Prefix joined to each team's logo path to build the image source.
        Dim hrefstring As String = "images/"

        Dim strLogo As String

        ' Both IDs index TeamList. They are also compared with each stats record's TeamID to
        ' decide which side a player belongs to.
        TempHomeID = ScheduleList(GameDate).Item(intScheduleChosen).Home
        TempVisitorID = ScheduleList(GameDate).Item(intScheduleChosen).Visitor

        ' A rank above zero puts "#" and the number before the name, so rank 7 gives "#7 "
        ' followed by school and mascot. Zero or less shows the plain name.
        If ScheduleList(GameDate).Item(intScheduleChosen).HomeRank > 0 Then 'add rank if in top 25
            strLogo = "#" & ScheduleList(GameDate).Item(intScheduleChosen).HomeRank & " " & TeamList.Item(TempHomeID).GetSchoolName & " " & TeamList.Item(TempHomeID).GetMascotName
        Else
            strLogo = TeamList.Item(TempHomeID).GetSchoolName & " " & TeamList.Item(TempHomeID).GetMascotName
        End If
        If ScheduleList(GameDate).Item(intScheduleChosen).VisitorRank > 0 Then 'add rank if in top 25
            TempVisitorLogo = "#" & ScheduleList(GameDate).Item(intScheduleChosen).VisitorRank & " " & TeamList.Item(TempVisitorID).GetSchoolName & " " & TeamList.Item(TempVisitorID).GetMascotName
        Else
            TempVisitorLogo = TeamList.Item(TempVisitorID).GetSchoolName & " " & TeamList.Item(TempVisitorID).GetMascotName
        End If

        ' Zero marks an empty slot, which the bench loops skip. A value of -1 minutes keeps empty
        ' bench slots below any real player after sorting, even one with 0 minutes.
        For a = 1 To 15
            intHomeStarters(a) = 0
            intVisitorStarters(a) = 0
            intHomeMinutes(a) = -1
            intVisitorMinutes(a) = -1
        Next a

        'normalize
        intStartCenterHome = 6
        intStartGuard2Visitor = 6
        ' Visits every player by 1-based index, and that index is what the slot arrays store.
        For a = 1 To PlayerList.Count
            With PlayerList.Item(a)
                count = False
                'check if player played
                For b = 1 To .clsGameStatsList.Count
                    ' Linear scan for a stats record with this game ID. Setting b to the count
                    ' ends the loop after the first match.
                    If .clsGameStatsList.Item(b).GetGameID = GameID Then
                        count = True
                        b = .clsGameStatsList.Count
                    End If
                Next
                If count Then
                    ' Once a record is known to exist, it is fetched again by key. A player whose
                    ' TeamID matches neither side is ignored.
                    If .clsGameStatsList.Item(GameID).TeamID = ScheduleList(GameDate).Item(intScheduleChosen).Home Then
                        ' Starting positions map to display slots so that the table lists
                        ' positions in the order 4, 3, 5, 1, 2. Position 4 goes to slot 1,
                        ' position 3 to slot 2, position 5 to slot 3, position 1 to slot 4 and
                        ' position 2 to slot 5. Any other value means a non-starter.
                        If .clsGameStatsList.Item(GameID).StartingPosition = 1 Then 'push starters into array
                            intHomeStarters(4) = a
                        ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 2 Then
                            intHomeStarters(5) = a
                        ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 3 Then
                            intHomeStarters(2) = a
                        ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 4 Then
                            intHomeStarters(1) = a
                        ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 5 Then
                            intHomeStarters(3) = a
                        Else
                            ' Non-starters fill the bench slots in PlayerList order and record
                            ' their minutes for the sort below.
                            intHomeStarters(intStartCenterHome) = a
                            intHomeMinutes(intStartCenterHome) = .clsGameStatsList.Item(GameID).Minutes
                            intStartCenterHome += 1
                        End If
                    ' The visitor branch repeats the same slot mapping into the visitor arrays.
                    ElseIf .clsGameStatsList.Item(GameID).TeamID = ScheduleList(GameDate).Item(intScheduleChosen).Visitor Then
                        If .clsGameStatsList.Item(GameID).StartingPosition = 1 Then
                            intVisitorStarters(4) = a
                        ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 2 Then
                            intVisitorStarters(5) = a
                        ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 3 Then
                            intVisitorStarters(2) = a
                        ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 4 Then
                            intVisitorStarters(1) = a
                        ElseIf .clsGameStatsList.Item(GameID).StartingPosition = 5 Then
                            intVisitorStarters(3) = a
                        Else
                            intVisitorStarters(intStartGuard2Visitor) = a
                            intVisitorMinutes(intStartGuard2Visitor) = .clsGameStatsList.Item(GameID).Minutes
                            intStartGuard2Visitor += 1
                        End If
                    End If

                End If
            End With
        Next
        'Sort Bench on minutes
        For a = 6 To 15
            ' Bubble sort of both benches at once, descending by minutes. Each swap moves the
            ' player slot together with its minutes so the two stay paired. Ten passes over nine
            ' neighbour pairs are enough for ten slots. Example: minutes 12, -1, 20 in slots 6 to
            ' 8 become 20, 12, -1 after two passes.
            For b = 6 To 14
                If intHomeMinutes(b) < intHomeMinutes(b + 1) Then
                    temp = intHomeMinutes(b)
                    intHomeMinutes(b) = intHomeMinutes(b + 1)
                    intHomeMinutes(b + 1) = temp
                    temp = intHomeStarters(b)
                    intHomeStarters(b) = intHomeStarters(b + 1)
                    intHomeStarters(b + 1) = temp
                End If
                If intVisitorMinutes(b) < intVisitorMinutes(b + 1) Then
                    temp = intVisitorMinutes(b)
                    intVisitorMinutes(b) = intVisitorMinutes(b + 1)
                    intVisitorMinutes(b + 1) = temp
                    temp = intVisitorStarters(b)
                    intVisitorStarters(b) = intVisitorStarters(b + 1)
                    intVisitorStarters(b + 1) = temp
                End If
            Next
        Next

        'visitor team
        tempstring = "<div class='ui stackable two column grid'>"
        ' The visitor column comes first in the grid and the home column second.
        tempstring += "<div class='column'>"
        tempstring += "<label><img src=" & hrefstring & TeamList.Item(TempVisitorID).GetLogoPath & " width=20px height=20px><b>&nbsp;&nbsp;" & TempVisitorLogo & "</b><label>"
        tempstring += "<table class='ui basic selectable table' style='width: 100%;'>"
        tempstring += "<thead><tr align='right'><th><div class='bsleft'>STARTERS</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        tempstring += "<tbody>"
        ' Every starter slot is rendered with no check for an empty slot, so each team needs all
        ' five starting positions filled for this game.
        For a = 1 To 5
            Dim sName As String
            Dim sPlusMinus As String
            ' The short name is the first letter of the first name, a period and the last name,
            ' for example "J. Smith".
            sName = PlayerList.Item(intVisitorStarters(a)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(intVisitorStarters(a)).GetLastName
            With PlayerList.Item(intVisitorStarters(a)).clsGameStatsList.Item(GameID)
                ' Zero and positive values get an explicit "+", so 0 shows as "+0" and 4 as "+4".
                ' Negative values keep their own minus sign.
                If .PlusMinus >= 0 Then
                    sPlusMinus = "+" & .PlusMinus
                Else
                    sPlusMinus = .PlusMinus
                End If
                ' Each row links to a page named after the player's UniquePID and fills fifteen
                ' cells that match the header. REB is computed here as offensive plus defensive
                ' rebounds.
                tempstring += "<tr align='right'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).UniquePID & ".html>" & sName & "</a></div></td><td>" & .Minutes & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FG3PM & "-" & .FG3PA & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & (.ORebs + .DRebs) & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & sPlusMinus & "</td></tr>"
                intTmFGMH += .FGM
                intTmFGAH += .FGA
                intTmFG3PMH += .FG3PM
                intTmFG3PAH += .FG3PA
                intTmFTMH += .FTM
                intTmFTAH += .FTA
                intTmORebsH += .ORebs
                intTmDRebsH += .DRebs
                intTmAstH += .Assists
                intTmPFH += .Fouls
                intTmStlH += .Steals
                intTmTOH += .Turnovers
                intTmBlkH += .Blocks
                intTmPtsH += .Points
            End With
        Next
        tempstring += "</tbody>"
        tempstring += "</table>"

        tempstring += "<table class='ui basic selectable table' style='width: 100%;'>"
        tempstring += "<thead><tr align='right'><th><div class='bsleft'>BENCH</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        tempstring += "<tbody>"
        ' Empty bench slots (value 0) are skipped, and because of the sort they sit at the end.
        For a = 6 To 15
            If intVisitorStarters(a) > 0 Then
                Dim sName As String
                Dim sPlusMinus As String
                sName = PlayerList.Item(intVisitorStarters(a)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(intVisitorStarters(a)).GetLastName
                With PlayerList.Item(intVisitorStarters(a)).clsGameStatsList.Item(GameID)
                    ' A bench player with zero minutes gets one "DNP - Coach's Decision" row
                    ' spanning the fourteen stat columns and adds nothing to the team totals.
                    ' Players with minutes are shown and summed like starters, so DNP rows end up
                    ' last.
                    If .Minutes > 0 Then
                        If .PlusMinus >= 0 Then
                            sPlusMinus = "+" & .PlusMinus
                        Else
                            sPlusMinus = .PlusMinus
                        End If
                        tempstring += "<tr align='right'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).UniquePID & ".html>" & sName & "</a></div></td><td>" & .Minutes & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FG3PM & "-" & .FG3PA & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & (.ORebs + .DRebs) & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & sPlusMinus & "</td></tr>"
                        intTmFGMH += .FGM
                        intTmFGAH += .FGA
                        intTmFG3PMH += .FG3PM
                        intTmFG3PAH += .FG3PA
                        intTmFTMH += .FTM
                        intTmFTAH += .FTA
                        intTmORebsH += .ORebs
                        intTmDRebsH += .DRebs
                        intTmAstH += .Assists
                        intTmPFH += .Fouls
                        intTmStlH += .Steals
                        intTmTOH += .Turnovers
                        intTmBlkH += .Blocks
                        intTmPtsH += .Points
                    Else
                        tempstring = tempstring & "<tr align='center'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).UniquePID & ".html>" & sName & "</a></div></td><td colspan='14'>DNP - Coach's Decision</td></tr>"
                    End If
                End With
            End If
        Next

        ' The totals row leaves the MIN and +/- cells blank. Its REB cell adds the two rebound
        ' totals before joining the string, because + binds tighter than &.
        tempstring = tempstring & "<tr style='font-weight:bold' align='right'><td><div class='bsleft'>TEAM</div></td><td>" & "</td><td>" & intTmFGMH & "-" & intTmFGAH & "</td><td>" & intTmFG3PMH & "-" & intTmFG3PAH & "</td><td>" & intTmFTMH & "-" & intTmFTAH & "</td><td>" & intTmORebsH & "</td><td>" & intTmDRebsH & "</td><td>" & intTmORebsH + intTmDRebsH & "</td><td>" & intTmAstH & "</td><td>" & intTmStlH & "</td><td>" & intTmBlkH & "</td><td>" & intTmTOH & "</td><td>" & intTmPFH & "</td><td>" & intTmPtsH & "</td><td>" & "</td></tr>"

        ' Checking the attempts first avoids dividing by zero.
        If intTmFGAH = 0 Then
            FGPH = "-"
        Else
            ' The "00.0" format keeps at least two integer digits and one decimal. For example, 30
            ' of 65 gives 46.15..., shown as "46.2%", and 5 of 60 gives "08.3%".
            FGPH = Format(intTmFGMH / intTmFGAH * 100, "00.0") & "%"
        End If
        If intTmFG3PAH = 0 Then
            FG3PH = "-"
        Else
            FG3PH = Format(intTmFG3PMH / intTmFG3PAH * 100, "00.0") & "%"
        End If
        If intTmFTAH = 0 Then
            FTPH = "-"
        Else
            FTPH = Format(intTmFTMH / intTmFTAH * 100, "00.0") & "%"
        End If

        ' The percentage row puts the FG, 3PT and FT percentages under their columns and leaves
        ' the eleven remaining cells as one blank span.
        tempstring = tempstring & "<tr style='font-weight:bold' align='right'><td>" & "</td><td>" & "</td><td>" & FGPH & "</td><td>" & FG3PH & "</td><td>" & FTPH & "</td><td colspan='11'>" & "</td></tr>"
        tempstring += "</tbody>"
        tempstring += "</table>"
        tempstring += "</div>"
        'home team
        tempstring += "<div class='column'>"
        ' The home column uses the ranked or plain name built at the start in strLogo.
        tempstring += "<label><img src=" & hrefstring & TeamList.Item(TempHomeID).GetLogoPath & " width=20px height=20px><b>&nbsp;&nbsp;" & strLogo & "</b><label>"
        tempstring += "<table class='ui basic selectable table' style='width: 100%;'>"
        tempstring += "<thead><tr align='right'><th><div class='bsleft'>STARTERS</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        tempstring += "<tbody>"
        ' The home section repeats the visitor rendering, using the home slot arrays and the V
        ' totals.
        For a = 1 To 5
            Dim sName As String
            Dim sPlusMinus As String
            sName = PlayerList.Item(intHomeStarters(a)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(intHomeStarters(a)).GetLastName

            With PlayerList.Item(intHomeStarters(a)).clsGameStatsList.Item(GameID)
                If .PlusMinus >= 0 Then
                    sPlusMinus = "+" & .PlusMinus
                Else
                    sPlusMinus = .PlusMinus
                End If
                tempstring += "<tr align='right'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).UniquePID & ".html>" & sName & "</a></div></td><td>" & .Minutes & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FG3PM & "-" & .FG3PA & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & (.ORebs + .DRebs) & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & sPlusMinus & "</td></tr>"
                intTmFGMV += .FGM
                intTmFGAV += .FGA
                intTmFG3PMV += .FG3PM
                intTmFG3PAV += .FG3PA
                intTmFTMV += .FTM
                intTmFTAV += .FTA
                intTmORebsV += .ORebs
                intTmDRebsV += .DRebs
                intTmAstV += .Assists
                intTmPFV += .Fouls
                intTmStlV += .Steals
                intTmTOV += .Turnovers
                intTmBlkV += .Blocks
                intTmPtsV += .Points
            End With
        Next
        tempstring += "</tbody>"
        tempstring += "</table>"

        tempstring += " <table class='ui basic selectable table' style='width: 100%;'>"
        tempstring += "<thead><tr align='right'><th><div class='bsleft'>BENCH</div></th><th>MIN</th><th>FG</th><th>3PT</th><th>FT</th><th>OREB</th><th>DREB</th><th>REB</th><th>AST</th><th>STL</th><th>BLK</th><th>TO</th><th>PF</th><th>PTS</th><th>+/-</th></tr></thead>"
        tempstring += "<tbody>"
        For a = 6 To 15
            If intHomeStarters(a) > 0 Then
                Dim sName As String
                Dim sPlusMinus As String
                sName = PlayerList.Item(intHomeStarters(a)).GetFirstName.Substring(0, 1) & ". " & PlayerList.Item(intHomeStarters(a)).GetLastName

                With PlayerList.Item(intHomeStarters(a)).clsGameStatsList.Item(GameID)
                    ' Same zero-minutes rule as the visitor bench: DNP row and no totals.
                    If .Minutes > 0 Then
                        If .PlusMinus >= 0 Then
                            sPlusMinus = "+" & .PlusMinus
                        Else
                            sPlusMinus = .PlusMinus
                        End If
                        tempstring += "<tr align='right'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).UniquePID & ".html>" & sName & "</a></div></td><td>" & .Minutes & "</td><td>" & .FGM & "-" & .FGA & "</td><td>" & .FG3PM & "-" & .FG3PA & "</td><td>" & .FTM & "-" & .FTA & "</td><td>" & .ORebs & "</td><td>" & .DRebs & "</td><td>" & (.ORebs + .DRebs) & "</td><td>" & .Assists & "</td><td>" & .Steals & "</td><td>" & .Blocks & "</td><td>" & .Turnovers & "</td><td>" & .Fouls & "</td><td>" & .Points & "</td><td>" & sPlusMinus & "</td></tr>"
                        intTmFGMV += .FGM
                        intTmFGAV += .FGA
                        intTmFG3PMV += .FG3PM
                        intTmFG3PAV += .FG3PA
                        intTmFTMV += .FTM
                        intTmFTAV += .FTA
                        intTmORebsV += .ORebs
                        intTmDRebsV += .DRebs
                        intTmAstV += .Assists
                        intTmPFV += .Fouls
                        intTmStlV += .Steals
                        intTmTOV += .Turnovers
                        intTmBlkV += .Blocks
                        intTmPtsV += .Points
                    Else
                        tempstring = tempstring & "<tr align='center'><td><div class='bsleft'><a href=" & PlayerList.Item(.PlayerID).UniquePID & ".html>" & sName & "</a></div></td><td colspan='14'>DNP - Coach's Decision</td></tr>"
                    End If
                End With
            End If
        Next

        tempstring = tempstring & "<tr style='font-weight:bold' align='right'><td><div class='bsleft'>TEAM</div></td><td>" & "</td><td>" & intTmFGMV & "-" & intTmFGAV & "</td><td>" & intTmFG3PMV & "-" & intTmFG3PAV & "</td><td>" & intTmFTMV & "-" & intTmFTAV & "</td><td>" & intTmORebsV & "</td><td>" & intTmDRebsV & "</td><td>" & intTmORebsV + intTmDRebsV & "</td><td>" & intTmAstV & "</td><td>" & intTmStlV & "</td><td>" & intTmBlkV & "</td><td>" & intTmTOV & "</td><td>" & intTmPFV & "</td><td>" & intTmPtsV & "</td><td>" & "</td></tr>"

        ' Same percentage rules as above, applied to the home totals.
        If intTmFGAV = 0 Then
            FGPV = "-"
        Else
            FGPV = Format(intTmFGMV / intTmFGAV * 100, "00.0") & "%"
        End If
        If intTmFG3PAV = 0 Then
            FG3PV = "-"
        Else
            FG3PV = Format(intTmFG3PMV / intTmFG3PAV * 100, "00.0") & "%"
        End If
        If intTmFTAV = 0 Then
            FTPV = "-"
        Else
            FTPV = Format(intTmFTMV / intTmFTAV * 100, "00.0") & "%"
        End If

        tempstring = tempstring & "<tr style='font-weight:bold' align='right'><td>" & "</td><td>" & "</td><td>" & FGPV & "</td><td>" & FG3PV & "</td><td>" & FTPV & "</td><td colspan='11'>" & "</td></tr>"
        tempstring += "</tbody>"
        tempstring += "</table>"
        tempstring += "</div>" 'close home team
        ' Closes the outer grid opened before the visitor column.
        tempstring += "</div>" 'close grid
        ' Writes the whole box score as one line to file number 5, which the caller must already
        ' have opened with that number.
        PrintLine(5, tempstring)
    End Sub

End Module
