' Builds the coach-facing parts of the 2D game screen. It renders box-score grids and energy bars
' for both lineups, and runs the referee actions that shift each team's standing with the referee
' and can flag a technical. It also records timeout and speed requests, and starts and pauses the
' simulation loop. Everything here works through class-level state shared with the rest of the
' game screen: mInGame and mInGameStats indexed by team (0 home, 1 visitor) and slot 1 to 5, mRef
' for referee mood, mWorking for score and technical flags, and the FastForward, GamePaused and
' ContinueOn switches. loadPlay must set those switches before ResumeGame starts its loop, and
' pauseGame ends that loop by setting GamePaused.
Imports System.Data.SQLite
Imports Microsoft.VisualBasic.FileIO
Imports ElectricUI

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

#Region "Game Variables"

#End Region

    ''' <summary>
    ''' Rebuilds both teams' stat panels from scratch on every call, visitors (index 1) into
    ''' #visitorstats and home (index 0) into #homestats, and then refreshes the energy bars. Each
    ''' panel is a ten-column header row followed by one row for each of the five on-court slots,
    ''' then a five-column grid of progress bars.
    ''' </summary>
    Private Sub UpdateGameScreenStats()

        ' The header widths here must match the data cell widths used in the row loop below, or
        ' the columns will not line up.
        Dim output As String = "<div class='gridlabels'>"
        output &= "<div class='ui ten column grid'>"

        output &= "<div class='ui column' style='width:25px; height:25px'>"
        output &= "<center><label>#</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:113px; height:25px'>"
        output &= "<label>PLAYER</label>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>FLS</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>PTS</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>AST</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>REB</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>STL</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>BLK</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:30px; height:25px'>"
        output &= "<center><label>TO</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:63px; height:25px'>"
        output &= "<center><label>FG</label></center>"
        output &= "</div>"

        ' Slots are read from 1 to 5, so the player arrays are expected to be filled at those
        ' indexes for both teams.
        Dim x As Integer
        For x = 1 To 5
            output &= "<div class='ui column' style='width:25px; height:25px'>"
            output &= "<center><label>" & mInGame(1, x).JerseyNumber & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:113px; height:25px'>"
            ' Shows the first initial and the last name. For example, first name "Marcus" and last
            ' name "Hill" display as "M. Hill"; an empty first name leaves only ". Hill".
            output &= "<label>" & Trim(Mid(mInGame(1, x).FirstName, 1, 1)) & ". " & mInGame(1, x).LastName & "</label>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            output &= "<center><label>" & mInGameStats(1, x).Fouls & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            output &= "<center><label>" & mInGameStats(1, x).Points & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            output &= "<center><label>" & mInGameStats(1, x).Assists & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            ' Because + binds tighter than &, the offensive and defensive rebounds are added as
            ' numbers before they are joined into the text. For example, 2 offensive and 5
            ' defensive rebounds show as 7, not "25".
            output &= "<center><label>" & mInGameStats(1, x).ORebs + mInGameStats(1, x).DRebs & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            output &= "<center><label>" & mInGameStats(1, x).Steals & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            output &= "<center><label>" & mInGameStats(1, x).Blocks & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:30px; height:25px'>"
            output &= "<center><label>" & mInGameStats(1, x).Turnovers & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:63px; height:25px'>"
            ' Field goals display as made-attempted. For example, 4 made on 9 attempts shows as
            ' "4-9".
            output &= "<center><label>" & mInGameStats(1, x).FGM & "-" & mInGameStats(1, x).FGA & "</label></center>"
            output &= "</div>"

        Next

        ' Closes the ten-column grid and then the outer gridlabels wrapper, in the reverse order
        ' they were opened.
        output &= "</div>"
        output &= "</div>"

        output &= "<br><br><br>"
        output &= "<div class='ui five column grid'>"
        For x = 1 To 5
            output &= "<div class='ui column' style='width:92px'>"
            ' The ids progressv1 to progressv5 are given in slot order, so bar x always belongs to
            ' visitor slot x. The matching home ids use the prefix progressh.
            output &= "<div class='ui small indicating progress' id='progressv" & x & "'>"
            output &= "<div class='bar'></div>"
            ' A last name longer than 13 characters gets an 8px label instead of 10px so it fits
            ' the 92px bar. Energy is truncated with Int, so 67.9 shows as "(67%)".
            If mInGame(1, x).LastName.Length > 13 Then
                output &= "<div class='label' style='color:white; font-size:8px'>" & mInGame(1, x).LastName & "<br>(" & Int(mInGame(1, x).Rating_CurrentEnergy) & "%)</div>"
            Else
                output &= "<div class='label' style='color:white; font-size:10px'>" & mInGame(1, x).LastName & "<br>(" & Int(mInGame(1, x).Rating_CurrentEnergy) & "%)</div>"
            End If

            output &= "</div>"
            output &= "</div>"
        Next
        output &= "</div>"

        ' The visitor panel is written before output is reused for the home panel; the string is
        ' reset on the next line rather than appended to.
        g_webUI.html("#visitorstats", output, False)

        output = "<div class='gridlabels'>"
        output &= "<div class='ui ten column grid'>"

        output &= "<div class='ui column' style='width:25px; height:25px'>"
        output &= "<center><label>#</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:113px; height:25px'>"
        output &= "<label>PLAYER</label>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>FLS</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>PTS</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>AST</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>REB</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>STL</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:38px; height:25px'>"
        output &= "<center><label>BLK</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:30px; height:25px'>"
        output &= "<center><label>TO</label></center>"
        output &= "</div>"

        output &= "<div class='ui column' style='width:63px; height:25px'>"
        output &= "<center><label>FG</label></center>"
        output &= "</div>"

        ' Same row layout as the visitor loop, but it reads team index 0.
        For x = 1 To 5
            output &= "<div class='ui column' style='width:25px; height:25px'>"
            output &= "<center><label>" & mInGame(0, x).JerseyNumber & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:113px; height:25px'>"
            output &= "<label>" & Trim(Mid(mInGame(0, x).FirstName, 1, 1)) & ". " & mInGame(0, x).LastName & "</label>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            output &= "<center><label>" & mInGameStats(0, x).Fouls & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            output &= "<center><label>" & mInGameStats(0, x).Points & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            output &= "<center><label>" & mInGameStats(0, x).Assists & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            output &= "<center><label>" & mInGameStats(0, x).ORebs + mInGameStats(0, x).DRebs & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            output &= "<center><label>" & mInGameStats(0, x).Steals & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:38px; height:25px'>"
            output &= "<center><label>" & mInGameStats(0, x).Blocks & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:30px; height:25px'>"
            output &= "<center><label>" & mInGameStats(0, x).Turnovers & "</label></center>"
            output &= "</div>"

            output &= "<div class='ui column' style='width:63px; height:25px'>"
            output &= "<center><label>" & mInGameStats(0, x).FGM & "-" & mInGameStats(0, x).FGA & "</label></center>"
            output &= "</div>"

        Next
        output &= "</div>"
        output &= "</div>"

        output &= "<br><br><br>"
        output &= "<div class='ui five column grid'>"
        For x = 1 To 5
            output &= "<div class='ui column' style='width:92px'>"
            output &= "<div class='ui small indicating progress' id='progressh" & x & "'>"
            output &= "<div class='bar'></div>"
            If mInGame(0, x).LastName.Length > 13 Then
                output &= "<div class='label' style='color:white; font-size:8px'>" & mInGame(0, x).LastName & "<br>(" & Int(mInGame(0, x).Rating_CurrentEnergy) & "%)</div>"
            Else
                output &= "<div class='label' style='color:white; font-size:10px'>" & mInGame(0, x).LastName & "<br>(" & Int(mInGame(0, x).Rating_CurrentEnergy) & "%)</div>"
            End If

            output &= "</div>"
            output &= "</div>"


        Next
        output &= "</div>"

        ' Both panels, including their progress elements, are written before the energy scripts
        ' below run.
        g_webUI.html("#homestats", output, False)

        ' Under FastForward the bar updates are skipped, but the HTML above is still rebuilt. Each
        ' value is the truncated energy passed through AdjustEN and sent as a quoted string, slots
        ' 1 to 5 in order.
        If FastForward = False Then
            g_webUI.executeJavaScript("vbUpdateProgressV('" & AdjustEN(CInt(Int(mInGame(1, 1).Rating_CurrentEnergy))) & "', '" & AdjustEN(CInt(Int(mInGame(1, 2).Rating_CurrentEnergy))) & "', '" & AdjustEN(CInt(Int(mInGame(1, 3).Rating_CurrentEnergy))) & "', '" & AdjustEN(CInt(Int(mInGame(1, 4).Rating_CurrentEnergy))) & "', '" & AdjustEN(CInt(Int(mInGame(1, 5).Rating_CurrentEnergy))) & "')")
            g_webUI.executeJavaScript("vbUpdateProgressH('" & AdjustEN(CInt(Int(mInGame(0, 1).Rating_CurrentEnergy))) & "', '" & AdjustEN(CInt(Int(mInGame(0, 2).Rating_CurrentEnergy))) & "', '" & AdjustEN(CInt(Int(mInGame(0, 3).Rating_CurrentEnergy))) & "', '" & AdjustEN(CInt(Int(mInGame(0, 4).Rating_CurrentEnergy))) & "', '" & AdjustEN(CInt(Int(mInGame(0, 5).Rating_CurrentEnergy))) & "')")
        End If

    End Sub

    ''' <summary>
    ''' Entry point called from the page. It reads iTeam from the script data and hands it to
    ''' WorkRef, and always returns Nothing.
    ''' </summary>
    Public Function loadWorkRef(webui As WebUI, ByVal jsonObj As Object) As Object

        ' 0 selects the home branch in WorkRef; any other value falls into the visitor branch.
        Dim intTeam As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iTeam", Nothing)
        WorkRef(intTeam)

        Return Nothing
    End Function

    ''' <summary>
    ''' One "work the referee" complaint. Each call adds to the team's complaint count, and every
    ''' 20th call lowers the referee's Tolerance by 5. It then rolls to decide whether the referee
    ''' warns, considers or ignores the coach, and enough warnings can set the team's technical flag
    ''' in mWorking. Watch mode, or a team leading by 20 or more, makes the call do nothing at all,
    ''' not even counting.
    ''' </summary>
    Private Sub WorkRef(ByRef intTeam As Integer)


        'checks for blowouts
        If GamePlayType = enumPlayType.Watch Then Exit Sub
        ' The team making the complaint must not be ahead by 20 or more. A trailing or close team
        ' always gets through.
        If intTeam = 0 And (mWorking.ScoreHome - mWorking.ScoreAway >= 20) Then Exit Sub
        If intTeam = 1 And (mWorking.ScoreAway - mWorking.ScoreHome >= 20) Then Exit Sub


        If intTeam = 0 Then
            ' HomeTimesWorked works as a counter that resets every 20 complaints. After each reset
            ' Tolerance drops by 5, which widens the range of rolls that end in a warning.
            mRef.HomeTimesWorked += 1
            If mRef.HomeTimesWorked >= 20 Then
                mRef.Tolerance -= 5
                mRef.HomeTimesWorked = 0
            End If

            ' Worked example with Tolerance 70: a roll above 70 gives a warning and favor -1; a
            ' roll below Int(70/7) = 10 gives favor +1; anything from 10 to 70 is ignored.
            Dim intOdds As Integer = RandomRange(1, 100)
            If intOdds > mRef.Tolerance Then 'successful complaint
                mRef.HomeFavor -= 1
                Dim strBadNews As String = mTeam(0).SchoolName & " - The referee warns the coach."
                If Not FastForward Then
                    ' Backslashes are doubled before apostrophes are escaped so the text stays
                    ' valid inside the single-quoted script literal. Reversing the order would
                    ' double the backslashes added for the apostrophes.
                    g_webUI.executeJavaScript("showToastbad('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            ElseIf intOdds < Int(mRef.Tolerance / 7) Then 'minorly successful
                mRef.HomeFavor += 1
                Dim strBadNews As String = mTeam(0).SchoolName & " - The referee considers the complaint."
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastgood('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            Else 'no effect
                Dim strBadNews As String = mTeam(0).SchoolName & " - The referee ignores the coach."
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastmeh('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            End If

            ' Each warning lowers favor by 1, so a technical needs at least 8 more net warnings
            ' than favorable outcomes. The flag is set only while HomeTechs is 2 or less.
            ' HomeFavor itself is not reset here, so once the threshold is reached, later calls
            ' set the flag again.
            If mRef.HomeFavor <= -8 And mRef.HomeTechs <= 2 Then
                mWorking.HomeTech = True

            End If

        Else
            ' The visitor side mirrors the home branch but uses the Visitor counters and mTeam(1).
            mRef.VisitorTimesWorked += 1
            If mRef.VisitorTimesWorked >= 20 Then
                mRef.Tolerance -= 5
                mRef.VisitorTimesWorked = 0
            End If

            ' Visitors roll from 1 to 130 rather than 1 to 100. For the same Tolerance, more rolls
            ' land above it, so a visitor complaint ends in a warning more often. For example, at
            ' Tolerance 70 the warning band is 71 to 130.
            Dim intOdds As Integer = RandomRange(1, 130)
            If intOdds > mRef.Tolerance Then 'successful complaint
                mRef.VisitorFavor -= 1
                Dim strBadNews As String = mTeam(1).SchoolName & " - The referee warns the coach."
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastbad('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            ElseIf intOdds < Int(mRef.Tolerance / 7) Then 'minorly successful
                mRef.VisitorFavor += 1
                Dim strBadNews As String = mTeam(1).SchoolName & " - The referee considers the complaint."
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastgood('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            Else 'no effect
                Dim strBadNews As String = mTeam(1).SchoolName & " - The referee ignores the coach."
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastmeh('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            End If

            ' Same threshold of -8 as home, checked against VisitorFavor and VisitorTechs.
            If mRef.VisitorFavor <= -8 And mRef.VisitorTechs <= 2 Then
                mWorking.VisitorTech = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' The player version of working the referee. It names the player in the toasts and uses
    ''' different thresholds: the complaint counter lowers Tolerance only when it equals exactly 25,
    ''' the favorable band is Tolerance/10, and the technical threshold is favor -10. A technical
    ''' here is charged to the player and announced right away with a whistle, an image, a
    ''' play-by-play line and a team-colored label. Unlike WorkRef, this check does not look at the
    ''' team's technical count.
    ''' </summary>
    Private Sub WorkRefPlayer(ByRef intTeam As Integer, ByRef intPlayer As Integer)

        'checks for blowouts
        If GamePlayType = enumPlayType.Watch Then Exit Sub
        If intTeam = 0 And (mWorking.ScoreHome - mWorking.ScoreAway >= 20) Then Exit Sub
        If intTeam = 1 And (mWorking.ScoreAway - mWorking.ScoreHome >= 20) Then Exit Sub


        If intTeam = 0 Then
            mRef.HomeTimesWorked += 1
            ' The counter is tested with = 25, so a value already above 25 would never trigger the
            ' reset. Within this method the counter only ever rises by 1.
            If mRef.HomeTimesWorked = 25 Then
                mRef.Tolerance -= 5
                mRef.HomeTimesWorked = 0
            End If

            ' Worked example with Tolerance 60: a roll above 60 warns the player and gives favor
            ' -1; a roll below Int(60/10) = 6 gives favor +1; anything else is ignored.
            Dim intOdds As Integer = RandomRange(1, 100)
            If intOdds > mRef.Tolerance Then 'successful complaint
                mRef.HomeFavor -= 1
                Dim strBadNews As String = mTeam(intTeam).SchoolName & " - The referee warns " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastbad('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            ElseIf intOdds < Int(mRef.Tolerance / 10) Then 'minorly successful
                mRef.HomeFavor += 1
                Dim strBadNews As String = mTeam(intTeam).SchoolName & " - The referee listens to " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastgood('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            Else 'no effect
                Dim strBadNews As String = mTeam(intTeam).SchoolName & " - The referee ignores " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastmeh('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            End If


            ' Once favor reaches -10, every later player complaint that leaves it at -10 or below
            ' calls another technical, because favor is not restored here.
            If mRef.HomeFavor <= -10 Then
                mWorking.HomeTech = True
                ' The technical is recorded in the player's own game stats as well as in the team
                ' flag.
                mInGameStats(intTeam, intPlayer).Techs += 1

                Dim strSound As String = "whistle"
                PlayGameSound(strSound)

                ' The referee image, the play-by-play text and the #labpbp label are updated even
                ' under FastForward. Only the #pbptxt refresh and the scroll are skipped.
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>", False)

                ' The play-by-play text keeps growing during fast-forward, so the full log is
                ' shown the next time #pbptxt is refreshed.
                sGamePBP &= "<br>" & "The ref has called a technical foul on " & mInGame(intTeam, intPlayer).PlayerName & "!"
                If Not FastForward Then
                    g_webUI.html("#pbptxt", sGamePBP, False)
                    g_webUI.executeJavaScript("vbUpdateScroll()")
                End If

                ' PrimeColor is stored as an OLE color value and converted to an HTML color string
                ' for the label background.
                g_webUI.html("#labpbp", "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(mTeam(intTeam).PrimeColor))) & "; color:white'>" &
                                        "<img style='height:20px; width:20px; margin-top:-4px' src='disk://graphics/logos/" & mTeam(intTeam).LogoPath &
                                        "'> Technical Foul - " & mInGame(intTeam, intPlayer).PlayerName & " </div>", False)

                ' Leaves right after the home technical is announced; the visitor branch simply
                ' reaches the end of the method.
                Exit Sub
            End If

        Else
            ' Same flow as the home branch against the Visitor fields. Unlike WorkRef, visitors
            ' roll from 1 to 100 here, the same range as home.
            mRef.VisitorTimesWorked += 1
            If mRef.VisitorTimesWorked = 25 Then
                mRef.Tolerance -= 5
                mRef.VisitorTimesWorked = 0
            End If

            Dim intOdds As Integer = RandomRange(1, 100)
            If intOdds > mRef.Tolerance Then 'successful complaint
                mRef.VisitorFavor -= 1
                Dim strBadNews As String = mTeam(intTeam).SchoolName & " - The referee warns " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastbad('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            ElseIf intOdds < Int(mRef.Tolerance / 10) Then 'minorly successful
                mRef.VisitorFavor += 1
                Dim strBadNews As String = mTeam(intTeam).SchoolName & " - The referee listens to " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastgood('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            Else 'no effect
                Dim strBadNews As String = mTeam(intTeam).SchoolName & " - The referee ignores " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastmeh('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
            End If

            ' The visitor technical uses the same -10 threshold and the same announcement steps as
            ' home.
            If mRef.VisitorFavor <= -10 Then
                mWorking.VisitorTech = True
                mInGameStats(intTeam, intPlayer).Techs += 1

                Dim strSound As String = "whistle"
                PlayGameSound(strSound)

                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>", False)

                ' As in the home branch, the play-by-play line is appended whether or not the
                ' display is refreshed.
                sGamePBP &= "<br>" & "The ref has called a technical foul on " & mInGame(intTeam, intPlayer).PlayerName & "!"

                If Not FastForward Then
                    g_webUI.html("#pbptxt", sGamePBP, False)
                    g_webUI.executeJavaScript("vbUpdateScroll()")

                End If


                ' Uses the visiting team's color and logo, selected through intTeam.
                g_webUI.html("#labpbp", "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(mTeam(intTeam).PrimeColor))) & "; color:white'>" &
                                        "<img style='height:20px; width:20px; margin-top:-4px' src='disk://graphics/logos/" & mTeam(intTeam).LogoPath &
                                        "'> Technical Foul - " & mInGame(intTeam, intPlayer).PlayerName & " </div>", False)
            End If


        End If
    End Sub

    ''' <summary>
    ''' Entry point called from the page for yelling at the referee. It reads iTeam and passes it to
    ''' YellRef, and returns Nothing.
    ''' </summary>
    Public Function loadYellRef(webui As WebUI, ByVal jsonObj As Object) As Object

        Dim intTeam As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iTeam", Nothing)
        YellRef(intTeam)

        Return Nothing
    End Function

    ''' <summary>
    ''' A stronger protest than WorkRef. Each call adds 10 to the complaint count, so Tolerance
    ''' drops by 5 on every second yell, or sooner if complaints from WorkRef already built up the
    ''' counter. The roll then picks scolded, threatened or ignored, and only the threatened outcome
    ''' can set the technical flag. The same Watch-mode and 20-point blowout exits apply.
    ''' </summary>
    Private Sub YellRef(ByRef intTeam As Integer)

        'checks for blowouts
        If GamePlayType = enumPlayType.Watch Then Exit Sub
        If intTeam = 0 And (mWorking.ScoreHome - mWorking.ScoreAway >= 20) Then Exit Sub
        If intTeam = 1 And (mWorking.ScoreAway - mWorking.ScoreHome >= 20) Then Exit Sub

        ' Records whether this yell ended in a threat, the only outcome that can set a technical
        ' flag.
        Dim blnTechOdds As Boolean
        If intTeam = 0 Then
            ' Adding 10 means two yells in a row reach 20: for example, 0 becomes 10, then 20,
            ' which lowers Tolerance and resets the counter.
            mRef.HomeTimesWorked += 10
            If mRef.HomeTimesWorked >= 20 Then
                mRef.Tolerance -= 5
                mRef.HomeTimesWorked = 0
            End If

            ' Worked example with Tolerance 70: a roll below 35 is a scolding with favor -2; a
            ' roll from 35 to 98 is a threat; only a roll of 99 or more is ignored.
            Dim intOdds As Integer = RandomRange(1, 100)
            If intOdds < Int(mRef.Tolerance / 2) Then 'scolded
                mRef.HomeFavor -= 2
                Dim strBadNews As String = mTeam(0).SchoolName & " - The referee sternly warns the coach."
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastbad('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
                blnTechOdds = False
            ElseIf intOdds < 99 Then 'threatened
                ' A threat moves favor by a random amount, RandomRange(0, 7) minus 3, so it can
                ' help or hurt.
                mRef.HomeFavor += RandomRange(0, 7) - 3
                Dim strBadNews As String = mTeam(0).SchoolName & " - The referee threatens the coach!"
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastbad('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
                blnTechOdds = True
            Else 'no effect
                Dim strBadNews As String = mTeam(0).SchoolName & " - The referee ignores the coach."
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastmeh('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
                blnTechOdds = False
            End If

            ' Unlike WorkRef, a single threat is enough to set the technical flag, as long as
            ' HomeTechs is 2 or less. No favor threshold is needed.
            If blnTechOdds = True And mRef.HomeTechs <= 2 Then
                mWorking.HomeTech = True
                Exit Sub
            End If

        Else
            ' The visitor side mirrors home, with the same +10 step and the same reset at 20.
            mRef.VisitorTimesWorked += 10
            If mRef.VisitorTimesWorked >= 20 Then
                mRef.Tolerance -= 5
                mRef.VisitorTimesWorked = 0
            End If

            ' Visitors roll from 1 to 130 while the ignore band still starts at 99, so rolls from
            ' 99 to 130 are all ignored. That makes an ignored yell far more likely for visitors
            ' than for home.
            Dim intOdds As Integer = RandomRange(1, 130)
            If intOdds < Int(mRef.Tolerance / 2) Then 'scolded
                mRef.VisitorFavor -= 2
                Dim strBadNews As String = mTeam(1).SchoolName & " - The referee sternly warns the coach."
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastbad('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
                blnTechOdds = False
            ElseIf intOdds < 99 Then 'threatened
                mRef.VisitorFavor += RandomRange(0, 7) - 3
                Dim strBadNews As String = mTeam(1).SchoolName & " - The referee threatens the coach!"
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastbad('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
                blnTechOdds = True
            Else 'no effect
                Dim strBadNews As String = mTeam(1).SchoolName & " - The referee ignores the coach."
                If Not FastForward Then
                    g_webUI.executeJavaScript("showToastmeh('" & strBadNews.Replace("\", "\\").Replace("'", "\'") & "')")
                End If
                blnTechOdds = False
            End If

            ' Same condition as home, checked against VisitorTechs.
            If blnTechOdds = True And mRef.VisitorTechs <= 2 Then
                mWorking.VisitorTech = True
            End If

        End If


    End Sub

    ''' <summary>
    ''' Only records a 60-length timeout request for the given team in shared fields. Nothing in
    ''' this method pauses play or counts down the timeout.
    ''' </summary>
    Public Function loadCallFullTimeOut(webui As WebUI, ByVal jsonObj As Object) As Object
        Dim iTeam As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iTeam", Nothing)
        TimeOutFlag = True
        TimeOutTeam = iTeam
        TimeOutLength = 60
        Return Nothing
    End Function
    ''' <summary>
    ''' Same as the full timeout but records a length of 30. A later call overwrites the team and
    ''' length of an earlier request that has not been handled yet.
    ''' </summary>
    Public Function loadCall30TimeOut(webui As WebUI, ByVal jsonObj As Object) As Object
        Dim iTeam As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iTeam", Nothing)
        TimeOutFlag = True
        TimeOutTeam = iTeam
        TimeOutLength = 30
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the requested speed as given, after CInt, with no range check here.
    ''' </summary>
    Public Function loadChangeSpeed(webui As WebUI, ByVal jsonObj As Object) As Object
        GameSimSpeed = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iSpeed", Nothing))
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts or resumes the simulation. It records whether fast-forward is on, starts the ambience
    ''' loop only for normal-speed play with sounds enabled, clears the pause state and enters the
    ''' game loop.
    ''' </summary>
    Public Function loadPlay(webui As WebUI, ByVal jsonObj As Object) As Object
        Dim data As New Dictionary(Of String, Object)

        ' FastForward is set before anything else because the sound choice and the loop pacing
        ' below both depend on it.
        FastForward = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "bFF", Nothing))

        ' The second argument asks the audio player to loop the ambience. pauseGame stops looping
        ' sounds through StopAllLoopSounds.
        If (GameSounds = True And FastForward = False) Then
            g_webUI.Audio.play("ingame\ambience.wav", True)
        End If

        ' Both flags must be set before ResumeGame runs. If ContinueOn were still False, the loop
        ' would end at once, and if GamePaused were still True, the first pass would stop the loop
        ' again.
        ContinueOn = True
        GamePaused = False

        ' ClearMediaFlag runs before the loop starts.
        ClearMediaFlag()
        ResumeGame()

        ' Returns an empty dictionary; no data is added to it here.
        Return data
    End Function

    ''' <summary>
    ''' Pausing only sets the flag. The loop in ResumeGame sees it at the top of its next pass,
    ''' clears ContinueOn and stops without calling ContinueGame again.
    ''' </summary>
    Public Sub pauseGame()
        GamePaused = True
        ' Stops looping sounds such as the ambience started by loadPlay.
        StopAllLoopSounds()
    End Sub

    ''' <summary>
    ''' Runs the game loop on the UI thread. Each pass either advances the game through ContinueGame
    ''' or, if a pause was requested, clears ContinueOn so the loop ends.
    ''' </summary>
    Private Sub ResumeGame()
        g_webUI.runOnUIThread(Sub()
                                  ' The loop runs for as long as ContinueOn stays True. A pause
                                  ' ends it on the pass where GamePaused is first seen.
                                  While ContinueOn = True
                                      If GamePaused = True Then
                                          ContinueOn = False
                                      Else
                                          ContinueGame()
                                      End If
                                      ' MessagePumpSet(20) is called after each pass only in
                                      ' fast-forward mode.
                                      If FastForward = True Then
                                          MessagePumpSet(20)
                                      End If
                                  End While
                              End Sub)
    End Sub

End Class
