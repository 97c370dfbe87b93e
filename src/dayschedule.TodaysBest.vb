' Builds the news panel for the day-schedule page in one of two modes: a "today's best performers"
' leaderboard, or a list of league news stories. For a valid day and conference it scans every
' rostered player's game-stat rows for the simulated day and keeps ranked top-five tables for
' points, rebounds, assists, blocks and steals. If anyone scored, it renders those tables as HTML.
' Otherwise it reads the day's MediaNews rows from the game database. Either way the markup is
' pushed into the #newsheading and #newsarea elements through g_webUI rather than returned.
Imports System.Text
Imports ElectricUI

Partial Public Class dayschedule
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Reads intDay4Sim, ConferenceLoaded, ConferenceList, TeamList, PlayerList, League and
    ''' g_gameDB from the enclosing class or shared scope. Its visible effect is the two
    ''' g_webUI.html writes in whichever branch runs.
    ''' </summary>
    Public Function loadTodaysBest(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim strHTML As New StringBuilder
        Dim result1 As String
        ' Each leaderboard is three parallel arrays sharing one rank index: value, player ID and
        ' team ID. For points these are PTS, TPID and TTID. Slot 1 is the best and slot 5 the
        ' fifth; slot 0 is never used.
        Dim PTS(5) As Integer
        Dim REBS(5) As Integer
        Dim ASTS(5) As Integer
        Dim BLKS(5) As Integer
        Dim STLS(5) As Integer
        Dim TPID(5) As Integer
        Dim RPID(5) As Integer
        Dim APID(5) As Integer
        Dim BPID(5) As Integer
        Dim SPID(5) As Integer
        Dim TTID(5) As Integer
        Dim RTID(5) As Integer
        Dim ATID(5) As Integer
        Dim BTID(5) As Integer
        Dim STID(5) As Integer
        ' x walks a player's stat rows, i and k walk teams and roster slots, and z and r are the
        ' insertion index and shift index used by every leaderboard update.
        Dim x, i, k, num, z, r As Integer
        Dim oneStat As clsPlayerGameStats
        Dim NewsItems As New List(Of Dictionary(Of String, Object))
        Dim item As Dictionary(Of String, Object)

        ' Zero in a value slot means the slot is empty. Because entries must strictly beat slot 5,
        ' only positive stat values can ever enter a table. Zero player IDs are skipped when
        ' rendering.
        For i = 1 To 5
            PTS(i) = 0 : REBS(i) = 0 : ASTS(i) = 0 : BLKS(i) = 0 : STLS(i) = 0
            TPID(i) = 0 : RPID(i) = 0 : APID(i) = 0 : BPID(i) = 0 : SPID(i) = 0
            TTID(i) = 0 : RTID(i) = 0 : ATID(i) = 0 : BTID(i) = 0 : STID(i) = 0
        Next i

        ' Leaderboards are only computed for day numbers 1 to 142 and a conference number from 1
        ' to 999. Any other combination leaves PTS(1) at zero, so the code falls through to the
        ' news branch.
        If intDay4Sim >= 1 And intDay4Sim <= 142 And ConferenceLoaded > 0 And ConferenceLoaded < 1000 Then
            ' Iterates the loaded conference's teams by position, then each team's roster slots.
            ' GetTeams and GetCurrentPlayers return IDs used to index TeamList and PlayerList.
            For i = 1 To ConferenceList.Item(ConferenceLoaded).NumTeams
                For k = 1 To TeamList.Item(ConferenceList.Item(ConferenceLoaded).GetTeams(i)).NumPlayers
                    ' A roster slot holding 0 has no player and is skipped, so no PlayerList
                    ' lookup is made for it.
                    If TeamList.Item(ConferenceList.Item(ConferenceLoaded).GetTeams(i)).GetCurrentPlayers(k) > 0 Then
                        oneStat = PlayerList.Item(TeamList.Item(ConferenceList.Item(ConferenceLoaded).GetTeams(i)).GetCurrentPlayers(k)).clsGameStatsList
                        ' clsGameStatsList is walked from index 1 to Count, so its items are
                        ' treated as 1-based.
                        num = oneStat.Count

                        'checks points, rebounds, assists, blocks, steals:
                        For x = 1 To num
                            ' Only stat rows whose GameDate equals the simulated day take part.
                            ' Rows from other days are ignored, so each table reflects a single
                            ' day.
                            If oneStat.Item(x).GameDate = intDay4Sim Then
                                ' This is a cheap pre-check: a value that does not beat the
                                ' current fifth place cannot enter the table, so the insertion
                                ' scan is skipped.
                                If oneStat.Item(x).Points > PTS(5) Then
                                    ' Finds the first rank z whose value is strictly lower, then
                                    ' shifts ranks z..4 down one place, dropping old rank 5. Ties
                                    ' keep the earlier-seen entry ahead. Example: PTS 30,25,20,0,0
                                    ' and a new 22 stop at z=3. Then PTS(5)=0 and PTS(4)=20, and
                                    ' PTS(3)=22, giving 30,25,22,20,0.
                                    For z = 1 To 5
                                        If oneStat.Item(x).Points > PTS(z) Then
                                            ' Runs from the bottom up so each slot is copied
                                            ' before it is overwritten. When z is 5 the range 5 to
                                            ' 6 with Step -1 is empty, so the new entry simply
                                            ' replaces fifth place.
                                            For r = 5 To z + 1 Step -1
                                                PTS(r) = PTS(r - 1)
                                                TPID(r) = TPID(r - 1)
                                                TTID(r) = TTID(r - 1)
                                            Next r
                                            PTS(z) = oneStat.Item(x).Points
                                            TPID(z) = oneStat.Item(x).PlayerID
                                            TTID(z) = oneStat.Item(x).TeamID
                                            ' Setting z to 5 makes the following Next z step it to
                                            ' 6 and end the loop. Without this, the same value
                                            ' would also be inserted at every lower rank it still
                                            ' beats.
                                            z = 5
                                        End If
                                    Next z
                                End If

                                ' Rebounds rank on offensive plus defensive rebounds combined. The
                                ' same sum is recomputed for the check, the scan and the stored
                                ' value.
                                If oneStat.Item(x).ORebs + oneStat.Item(x).DRebs > REBS(5) Then
                                    For z = 1 To 5
                                        If oneStat.Item(x).ORebs + oneStat.Item(x).DRebs > REBS(z) Then
                                            For r = 5 To z + 1 Step -1
                                                REBS(r) = REBS(r - 1)
                                                RPID(r) = RPID(r - 1)
                                                RTID(r) = RTID(r - 1)
                                            Next r
                                            REBS(z) = oneStat.Item(x).ORebs + oneStat.Item(x).DRebs
                                            RPID(z) = oneStat.Item(x).PlayerID
                                            RTID(z) = oneStat.Item(x).TeamID
                                            z = 5
                                        End If
                                    Next z
                                End If

                                ' The assists, blocks and steals updates below repeat the points
                                ' insertion exactly, each with its own value, player ID and team
                                ' ID arrays.
                                If oneStat.Item(x).Assists > ASTS(5) Then
                                    For z = 1 To 5
                                        If oneStat.Item(x).Assists > ASTS(z) Then
                                            For r = 5 To z + 1 Step -1
                                                ASTS(r) = ASTS(r - 1)
                                                APID(r) = APID(r - 1)
                                                ATID(r) = ATID(r - 1)
                                            Next r
                                            ASTS(z) = oneStat.Item(x).Assists
                                            APID(z) = oneStat.Item(x).PlayerID
                                            ATID(z) = oneStat.Item(x).TeamID
                                            z = 5
                                        End If
                                    Next z
                                End If

                                If oneStat.Item(x).Blocks > BLKS(5) Then
                                    For z = 1 To 5
                                        If oneStat.Item(x).Blocks > BLKS(z) Then
                                            For r = 5 To z + 1 Step -1
                                                BLKS(r) = BLKS(r - 1)
                                                BPID(r) = BPID(r - 1)
                                                BTID(r) = BTID(r - 1)
                                            Next r
                                            BLKS(z) = oneStat.Item(x).Blocks
                                            BPID(z) = oneStat.Item(x).PlayerID
                                            BTID(z) = oneStat.Item(x).TeamID
                                            z = 5
                                        End If
                                    Next z
                                End If

                                If oneStat.Item(x).Steals > STLS(5) Then
                                    For z = 1 To 5
                                        If oneStat.Item(x).Steals > STLS(z) Then
                                            For r = 5 To z + 1 Step -1
                                                STLS(r) = STLS(r - 1)
                                                SPID(r) = SPID(r - 1)
                                                STID(r) = STID(r - 1)
                                            Next r
                                            STLS(z) = oneStat.Item(x).Steals
                                            SPID(z) = oneStat.Item(x).PlayerID
                                            STID(z) = oneStat.Item(x).TeamID
                                            z = 5
                                        End If
                                    Next z
                                End If
                            End If
                        Next x
                        ' Clears the reference before the next roster slot reassigns it.
                        oneStat = Nothing
                    End If
                Next k
            Next i
        End If

        ' Leaderboard mode is chosen whenever anyone scored at least one point today. Otherwise
        ' the news list is shown, even when other stats were recorded.
        If PTS(1) > 0 Then

            g_webUI.html("#newsheading", "TODAY'S BEST PERFORMERS", False)

            ' This counter is declared but not incremented in this branch; only the news branch
            ' counts items.
            Dim newsitemcount As Integer = 0

            ' The grid is two columns wide, and every row is emitted as a 220px name cell followed
            ' by a 45px value cell. Cells must therefore be written in pairs to keep names and
            ' numbers aligned.
            result1 = "<div class='ui two column grid'>"
            ' All five sections sit inside this check. If it fails, only the opening and closing
            ' grid tags are sent.
            If TPID(1) > 0 Then
                result1 = result1 & "<div class='ui column' style='width:220px;'>"
                result1 = result1 & "<h4 style='color:#cccccc'>POINTS</h4>"
                result1 = result1 & "</div>"
                result1 = result1 & "<div class='ui column' style='width:45px;'>"
                result1 = result1 & "</div>"

                ' Points show up to five rows. Assists and rebounds show four, and blocks and
                ' steals show three. Empty slots are skipped rather than rendered blank.
                For i = 1 To 5
                    If TPID(i) > 0 Then
                        ' Player details are read from PlayerList by the stored player ID, not
                        ' from the team ID captured with the stat row. The logo therefore follows
                        ' the player's current TeamID.
                        If PlayerList.Item(TPID(i)).TeamID > 0 Then
                            ' A row for a player on League.TeamLoaded gets an orange caret before
                            ' the logo; rows for other teams do not.
                            If PlayerList.Item(TPID(i)).TeamID = League.TeamLoaded Then
                                result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><i class='orange caret right icon'></i><image src ='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(TPID(i)).TeamID).GetLogoPath & "' height='13px' width='13px'>&nbsp;&nbsp;&nbsp;<a playerID = " & PlayerList.Item(TPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#7E8084;background-color:transparent'>" & PlayerList.Item(TPID(i)).GetFirstName() & " " & PlayerList.Item(TPID(i)).GetLastName & "</a></div>"
                            Else
                                result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><image src ='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(TPID(i)).TeamID).GetLogoPath & "' height='13px' width='13px'>&nbsp;&nbsp;&nbsp;<a playerID = " & PlayerList.Item(TPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#7E8084;background-color:transparent'>" & PlayerList.Item(TPID(i)).GetFirstName() & " " & PlayerList.Item(TPID(i)).GetLastName & "</a></div>"
                            End If
                        Else
                            ' A player whose TeamID is not positive gets no logo and an
                            ' abbreviated name in a lighter color. The space appended before Mid
                            ' guarantees one character to take, and Trim removes it again. For
                            ' example, a first name starting with K yields "K. " followed by the
                            ' last name.
                            result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><a playerID = " & PlayerList.Item(TPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#DEDFE0;background-color:transparent'>" & Trim(Mid(PlayerList.Item(TPID(i)).GetFirstName() & " ", 1, 1)) & ". " & PlayerList.Item(TPID(i)).GetLastName & "</a></div>"
                        End If
                        ' The value cell uses the same rank index i as the name cell, so the
                        ' number always matches the player shown beside it.
                        result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:45px;font-size:10pt; color:#DEDFE0'>" & PTS(i) & "</div>"
                    End If
                Next i

                ' Each section header is a full two-cell row: the title in the wide column and an
                ' empty narrow column, keeping the grid in step.
                result1 = result1 & "<div class='ui column' style='width:220px;'>"
                result1 = result1 & "<h4 style='color:#cccccc'>ASSISTS</h4>"
                result1 = result1 & "</div>"
                result1 = result1 & "<div class='ui column' style='width:45px;'>"
                result1 = result1 & "</div>"

                ' Assists are rendered before rebounds, although they were tallied after them.
                ' Only ranks 1 to 4 are shown, even though five are tracked.
                For i = 1 To 4
                    If APID(i) > 0 Then
                        If PlayerList.Item(APID(i)).TeamID > 0 Then
                            If PlayerList.Item(APID(i)).TeamID = League.TeamLoaded Then
                                result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><i class='orange caret right icon'></i><image src ='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(APID(i)).TeamID).GetLogoPath & "' height='13px' width='13px'>&nbsp;&nbsp;&nbsp;<a playerID = " & PlayerList.Item(APID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#7E8084;background-color:transparent'>" & PlayerList.Item(APID(i)).GetFirstName() & " " & PlayerList.Item(APID(i)).GetLastName & "</a></div>"

                            Else
                                result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><image src ='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(APID(i)).TeamID).GetLogoPath & "' height='13px' width='13px'>&nbsp;&nbsp;&nbsp;<a playerID = " & PlayerList.Item(APID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#7E8084;background-color:transparent'>" & PlayerList.Item(APID(i)).GetFirstName() & " " & PlayerList.Item(APID(i)).GetLastName & "</a></div>"
                            End If
                        Else
                            result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><a playerID = " & PlayerList.Item(APID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#DEDFE0;background-color:transparent'>" & Trim(Mid(PlayerList.Item(APID(i)).GetFirstName() & " ", 1, 1)) & ". " & PlayerList.Item(APID(i)).GetLastName & "</a></div>"
                        End If
                        result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:45px;font-size:10pt; color:#DEDFE0'>" & ASTS(i) & "</div>"
                    End If
                Next i

                result1 = result1 & "<div class='ui column' style='width:220px;'>"
                result1 = result1 & "<h4 style='color:#cccccc'>REBOUNDS</h4>"
                result1 = result1 & "</div>"
                result1 = result1 & "<div class='ui column' style='width:45px;'>"
                result1 = result1 & "</div>"

                ' Shows the top four rebound totals; each value is the combined ORebs plus DRebs
                ' stored earlier.
                For i = 1 To 4
                    If RPID(i) > 0 Then
                        If PlayerList.Item(RPID(i)).TeamID > 0 Then
                            If PlayerList.Item(RPID(i)).TeamID = League.TeamLoaded Then
                                result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><i class='orange caret right icon'></i><image src ='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(RPID(i)).TeamID).GetLogoPath & "' height='13px' width='13px'>&nbsp;&nbsp;&nbsp;<a playerID = " & PlayerList.Item(RPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#7E8084;background-color:transparent'>" & PlayerList.Item(RPID(i)).GetFirstName() & " " & PlayerList.Item(RPID(i)).GetLastName & "</a></div>"
                            Else
                                result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><image src ='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(RPID(i)).TeamID).GetLogoPath & "' height='13px' width='13px'>&nbsp;&nbsp;&nbsp;<a playerID = " & PlayerList.Item(RPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#7E8084;background-color:transparent'>" & PlayerList.Item(RPID(i)).GetFirstName() & " " & PlayerList.Item(RPID(i)).GetLastName & "</a></div>"
                            End If
                        Else
                            result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><a playerID = " & PlayerList.Item(RPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#DEDFE0;background-color:transparent'>" & Trim(Mid(PlayerList.Item(RPID(i)).GetFirstName() & " ", 1, 1)) & ". " & PlayerList.Item(RPID(i)).GetLastName & "</a></div>"
                        End If
                        result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:45px;font-size:10pt; color:#DEDFE0'>" & REBS(i) & "</div>"
                    End If
                Next i

                result1 = result1 & "<div class='ui column' style='width:220px;'>"
                result1 = result1 & "<h4 style='color:#cccccc'>BLOCKS</h4>"
                result1 = result1 & "</div>"
                result1 = result1 & "<div class='ui column' style='width:45px;'>"
                result1 = result1 & "</div>"

                ' Blocks list only the top three of the five tracked ranks.
                For i = 1 To 3
                    If BPID(i) > 0 Then
                        If PlayerList.Item(BPID(i)).TeamID > 0 Then
                            If PlayerList.Item(BPID(i)).TeamID = League.TeamLoaded Then
                                result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><i class='orange caret right icon'></i><image src ='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(BPID(i)).TeamID).GetLogoPath & "' height='13px' width='13px'>&nbsp;&nbsp;&nbsp;<a playerID = " & PlayerList.Item(BPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#7E8084;background-color:transparent'>" & PlayerList.Item(BPID(i)).GetFirstName() & " " & PlayerList.Item(BPID(i)).GetLastName & "</a></div>"
                            Else
                                result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><image src ='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(BPID(i)).TeamID).GetLogoPath & "' height='13px' width='13px'>&nbsp;&nbsp;&nbsp;<a playerID = " & PlayerList.Item(BPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#7E8084;background-color:transparent'>" & PlayerList.Item(BPID(i)).GetFirstName() & " " & PlayerList.Item(BPID(i)).GetLastName & "</a></div>"
                            End If
                        Else
                            result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><a playerID = " & PlayerList.Item(BPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#DEDFE0;background-color:transparent'>" & Trim(Mid(PlayerList.Item(BPID(i)).GetFirstName() & " ", 1, 1)) & ". " & PlayerList.Item(BPID(i)).GetLastName & "</a></div>"
                        End If
                        result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:45px;font-size:10pt; color:#DEDFE0'>" & BLKS(i) & "</div>"
                    End If
                Next i

                result1 = result1 & "<div class='ui column' style='width:220px;'>"
                result1 = result1 & "<h4 style='color:#cccccc'>STEALS</h4>"
                result1 = result1 & "</div>"
                result1 = result1 & "<div class='ui column' style='width:45px;'>"
                result1 = result1 & "</div>"

                ' Steals also list only three ranks. This is the last section, so the grid is
                ' closed right after it.
                For i = 1 To 3
                    If SPID(i) > 0 Then
                        If PlayerList.Item(SPID(i)).TeamID > 0 Then
                            If PlayerList.Item(SPID(i)).TeamID = League.TeamLoaded Then
                                result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><i class='orange caret right icon'></i><image src ='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(SPID(i)).TeamID).GetLogoPath & "' height='13px' width='13px'>&nbsp;&nbsp;&nbsp;<a playerID = " & PlayerList.Item(SPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#7E8084;background-color:transparent'>" & PlayerList.Item(SPID(i)).GetFirstName() & " " & PlayerList.Item(SPID(i)).GetLastName & "</a></div>"
                            Else
                                result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><image src ='disk://graphics/logos/" & TeamList.Item(PlayerList.Item(SPID(i)).TeamID).GetLogoPath & "' height='13px' width='13px'>&nbsp;&nbsp;&nbsp;<a playerID = " & PlayerList.Item(SPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#7E8084;background-color:transparent'>" & PlayerList.Item(SPID(i)).GetFirstName() & " " & PlayerList.Item(SPID(i)).GetLastName & "</a></div>"
                            End If
                        Else
                            result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:220px;'><a playerID = " & PlayerList.Item(SPID(i)).PlayerID & " class ='player-link' style='font-size:10pt; color:#DEDFE0;background-color:transparent'>" & Trim(Mid(PlayerList.Item(SPID(i)).GetFirstName() & " ", 1, 1)) & ". " & PlayerList.Item(SPID(i)).GetLastName & "</a></div>"
                        End If
                        result1 = result1 & "<div class='ui column' style='margin-top:-22px;width:45px;font-size:10pt; color:#DEDFE0'>" & STLS(i) & "</div>"
                    End If
                Next i
            End If

            ' Closes the grid div opened at the start of the leaderboard branch; this runs whether
            ' or not any sections were written.
            result1 = result1 & "</div>"
            ' Replaces the whole contents of #newsarea rather than appending, so each call redraws
            ' the panel from scratch.
            g_webUI.html("#newsarea", result1, False)

        Else
            ' In news mode both the heading and the area are overwritten, so no leaderboard markup
            ' from an earlier call remains.
            g_webUI.html("#newsheading", "LEAGUE NEWS", False)

            Dim newsitemcount As Integer = 0

            ' A one-column grid is used here; each story is a single 275px cell.
            result1 = "<div class='ui one column grid'>"
            ' Below 1000 the query filters on the loaded conference. A value of 1000 or more drops
            ' the Conf filter and lists the day's stories from every conference. Both queries use
            ' League.GameDate rather than intDay4Sim.
            If ConferenceLoaded < 1000 Then
                ' Results come back as a list of column-name dictionaries, ordered by StoryValue
                ' from highest to lowest, so the strongest stories render first.
                NewsItems = g_gameDB.loadDataListSQL("SELECT * FROM MediaNews WHERE Day = " & League.GameDate & " AND Conf = " & ConferenceLoaded & " ORDER BY StoryValue DESC")
            Else
                NewsItems = g_gameDB.loadDataListSQL("SELECT * FROM MediaNews WHERE Day = " & League.GameDate & " ORDER BY StoryValue DESC")
            End If
            For Each item In NewsItems
                ' Stories with StoryValue below 1 are fetched but not shown, and they do not count
                ' toward newsitemcount.
                If item("StoryValue") >= 1 Then
                    newsitemcount += 1
                    ' Only the first shown story keeps the default top spacing. Later ones get a
                    ' negative top margin to tighten the list.
                    If newsitemcount = 1 Then
                        result1 = result1 & "<div class='ui column' style='width:275px;'>"
                    Else
                        result1 = result1 & "<div class='ui column' style='width:275px; margin-top:-15px'>"
                    End If
                    ' A story tied to a team gets a label in that team's primary color. A story
                    ' with MainTeam 0 or less gets a plain black, non-link label.
                    If item("MainTeam") > 0 Then
                        ' PrimeColor is treated as an OLE color value. FromOle turns it into a
                        ' Color, and ToHtml gives a CSS-ready string for the background.
                        Dim sTeamColor As String = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(item("MainTeam")).PrimeColor))
                        ' Only a player story (PersonType "P") links to the player card, with RefID
                        ' in the playerID attribute. Other stories hold a coach, team or recruit ID,
                        ' or 0, in RefID, so their label has no link.
                        If item("PersonType") = "P" Then
                            result1 = result1 & "<a class='ui tiny label player-link' style='color:white;background-color:" & sTeamColor & "' playerID=" & item("RefID") & ">" & item("Title") & "</a>"
                        Else
                            result1 = result1 & "<a class='ui tiny label' style='color:white;background-color:" & sTeamColor & "'>" & item("Title") & "</a>"
                        End If
                    Else
                        ' This label is a div rather than an anchor, so it carries no click
                        ' behavior.
                        result1 = result1 & "<div class='ui tiny label' style='color:white;background-color:black'>" & item("Title") & "</div>"
                    End If
                    ' The story body sits under the label after a line break and is inserted
                    ' as-is, so any markup in the Story column is rendered as HTML.
                    result1 = result1 & "<br><span style='font-size:9pt; color:#DEDFE0;background-color:transparent'>" & item("Story") & "</span>"
                    result1 = result1 & "</div>"
                End If
            Next
            ' Closes the one-column grid, then the finished markup replaces #newsarea in the same
            ' way as in the leaderboard branch.
            result1 = result1 & "</div>"
            g_webUI.html("#newsarea", result1, False)
        End If

        Return strHTML.ToString()

    End Function

End Class
