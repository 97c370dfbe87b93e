' Builds the HTML standings table for one conference and writes it to file number 4 through
' PrintLine, inside a column div. It first decides whether the season has reached conference play,
' which chooses whether teams are ordered by conference or overall records. For each group (the
' whole conference, or each of its two divisions), it loads the shared module arrays intTeamID,
' intWins, intLosses and intWinPct at indexes 1 to n. It then calls OrderTeams on them and emits
' one row per team in the order intTeamID holds afterwards, reading varGB at the same index. Rows
' are gathered in a StringBuilder and written in one PrintLine before the table is closed.
Option Strict Off
Option Explicit On

Partial Module modHTMLReports


    ''' <summary>
    ''' iCurrentConf indexes ConferenceList; when it is 0 or less, only the header and an opening
    ''' tbody are written. File 4 must already be open, since all output goes through PrintLine on
    ''' it.
    ''' </summary>
    Private Sub DoConference(ByRef iCurrentConf As Integer)
        Dim strOutput As New System.Text.StringBuilder
        Dim strConfPCT As String
        Dim strPCT As String
        Dim strL10 As String
        Dim strStreak As String
        Dim strLine As String
        Dim iDiv As Integer
        Dim z As Integer
        Dim s As String
        ' False means overall wins and losses are used for ordering and GB is shown as 0; True
        ' switches ordering to conference records.
        Dim bSeason As Boolean = False

        ' Before game date 239 overall records are used. From 239 to 259 the switch happens once
        ' any team in this conference has played a conference game. From 260 on, conference
        ' records are used.
        If League.GameDate >= 239 And League.GameDate < 260 Then
            For z = 1 To ConferenceList.Item(iCurrentConf).NumTeams
                If TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).ConfWins + TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).ConfLosses > 0 Then bSeason = True
            Next
        ElseIf League.GameDate >= 260 Then
            bSeason = True
        End If

        ' Logo paths are made relative to an images folder beside the generated page.
        s = "images/"
        PrintLine(4, "<div class='column'>")
        PrintLine(4, "<table class='ui selectable basic table' style='width: 100%;'>")
        ' Twelve columns: team, conference W, L and PCT, games behind, overall record and PCT,
        ' home and away records, RPI rank under NET, last ten and streak. Every title and spacer
        ' row below pads to the same twelve cells.
        strOutput.Append("<thead><tr><th></th><th>W</th><th>L</th><th>PCT</th><th>GB</th><th>OVER</th><th>PCT</th><th>HOME</th><th>AWAY</th><th>NET</th><th>L10</th><th>STREAK</th></tr></thead>")
        strOutput.Append("<tbody>")
        If iCurrentConf > 0 Then
            ' A one-division conference gets a single titled block. Any other count is laid out as
            ' two blocks for DivisionID 1 and 2, so teams with other division IDs are not listed.
            If ConferenceList.Item(iCurrentConf).NumDiv = 1 Then
                strOutput.Append("<tr><td><b>" & ConferenceList.Item(iCurrentConf).GetConfName & "</b></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
                For z = 1 To ConferenceList.Item(iCurrentConf).NumTeams
                    ' Slots 1 to NumTeams of the shared arrays are overwritten, so the arrays must
                    ' hold at least that many entries.
                    intTeamID(z) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).TeamID
                    If bSeason = False Then
                        intWins(z) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).Wins ' OVERALL
                        intLosses(z) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).Losses ' OVERALL
                    Else
                        intWins(z) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).ConfWins
                        intLosses(z) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).ConfLosses
                    End If

                    ' The percentage is a whole number used for ordering. For example, 7-3 gives
                    ' 70, 2-1 gives 66.67 rounded to 67, and 1-7 gives 12.5, which CInt rounds to
                    ' even, 12. A team with no games gets 0 rather than a division by zero.
                    If intWins(z) + intLosses(z) > 0 Then
                        intWinPct(z) = CInt((intWins(z) / (intWins(z) + intLosses(z))) * 100)
                    Else
                        intWinPct(z) = 0
                    End If
                Next z
                ' The row loop reads intTeamID(z) and varGB(z) together, so both must be in
                ' display order after this call.
                Call OrderTeams(ConferenceList.Item(iCurrentConf).NumTeams, 1)

                For z = 1 To ConferenceList.Item(iCurrentConf).NumTeams
                    ' Each team is looked up again in TeamList by the sorted ID, so the shown
                    ' figures come from the team itself, not from the sorting arrays.
                    With TeamList.Item(intTeamID(z))
                        ' Conference PCT is computed only when the team has overall games, and
                        ' then only if it has conference games; 4-1 in conference formats to
                        ' 0.800. Otherwise the fixed text stands in to avoid dividing by zero.
                        If .Wins + .Losses > 0 Then
                            If .ConfWins + .ConfLosses > 0 Then
                                strConfPCT = Format(.ConfWins / (.ConfWins + .ConfLosses), "0.000")
                            Else
                                strConfPCT = ("0.000")
                            End If
                            strPCT = Format(.Wins / (.Wins + .Losses), "0.000")
                        Else
                            strConfPCT = ("0.000")
                            strPCT = ("0.000")
                        End If
                        ' Last-ten and streak text come ready-made from the helper functions keyed
                        ' by team ID.
                        strL10 = GetLast10(intTeamID(z))
                        strStreak = GetStreak(intTeamID(z))
                        ' A positive Rank adds a # prefix, giving for example "#12 School Mascot".
                        If .Rank > 0 Then
                            strLine = "#" & .Rank & " " & .GetSchoolName & " " & .GetMascotName
                        Else
                            strLine = .GetSchoolName & " " & .GetMascotName
                        End If
                        ' While overall records drive the order, GB is shown as 0 whatever varGB
                        ' held.
                        If bSeason = False Then varGB(z) = 0

                        ' The team name links to a roster page named from the team abbreviation,
                        ' and NET shows RPIRank.
                        strOutput.Append("<tr><td><image src='" & s & .GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp; <a href = '" & .GetTeamAbbrev & "_Roster.html'>" & strLine & "</a></td><td>" & .ConfWins & "</td><td>" & .ConfLosses & "</td><td>" & strConfPCT & "</td><td>" & varGB(z) & "</td><td>" & .Wins & "-" & .Losses & "</td><td>" & strPCT & "</td><td>" & .HomeWins & "-" & .HomeLosses & "</td><td>" & .AwayWins & "-" & .AwayLosses & "</td><td>" & .RPIRank & "</td><td>" & strL10 & "</td><td>" & strStreak & "</td></tr>")

                    End With

                Next z
            Else
                strOutput.Append("<tr><td><b>" & ConferenceList.Item(iCurrentConf).GetConfName & " - " & ConferenceList.Item(iCurrentConf).GetDivName(1) & " Division</b></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
                ' iDiv counts the teams found in division 1 and doubles as the next array slot.
                ' Those teams therefore fill indexes 1 to iDiv in conference-list order.
                iDiv = 0
                For z = 1 To ConferenceList.Item(iCurrentConf).NumTeams
                    If TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).DivisionID = 1 Then
                        iDiv += 1
                        intTeamID(iDiv) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).TeamID
                        If bSeason = False Then
                            intWins(iDiv) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).Wins ' OVERALL
                            intLosses(iDiv) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).Losses ' OVERALL
                        Else
                            intWins(iDiv) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).ConfWins
                            intLosses(iDiv) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).ConfLosses
                        End If


                        If intWins(iDiv) + intLosses(iDiv) > 0 Then
                            intWinPct(iDiv) = CInt((intWins(iDiv) / (intWins(iDiv) + intLosses(iDiv))) * 100)
                        Else
                            intWinPct(iDiv) = 0
                        End If
                    End If
                Next z
                ' Only the first iDiv slots are ordered. Entries left beyond iDiv from earlier
                ' fills are never read in this block.
                Call OrderTeams(iDiv, 1)

                For z = 1 To iDiv
                    With TeamList.Item(intTeamID(z))
                        If .Wins + .Losses > 0 Then
                            If .ConfWins + .ConfLosses > 0 Then
                                strConfPCT = Format(.ConfWins / (.ConfWins + .ConfLosses), "0.000")
                            Else
                                ' In the two-division layout, an empty record shows as .000
                                ' without a leading zero.
                                strConfPCT = (".000")
                            End If
                            strPCT = Format(.Wins / (.Wins + .Losses), "0.000")
                        Else
                            strConfPCT = (".000")
                            strPCT = (".000")
                        End If
                        strL10 = GetLast10(intTeamID(z))
                        strStreak = GetStreak(intTeamID(z))
                        If .Rank > 0 Then
                            strLine = "#" & .Rank & " " & .GetSchoolName & " " & .GetMascotName
                        Else
                            strLine = .GetSchoolName & " " & .GetMascotName
                        End If
                        ' This is the same GB rule as in the single-division block.
                        If bSeason = False Then varGB(z) = 0
                        strOutput.Append("<tr><td><image src='" & s & .GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp; <a href = '" & .GetTeamAbbrev & "_Roster.html'>" & strLine & "</a></td><td>" & .ConfWins & "</td><td>" & .ConfLosses & "</td><td>" & strConfPCT & "</td><td>" & varGB(z) & "</td><td>" & .Wins & "-" & .Losses & "</td><td>" & strPCT & "</td><td>" & .HomeWins & "-" & .HomeLosses & "</td><td>" & .AwayWins & "-" & .AwayLosses & "</td><td>" & .RPIRank & "</td><td>" & strL10 & "</td><td>" & strStreak & "</td></tr>")
                    End With
                Next z

                ' An empty twelve-cell row separates the two division blocks.
                strOutput.Append("<tr><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
                strOutput.Append("<tr><td><b>" & ConferenceList.Item(iCurrentConf).GetConfName & " - " & ConferenceList.Item(iCurrentConf).GetDivName(2) & " Division</b></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td><td></td></tr>")
                ' The counter restarts, so division 2 reuses array slots from 1. This overwrites
                ' division 1's values, which are already in strOutput.
                iDiv = 0
                For z = 1 To ConferenceList.Item(iCurrentConf).NumTeams
                    If TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).DivisionID = 2 Then
                        iDiv += 1
                        intTeamID(iDiv) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).TeamID
                        If bSeason = False Then
                            intWins(iDiv) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).Wins ' OVERALL
                            intLosses(iDiv) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).Losses ' OVERALL
                        Else
                            intWins(iDiv) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).ConfWins
                            intLosses(iDiv) = TeamList.Item(ConferenceList.Item(iCurrentConf).GetTeams(z)).ConfLosses
                        End If

                        If intWins(iDiv) + intLosses(iDiv) > 0 Then
                            intWinPct(iDiv) = CInt((intWins(iDiv) / (intWins(iDiv) + intLosses(iDiv))) * 100)
                        Else
                            intWinPct(iDiv) = 0
                        End If
                    End If
                Next z
                Call OrderTeams(iDiv, 1)

                ' The loop is bounded by iDiv, so only division 2's freshly ordered entries are
                ' emitted.
                For z = 1 To iDiv
                    With TeamList.Item(intTeamID(z))
                        If .Wins + .Losses > 0 Then
                            If .ConfWins + .ConfLosses > 0 Then
                                strConfPCT = Format(.ConfWins / (.ConfWins + .ConfLosses), "0.000")
                            Else
                                strConfPCT = (".000")
                            End If
                            strPCT = Format(.Wins / (.Wins + .Losses), "0.000")
                        Else
                            strConfPCT = (".000")
                            strPCT = (".000")
                        End If
                        strL10 = GetLast10(intTeamID(z))
                        strStreak = GetStreak(intTeamID(z))
                        If .Rank > 0 Then
                            strLine = "#" & .Rank & " " & .GetSchoolName & " " & .GetMascotName
                        Else
                            strLine = .GetSchoolName & " " & .GetMascotName
                        End If
                        If bSeason = False Then varGB(z) = 0
                        strOutput.Append("<tr><td><image src='" & s & .GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp; <a href = '" & .GetTeamAbbrev & "_Roster.html'>" & strLine & "</a></td><td>" & .ConfWins & "</td><td>" & .ConfLosses & "</td><td>" & strConfPCT & "</td><td>" & varGB(z) & "</td><td>" & .Wins & "-" & .Losses & "</td><td>" & strPCT & "</td><td>" & .HomeWins & "-" & .HomeLosses & "</td><td>" & .AwayWins & "-" & .AwayLosses & "</td><td>" & .RPIRank & "</td><td>" & strL10 & "</td><td>" & strStreak & "</td></tr>")
                    End With
                Next z
            End If

        End If

        ' All rows go out in one PrintLine, followed by closing the table and the column div
        ' opened at the top.
        PrintLine(4, strOutput.ToString)
        PrintLine(4, "</table>")
        PrintLine(4, "<br>")
        PrintLine(4, "</div>")

    End Sub


End Module
