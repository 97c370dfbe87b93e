' Builds the HTML for a tournament bracket view and pushes it into page elements through the WebUI
' object. A single method reads the requested view number and region from the page's JSON, records
' the region in the class's shared fields, blanks the fifteen fixed bracket slots, then walks
' every game in ScheduleList. Each game that matches the view (and, in most branches, the region)
' gets two list rows: top and bottom team, with color, logo, seed, school name and score. The
' games are counted in the order they are found, and that count picks which slot receives the
' markup.
Imports ElectricUI

Partial Public Class dayschedule
    Inherits BasePageHandler

    ''' <summary>
    ''' Called with the page's WebUI and the JSON data it sent; reads "iView" and "region", renders
    ''' the matching games into the bracket, and always returns Nothing. It reads ScheduleList and
    ''' TeamList and writes iRegionSelected and LastRegionView, so those lists must already be
    ''' loaded before it runs.
    ''' </summary>
    Function loadShowBracket(ByVal webui As WebUI, ByVal jsonObj As Object)
        ' View number that selects the branch below: 20 through 89 fill the numbered TGame
        ' elements, while values up to 19 or from 90 up fill the fixed bracket slots.
        Dim ishow As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iView", Nothing)
        ' Stored in the class field rather than a local, so other methods of dayschedule see the
        ' region that was last requested.
        iRegionSelected = HelperLib.getValueFromJSDataObject(jsonObj, "region", Nothing)

        ' LastRegionView keeps the same region value, so later code can tell which region the
        ' bracket page last showed.
        LastRegionView = iRegionSelected

        ' Markup for one game: the top row plus the bottom row, built fresh for each matching game
        ' before it is written to a slot.
        Dim game As String = ""
        Dim topTeamColor As String = ""
        Dim bottomTeamColor As String = ""
        ' Running count of matching games. It is never reset inside the loops, so it counts across
        ' all schedule lists, and each value maps to exactly one slot.
        Dim ii As Integer = 0
        Dim gl As Integer
        Dim gn As Integer

        ' Placeholder game with two empty rows, using the same team-top and team-bottom classes
        ' that the filled rows use.
        game = "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
        game = game & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"
        ' All fifteen fixed slots are blanked first, so a slot that no matching game reaches shows
        ' empty rows instead of markup left from an earlier view. The TGame elements are not reset
        ' here.
        webui.html("#EastR1_1", game, False)
        webui.html("#EastR1_2", game, False)
        webui.html("#EastR1_3", game, False)
        webui.html("#EastR1_4", game, False)
        webui.html("#WestR1_1", game, False)
        webui.html("#WestR1_2", game, False)
        webui.html("#WestR1_3", game, False)
        webui.html("#WestR1_4", game, False)
        webui.html("#EastR2_1", game, False)
        webui.html("#EastR2_2", game, False)
        webui.html("#WestR2_1", game, False)
        webui.html("#WestR2_2", game, False)
        webui.html("#EastR3", game, False)
        webui.html("#WestR3", game, False)
        webui.html("#Finals", game, False)

        ' Three paths follow. Views up to 19 or from 90 fill the fixed bracket slots, split
        ' further by region. Everything in between, for example ishow = 50, skips the region test
        ' and goes to the TGame branch at the end.
        If ishow <= 19 Or ishow >= 90 Then
            ' Region 5 with a view of 90 or above uses its own short mappings of only three games
            ' each, instead of the full fifteen-slot layout.
            If ishow >= 90 And iRegionSelected = 5 Then
                ' For view 90 in region 5 the three matches fill, in order, WestR3, EastR3 and
                ' then Finals.
                If ishow = 90 Then
                    ' Schedule lists 1 through 142 are scanned in order, and so are the items in
                    ' each list. Slot assignment therefore depends on that scan order, not on any
                    ' field of the game.
                    For gl = 1 To 142
                        ' Items are read from 1 to Count, so each list is indexed from 1. An empty
                        ' list gives gn = 0 and the inner loop does not run.
                        gn = ScheduleList(gl).Count
                        For gx = 1 To gn
                            ' A game counts only if its tournament number equals the view, its
                            ' region equals the selected region, and it does not come from list
                            ' 122. Games in list 122 are never shown on this path even when they
                            ' match.
                            If ScheduleList(gl).Item(gx).TournamentNumber = ishow And ScheduleList(gl).Item(gx).Region = iRegionSelected And gl <> 122 Then
                                ' The counter goes up before the markup is built, so the first
                                ' matching game has ii = 1 and goes to the first slot of the
                                ' mapping below.
                                ii += 1
                                game = ""
                                ' A game with no home team (Home not above 0) gets two unstyled
                                ' empty rows, whatever its visitor value is.
                                If ScheduleList(gl).Item(gx).Home > 0 Then
                                    ' PrimeColor holds an OLE color value. FromOle turns it into a
                                    ' Color, and ToHtml gives a string that can go straight into
                                    ' the CSS background-color.
                                    topTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Home).PrimeColor))
                                    ' A score is shown only when it is above 0, as a link whose
                                    ' boxscoreID attribute carries GameNo. A score of 0 leaves the
                                    ' score cell empty, so a real 0 looks the same as a game not
                                    ' yet played.
                                    If ScheduleList(gl).Item(gx).HomeScore > 0 Then
                                        ' The row holds the faded logo from the team's logo path,
                                        ' then "(seed) school name", then the linked score. Team
                                        ' fields are read from TeamList by the Home team number.
                                        game = "<li class='team team-top' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).HomeScore & "</a></span></li>"
                                    Else
                                        game = "<li class='team team-top' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                                    End If
                                    ' The bottom row is the visitor. Without one (Visitor not
                                    ' above 0), the bottom row is an empty, unstyled row, while
                                    ' the home row above keeps its content.
                                    If ScheduleList(gl).Item(gx).Visitor > 0 Then
                                        bottomTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Visitor).PrimeColor))
                                        If ScheduleList(gl).Item(gx).VisitorScore > 0 Then
                                            game = game & "<li class='team team-bottom' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).VisitorScore & "</a></span></li>"
                                        Else
                                            game = game & "<li class='team team-bottom' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                                        End If
                                    Else
                                        ' Only the bottom row is added here, after the home row
                                        ' already built above, so the game still has exactly two
                                        ' rows.
                                        game = game & "<li class='team team-bottom'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                    End If
                                Else
                                    ' Both rows are added to the empty string set at the start of
                                    ' this game, which keeps the two-row shape the slots expect.
                                    game = game & "<li class='team team-top'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                    game = game & "<li class='team team-bottom'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                End If
                                ' The first three matches go to WestR3, EastR3 and Finals. A
                                ' fourth or later match is counted but written nowhere.
                                If ii = 1 Then
                                    webui.html("#WestR3", game, False)
                                Else
                                    If ii = 2 Then
                                        webui.html("#EastR3", game, False)
                                    Else
                                        If ii = 3 Then
                                            webui.html("#Finals", game, False)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                Else
                    ' Views above 90 in region 5 use the same filter and row layout, but a
                    ' different three-slot mapping.
                    For gl = 1 To 142
                        gn = ScheduleList(gl).Count
                        For gx = 1 To gn
                            ' Same filter as the view-90 path, list 122 included in the exclusion.
                            If ScheduleList(gl).Item(gx).TournamentNumber = ishow And ScheduleList(gl).Item(gx).Region = iRegionSelected And gl <> 122 Then
                                ii += 1
                                game = ""
                                ' Row building is the same as above: home on top, visitor on
                                ' bottom, empty rows for missing teams, and linked scores only
                                ' when above 0.
                                If ScheduleList(gl).Item(gx).Home > 0 Then
                                    topTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Home).PrimeColor))
                                    If ScheduleList(gl).Item(gx).HomeScore > 0 Then
                                        game = "<li class='team team-top' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).HomeScore & "</a></span></li>"
                                    Else
                                        game = "<li class='team team-top' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                                    End If
                                    If ScheduleList(gl).Item(gx).Visitor > 0 Then
                                        bottomTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Visitor).PrimeColor))
                                        If ScheduleList(gl).Item(gx).VisitorScore > 0 Then
                                            game = game & "<li class='team team-bottom' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).VisitorScore & "</a></span></li>"
                                        Else
                                            game = game & "<li class='team team-bottom' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                                        End If
                                    Else
                                        game = game & "<li class='team team-bottom'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                    End If
                                Else
                                    game = game & "<li class='team team-top'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                    game = game & "<li class='team team-bottom'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                End If
                                ' Here the three matches fill WestR2_1, WestR2_2 and WestR3, in
                                ' that order. Later matches are ignored.
                                If ii = 1 Then
                                    webui.html("#WestR2_1", game, False)
                                Else
                                    If ii = 2 Then
                                        webui.html("#WestR2_2", game, False)
                                    Else
                                        If ii = 3 Then
                                            webui.html("#WestR3", game, False)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            Else
                ' Views 1 and 2, and view 90 for any region other than 5 (region 5 was taken by
                ' the branch above), use the full fifteen-slot layout.
                If ishow = 1 Or ishow = 2 Or ishow = 90 Then
                    For gl = 1 To 142
                        gn = ScheduleList(gl).Count
                        For gx = 1 To gn
                            ' Same region filter and list 122 exclusion as the region 5 paths.
                            If ScheduleList(gl).Item(gx).TournamentNumber = ishow And ScheduleList(gl).Item(gx).Region = iRegionSelected And gl <> 122 Then
                                ii += 1
                                game = ""
                                If ScheduleList(gl).Item(gx).Home > 0 Then
                                    ' For the 11th and 12th matching games the rows are swapped:
                                    ' the visitor goes in the top row and the home team in the
                                    ' bottom row. For any other count the home team stays on top.
                                    ' For example, the 11th game lands in EastR2_2 with its
                                    ' visitor shown first.
                                    If ii = 11 Or ii = 12 Then
                                        If ScheduleList(gl).Item(gx).Visitor > 0 Then
                                            ' The visitor color is kept in bottomTeamColor even
                                            ' though, in this swapped case, it styles the top row.
                                            bottomTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Visitor).PrimeColor))
                                            If ScheduleList(gl).Item(gx).VisitorScore > 0 Then
                                                game = "<li class='team team-top' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).VisitorScore & "</a></span></li>"
                                            Else
                                                game = "<li class='team team-top' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                                            End If
                                        Else
                                            ' A missing visitor in the swapped case still leaves
                                            ' an empty top row, so the home team below stays in
                                            ' the bottom position.
                                            game = "<li class='team team-top'><span class='team2'></span><span class='score'></span></li>"
                                        End If
                                        ' The home team is only confirmed present (Home above 0)
                                        ' by the enclosing test. Its row is added after the
                                        ' visitor row, so it ends up at the bottom.
                                        topTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Home).PrimeColor))
                                        If ScheduleList(gl).Item(gx).HomeScore > 0 Then
                                            game = game & "<li class='team team-bottom' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).HomeScore & "</a></span></li>"
                                        Else
                                            game = game & "<li class='team team-bottom' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                                        End If
                                    Else
                                        ' Normal order for every count other than 11 and 12: the
                                        ' home row is built first, as the top row.
                                        topTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Home).PrimeColor))
                                        If ScheduleList(gl).Item(gx).HomeScore > 0 Then
                                            game = "<li class='team team-top' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).HomeScore & "</a></span></li>"
                                        Else
                                            game = "<li class='team team-top' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                                        End If
                                        If ScheduleList(gl).Item(gx).Visitor > 0 Then
                                            bottomTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Visitor).PrimeColor))
                                            If ScheduleList(gl).Item(gx).VisitorScore > 0 Then
                                                game = game & "<li class='team team-bottom' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).VisitorScore & "</a></span></li>"
                                            Else
                                                game = game & "<li class='team team-bottom' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                                            End If
                                        Else
                                            game = game & "<li class='team team-bottom'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                        End If
                                    End If
                                Else
                                    ' No home team: both rows are empty for this game, including
                                    ' the swapped counts 11 and 12.
                                    game = game & "<li class='team team-top'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                    game = game & "<li class='team team-bottom'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                End If
                                ' The fifteen matches are spread across both halves in a fixed
                                ' order. Counts 1 to 8 are the first-round slots (WestR1_1,
                                ' EastR1_1, EastR1_4, WestR1_4, WestR1_3, EastR1_3, EastR1_2,
                                ' WestR1_2), 9 to 12 are the second-round slots, 13 and 14 are
                                ' WestR3 and EastR3, and 15 is Finals. For example, the third
                                ' match goes to EastR1_4. A 16th or later match is ignored.
                                If ii = 1 Then
                                    webui.html("#WestR1_1", game, False)
                                Else
                                    If ii = 2 Then
                                        webui.html("#EastR1_1", game, False)
                                    Else
                                        If ii = 3 Then
                                            webui.html("#EastR1_4", game, False)
                                        Else
                                            If ii = 4 Then
                                                webui.html("#WestR1_4", game, False)
                                            Else
                                                If ii = 5 Then
                                                    webui.html("#WestR1_3", game, False)
                                                Else
                                                    If ii = 6 Then
                                                        webui.html("#EastR1_3", game, False)
                                                    Else
                                                        If ii = 7 Then
                                                            webui.html("#EastR1_2", game, False)
                                                        Else
                                                            If ii = 8 Then
                                                                webui.html("#WestR1_2", game, False)
                                                            Else
                                                                If ii = 9 Then
                                                                    webui.html("#WestR2_1", game, False)
                                                                Else
                                                                    If ii = 10 Then
                                                                        webui.html("#EastR2_1", game, False)
                                                                    Else
                                                                        ' The 11th and 12th matches, the ones built with
                                                                        ' swapped rows above, go into EastR2_2 and WestR2_2.
                                                                        If ii = 11 Then
                                                                            webui.html("#EastR2_2", game, False)
                                                                        Else
                                                                            If ii = 12 Then
                                                                                webui.html("#WestR2_2", game, False)
                                                                            Else
                                                                                If ii = 13 Then
                                                                                    webui.html("#WestR3", game, False)
                                                                                Else
                                                                                    If ii = 14 Then
                                                                                        webui.html("#EastR3", game, False)
                                                                                    Else
                                                                                        If ii = 15 Then
                                                                                            webui.html("#Finals", game, False)
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                Else
                    ' This covers the other views up to 19 for any region, and views above 90
                    ' outside region 5. It has no list 122 exclusion and uses only the West half
                    ' of the bracket.
                    For gl = 1 To 142
                        gn = ScheduleList(gl).Count
                        For gx = 1 To gn
                            ' Only the tournament number and region are checked here, so games
                            ' from list 122 count too.
                            If ScheduleList(gl).Item(gx).TournamentNumber = ishow And ScheduleList(gl).Item(gx).Region = iRegionSelected Then
                                ii += 1
                                game = ""
                                ' The rows are built in the usual order, home over visitor, with
                                ' the same rules for missing teams and scores of 0.
                                If ScheduleList(gl).Item(gx).Home > 0 Then
                                    topTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Home).PrimeColor))
                                    If ScheduleList(gl).Item(gx).HomeScore > 0 Then
                                        game = "<li class='team team-top' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).HomeScore & "</a></span></li>"
                                    Else
                                        game = "<li class='team team-top' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                                    End If
                                    If ScheduleList(gl).Item(gx).Visitor > 0 Then
                                        bottomTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Visitor).PrimeColor))
                                        If ScheduleList(gl).Item(gx).VisitorScore > 0 Then
                                            game = game & "<li class='team team-bottom' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).VisitorScore & "</a></span></li>"
                                        Else
                                            game = game & "<li class='team team-bottom' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                                        End If
                                    Else
                                        game = game & "<li class='team team-bottom'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                    End If
                                Else
                                    game = game & "<li class='team team-top'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                    game = game & "<li class='team team-bottom'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                                End If
                                ' The seven matches fill WestR1_1, WestR1_4, WestR1_3, WestR1_2,
                                ' WestR2_1, WestR2_2 and WestR3, in that order. The East slots and
                                ' Finals stay as the blank placeholders set at the start.
                                If ii = 1 Then
                                    webui.html("#WestR1_1", game, False)
                                Else
                                    If ii = 2 Then
                                        webui.html("#WestR1_4", game, False)
                                    Else
                                        If ii = 3 Then
                                            webui.html("#WestR1_3", game, False)
                                        Else
                                            If ii = 4 Then
                                                webui.html("#WestR1_2", game, False)
                                            Else
                                                If ii = 5 Then
                                                    webui.html("#WestR2_1", game, False)
                                                Else
                                                    If ii = 6 Then
                                                        webui.html("#WestR2_2", game, False)
                                                    Else
                                                        If ii = 7 Then
                                                            webui.html("#WestR3", game, False)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            End If
        Else
            ' Views 20 through 89 ignore the region and list 122 entirely: every game whose
            ' tournament number equals the view is shown.
            For gl = 1 To 142
                gn = ScheduleList(gl).Count
                For gx = 1 To gn
                    ' Only the tournament number is tested, so games from every region match.
                    If ScheduleList(gl).Item(gx).TournamentNumber = ishow Then
                        ii += 1
                        game = ""
                        ' The row layout is the same as in the bracket branches: home on top,
                        ' visitor below, empty rows for missing teams.
                        If ScheduleList(gl).Item(gx).Home > 0 Then
                            topTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Home).PrimeColor))
                            If ScheduleList(gl).Item(gx).HomeScore > 0 Then
                                game = "<li class='team team-top' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).HomeScore & "</a></span></li>"
                            Else
                                game = "<li class='team team-top' style='background-color:" & topTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).HomeSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Home).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                            End If
                            If ScheduleList(gl).Item(gx).Visitor > 0 Then
                                bottomTeamColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(ScheduleList(gl).Item(gx).Visitor).PrimeColor))
                                If ScheduleList(gl).Item(gx).VisitorScore > 0 Then
                                    game = game & "<li class='team team-bottom' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'><a boxscoreID = " & ScheduleList(gl).Item(gx).GameNo & " class='boxscore-link' style='color:white'>" & ScheduleList(gl).Item(gx).VisitorScore & "</a></span></li>"
                                Else
                                    game = game & "<li class='team team-bottom' style='background-color:" & bottomTeamColor & "'><image src='disk://graphics/logos/" & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetLogoPath() & "' style='max-width:46px; max-height:46px; opacity: 0.3'></image><span class='team2'>(" & ScheduleList(gl).Item(gx).VisitorSeed & ") " & TeamList.Item(ScheduleList(gl).Item(gx).Visitor).GetSchoolName() & "</span><span class='score'>" & "" & "</span></li>"
                                End If
                            Else
                                game = game & "<li class='team team-bottom'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                            End If
                        Else
                            game = game & "<li class='team team-top'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                            game = game & "<li class='team team-bottom'>" & "<span class='team2'></span><span class='score'>" & "" & "</span></li>"
                        End If
                        ' The target id is built from the count, so the fourth match goes to
                        ' "#TGame4". There is no upper limit. Any match count needs a matching
                        ' element on the page, and elements left over from a longer earlier list
                        ' are not cleared by this method.
                        webui.html("#TGame" & ii, game, False)
                    End If
                Next
            Next
        End If
        ' The function has no declared return type, and it always returns Nothing after pushing
        ' its markup through webui.
        Return Nothing
    End Function
End Class
