' Renders the game screen's box score panels and milestone popups, and decides how the referee
' reacts when a coach complains. UpdateGameScreenStats reads the five on-court players per side
' from mInGame and mInGameStats, using side 1 for the visitor and side 0 for home. It writes one
' HTML table per side into #visitorstats and #homestats, then passes energy values to page
' scripts. SpecialPopup builds a player card with a caption into the home or visitor popup and
' sets that side's showing flag. loadWorkRef is the page-callable entry that reads a team index
' and passes it to WorkRef, which changes the shared mRef and mWorking state.
Imports ElectricUI
Imports ElectricUI.CustomExtensions
Partial Public Class gamescreen
    Inherits BasePageHandler

    'Explicit profiles and stats objects for the in game calculations

    Private Sub UpdateGameScreenStats()

        ' One builder is reused for both sides. It is cleared between the visitor and home passes.
        Dim x As New Text.StringBuilder

        'Same stuff but put into the HTML div for the visitor box
        'first build the player names

        x.Append("<div class='gridlabels' style='margin-top:80px'>")
        ' The grid has nine columns, so each run of nine cells below makes one row: the header
        ' labels first, then one row per player.
        x.Append("<div class='ui nine column grid'>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>#</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:130px; height:20px'>")
        x.Append("<label>PLAYER</label>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>FLS</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>PTS</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>AST</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>REB</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>STL</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>BLK</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:60px; height:20px'>")
        x.Append("<center><label>FG</label></center>")
        x.Append("</div>")
        ' Slots 1 to 5 of the second index are read as the five players shown. Slot 0 is not
        ' displayed here.
        For i As Integer = 1 To 5
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGame(1, i).JerseyNumber & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:130px; height:20px'>")
            ' Shows the first character of the first name, trimmed, then a period and the last
            ' name. For example, "John" and "Smith" give "J. Smith".
            x.Append("<label>" & Trim(Mid(mInGame(1, i).FirstName, 1, 1)) & ". " & mInGame(1, i).LastName & "</label>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGameStats(1, i).Fouls & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGameStats(1, i).Points & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGameStats(1, i).Assists & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            ' The REB column has no single field, so it is the sum of offensive and defensive
            ' rebounds. For example, 3 ORebs and 5 DRebs show as 8.
            x.Append("<center><label>" & (mInGameStats(1, i).ORebs + mInGameStats(1, i).DRebs) & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGameStats(1, i).Steals & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGameStats(1, i).Blocks & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:60px; height:20px'>")
            ' Shown as made-attempted. For example, 4 FGM and 9 FGA give "4-9".
            x.Append("<center><label>" & mInGameStats(1, i).FGM & "-" & mInGameStats(1, i).FGA & "</label></center>")
            x.Append("</div>")
        Next i
        ' These two closing tags end the nine-column grid and the outer gridlabels wrapper.
        x.Append("</div>")
        x.Append("</div>")


        ' The second block has one labelled progress bar per player, ids progressv1 to progressv5.
        ' The numbers in the ids match the player slots 1 to 5.
        x.Append("<br><br><br>")
        x.Append("<div class='ui five column grid'>")
        x.Append("<div class='ui column'>")
        x.Append("<div class='ui small indicating progress' id='progressv1'>")
        x.Append("<div class='bar'></div>")
        ' Int drops the fraction of the energy rating for the label. For example, 87.6 is
        ' displayed as "(87%)".
        x.Append("<div class='label' style='color:white; font-size:11px'>" & mInGame(1, 1).LastName & "<br>(" & Int(mInGame(1, 1).Rating_CurrentEnergy) & "%)</div>")
        x.Append("</div>")
        x.Append("</div>")

        x.Append("<div Class='ui column'>")
        x.Append("<div class='ui small indicating progress' id='progressv2'>")
        x.Append("<div class='bar'></div>")
        x.Append("<div class='label' style='color:white; font-size:11px'>" & mInGame(1, 2).LastName & "<br>(" & Int(mInGame(1, 2).Rating_CurrentEnergy) & "%)</div>")
        x.Append("</div>")
        x.Append("</div>")

        x.Append("<div class='ui column'>")
        x.Append("<div class='ui small indicating progress' id='progressv3'>")
        x.Append("<div class='bar'></div>")
        x.Append("<div class='label' style='color:white; font-size:11px'>" & mInGame(1, 3).LastName & "<br>(" & Int(mInGame(1, 3).Rating_CurrentEnergy) & "%)</div>")
        x.Append("</div>")
        x.Append("</div>")

        x.Append("<div class='ui column'>")
        x.Append("<div class='ui small indicating progress' id='progressv4'>")
        x.Append("<div class='bar'></div>")
        x.Append("<div class='label' style='color:white; font-size:11px'>" & mInGame(1, 4).LastName & "<br>(" & Int(mInGame(1, 4).Rating_CurrentEnergy) & "%)</div>")
        x.Append("</div>")
        x.Append("</div>")

        x.Append("<div class='ui column'>")
        x.Append("<div class='ui small indicating progress' id='progressv5'>")
        x.Append("<div class='bar'></div>")
        x.Append("<div class='label' style='color:white; font-size:11px'>" & mInGame(1, 5).LastName & "<br>(" & Int(mInGame(1, 5).Rating_CurrentEnergy) & "%)</div>")
        x.Append("</div>")
        x.Append("</div>")

        x.Append("</div>")
        ' The third argument of g_webUI.html is False for both panels.
        g_webUI.html("#visitorstats", x.ToString, False)

        'Same stuff but put into the HTML div for the home box
        'first build the player names

        x.Clear()
        ' Same layout as the visitor panel, but it reads side 0 and uses progressh ids. The
        ' builder was cleared just above, so none of the visitor markup is carried over.
        x.Append("<div class='gridlabels' style='margin-top:80px'>")
        x.Append("<div class='ui nine column grid'>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>#</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:130px; height:20px'>")
        x.Append("<label>PLAYER</label>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>FLS</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>PTS</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>AST</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>REB</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>STL</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:40px; height:20px'>")
        x.Append("<center><label>BLK</label></center>")
        x.Append("</div>")
        x.Append("<div class='ui column' style='width:60px; height:20px'>")
        x.Append("<center><label>FG</label></center>")
        x.Append("</div>")

        For i As Integer = 1 To 5
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGame(0, i).JerseyNumber & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:130px; height:20px'>")
            x.Append("<label>" & Trim(Mid(mInGame(0, i).FirstName, 1, 1)) & ". " & mInGame(0, i).LastName & "</label>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGameStats(0, i).Fouls & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGameStats(0, i).Points & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGameStats(0, i).Assists & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & (mInGameStats(0, i).ORebs + mInGameStats(0, i).DRebs) & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGameStats(0, i).Steals & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:40px; height:20px'>")
            x.Append("<center><label>" & mInGameStats(0, i).Blocks & "</label></center>")
            x.Append("</div>")
            x.Append("<div class='ui column' style='width:60px; height:20px'>")
            x.Append("<center><label>" & mInGameStats(0, i).FGM & "-" & mInGameStats(0, i).FGA & "</label></center>")
            x.Append("</div>")
        Next i
        x.Append("</div>")
        x.Append("</div>")


        x.Append("<br><br><br>")
        x.Append("<div class='ui five column grid'>")
        x.Append("<div class='ui column'>")
        x.Append("<div class='ui small indicating progress' id='progressh1'>")
        x.Append("<div class='bar'></div>")
        x.Append("<div class='label' style='color:white; font-size:11px'>" & mInGame(0, 1).LastName & "<br>(" & Int(mInGame(0, 1).Rating_CurrentEnergy) & "%)</div>")
        x.Append("</div>")
        x.Append("</div>")

        x.Append("<div class='ui column'>")
        x.Append("<div class='ui small indicating progress' id='progressh2'>")
        x.Append("<div class='bar'></div>")
        x.Append("<div class='label' style='color:white; font-size:11px'>" & mInGame(0, 2).LastName & "<br>(" & Int(mInGame(0, 2).Rating_CurrentEnergy) & "%)</div>")
        x.Append("</div>")
        x.Append("</div>")

        x.Append("<div class='ui column'>")
        x.Append("<div class='ui small indicating progress' id='progressh3'>")
        x.Append("<div class='bar'></div>")
        x.Append("<div class='label' style='color:white; font-size:11px'>" & mInGame(0, 3).LastName & "<br>(" & Int(mInGame(0, 3).Rating_CurrentEnergy) & "%)</div>")
        x.Append("</div>")
        x.Append("</div>")

        x.Append("<div class='ui column'>")
        x.Append("<div class='ui small indicating progress' id='progressh4'>")
        x.Append("<div class='bar'></div>")
        x.Append("<div class='label' style='color:white; font-size:11px'>" & mInGame(0, 4).LastName & "<br>(" & Int(mInGame(0, 4).Rating_CurrentEnergy) & "%)</div>")
        x.Append("</div>")
        x.Append("</div>")

        x.Append("<div class='ui column'>")
        x.Append("<div class='ui small indicating progress' id='progressh5'>")
        x.Append("<div class='bar'></div>")
        x.Append("<div class='label' style='color:white; font-size:11px'>" & mInGame(0, 5).LastName & "<br>(" & Int(mInGame(0, 5).Rating_CurrentEnergy) & "%)</div>")
        x.Append("</div>")
        x.Append("</div>")

        x.Append("</div>")
        ' Both panels are written before the script calls below, so the ten progress elements
        ' exist in the page when those calls run.
        g_webUI.html("#homestats", x.ToString, False)
        ' When FastForward is set, the tables are still rewritten, but the progress bar scripts
        ' are skipped.
        If Not FastForward Then
            ' Each energy value is truncated with Int, then passed through AdjustEN, then quoted
            ' as a string argument. The five arguments follow slot order 1 to 5, and the home line
            ' below follows the same order.
            g_webUI.executeJavaScript("vbUpdateProgressV('" & CStr(AdjustEN(Int(mInGame(1, 1).Rating_CurrentEnergy))) & "', '" & CStr(AdjustEN(Int(mInGame(1, 2).Rating_CurrentEnergy))) & "', '" & CStr(AdjustEN(Int(mInGame(1, 3).Rating_CurrentEnergy))) & "', '" & CStr(AdjustEN(Int(mInGame(1, 4).Rating_CurrentEnergy))) & "', '" & CStr(AdjustEN(Int(mInGame(1, 5).Rating_CurrentEnergy))) & "')")
            g_webUI.executeJavaScript("vbUpdateProgressH('" & CStr(AdjustEN(Int(mInGame(0, 1).Rating_CurrentEnergy))) & "', '" & CStr(AdjustEN(Int(mInGame(0, 2).Rating_CurrentEnergy))) & "', '" & CStr(AdjustEN(Int(mInGame(0, 3).Rating_CurrentEnergy))) & "', '" & CStr(AdjustEN(Int(mInGame(0, 4).Rating_CurrentEnergy))) & "', '" & CStr(AdjustEN(Int(mInGame(0, 5).Rating_CurrentEnergy))) & "')")
        End If
    End Sub
    ''' <summary>
    ''' Shows a celebration card for player iPID on side iSide (0 for home, anything else for
    ''' visitor). sType picks the caption.
    ''' </summary>
    Private Sub SpecialPopup(ByVal iSide As Integer, ByVal iPID As Integer, ByVal sType As String)

        'sType has the type of special thing we are celebrating if there is more than one type

        If GamePlayType = 0 Or GamePlayType = 100 Or iPID = 0 Then Exit Sub

        ' The popup is built in its own builder and written to a single target at the end.
        Dim x As New Text.StringBuilder
        Dim TeamLogo As String

        'Set the jersey for the player depending on the pid

        If PlayerList(iPID).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList(iPID).GetPhoto = "default.png" Then
            ' A TeamID of 0 or less has no team entry, so those players get the FA jersey.
            If PlayerList(iPID).TeamID > 0 Then
                ' Checks that the team's jersey file exists under the application's
                ' app/disk/graphics folder before using it. If it is missing, the FA jersey is
                ' used instead.
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList(PlayerList(iPID).TeamID).GetLogoPath) Then
                    TeamLogo = "disk://graphics/players/jerseys/" & TeamList(PlayerList(iPID).TeamID).GetLogoPath
                Else
                    TeamLogo = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                TeamLogo = "disk://graphics/players/jerseys/FA.png"
            End If
        Else
            TeamLogo = ""
        End If

        ' Two columns: 35% for the layered photo and jersey, 65% for the name and caption.
        x.Append("<div class='ui two column grid' style='margin-top:80px'>")
        x.Append("<div class='ui column' style='width:35%; margin-top:-5px'>")
        x.Append("<div class='image'>")
        x.Append("<div class='parent'>")
        x.Append("<div class='imgPhoto'>")
        ' The player image is always added from the photo path. The jersey in the next block is
        ' placed in a sibling div inside the same parent.
        x.Append("<image src='disk://graphics/players/" & PlayerList(iPID).GetPhoto & "' style='max-width:231px; max-height:169px; margin-left:-30px;';>")
        x.Append("</div>")
        x.Append("<div class='imgJersey'>")
        x.Append("<image src='" & TeamLogo & "' style='max-width:231px; max-height:169px; margin-left:-30px'>")
        x.Append("</div>")
        x.Append("</div>")
        x.Append("</div>")
        x.Append("</div>")

        x.Append("<div class='ui column' style='width:65%'>")
        ' The first and last names are upper-cased and stacked. The empty block span with a
        ' negative bottom margin pulls the last name up closer.
        x.Append("<label style='font-family:Oswald; font-size:35px; color:white; margin-left:-15px'>" & UCase(PlayerList(iPID).GetFirstName) & "</label><span style='display:block;margin-bottom:-15px;'></span>")
        x.Append("<label style='font-family:Oswald; font-size:40px; color:white; margin-left:-15px'><b>" & UCase(PlayerList(iPID).GetLastName) & "</b></label><br>")

        If sType = "20pointcheck" Then
            ' The count starts at 1 and adds one for each entry in clsGameStatsList with 20 or
            ' more points. For example, two such entries give 3, which shows "HAS SCORED 20+ 3
            ' TIMES THIS YEAR". With none, the "FIRST" caption is used.
            Dim iHappened As Integer = 1
            With PlayerList(iPID)
                For t As Integer = 1 To .clsGameStatsList.Count
                    If .clsGameStatsList(t).Points >= 20 Then iHappened = iHappened + 1
                Next t
            End With
            If iHappened = 1 Then
                x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>FIRST 20 POINT OUTPUT THIS YEAR</label>")
            Else
                x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>HAS SCORED 20+ " & iHappened & " TIMES THIS YEAR</label>")
            End If
        ElseIf sType = "30points" Then
            x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>HAS SCORED 30 POINTS TONIGHT</label>")
        ElseIf sType = "40points" Then
            x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>ON FIRE WITH 40 POINTS TONIGHT</label>")
        ElseIf sType = "50points" Then
            x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>WITH AN AMAZING 50 POINTS TONIGHT</label>")
        ElseIf sType = "60points" Then
            x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>WITH A JAW DROPPING 60 POINTS TONIGHT</label>")
        ElseIf sType = "70points" Then
            x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>LEGENDARY 70 POINT PERFORMANCE</label>")
        ElseIf sType = "15rebounds" Then
            x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>WITH AN IMPRESSIVE 15 REBOUND GAME</label>")
        ElseIf sType = "20rebounds" Then
            x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>CLEANING THE GLASS WITH 20 REBOUNDS</label>")
        ElseIf sType = "25rebounds" Then
            x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>IN BEAST MODE ON THE BOARDS WITH 25 TONIGHT</label>")
        ElseIf sType = "15assists" Then
            x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>HAS DISHED OUT 15 ASSISTS TONIGHT</label>")
        ElseIf sType = "20assists" Then
            x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>AMAZING PASSING WITH 20 ASSISTS TONIGHT</label>")
        ElseIf sType = "tripledouble" Then
            ' Adds one to the stored TripleDoubles count. A stored 0 gives the "FIRST" caption,
            ' and a stored 2 gives "HAS 3 TRIPLE DOUBLES". An sType that matches no branch still
            ' shows the card, but with only the name.
            Dim iValue As Integer = PlayerList(iPID).TripleDoubles + 1
            If iValue = 1 Then
                x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>FIRST TRIPLE DOUBLE THIS YEAR</label>")
            Else
                x.Append("<label style='font-family:Oswald; font-size:22px; color:white'>HAS " & iValue & " TRIPLE DOUBLES THIS YEAR</label>")
            End If
        End If


        x.Append("</div>")
        ' This translucent band is pulled up 93px with a negative margin so it sits behind the
        ' name area above.
        x.Append("<div style='width:100%; height:75px; background-color:rgba(255,255,255,0.2); margin-top:-93px'></div>")
        x.Append("</div>")

        ' Side 0 fills the home popup and any other value fills the visitor popup. The markup is
        ' written first, then the show script runs, then the matching flag is set.
        If iSide = 0 Then
            g_webUI.html("#homepopup", x.ToString, False)
            g_webUI.executeJavaScript("vbHomePopupShow()")
            ShowingHomePopup = True
        Else
            g_webUI.html("#visitorpopup", x.ToString, False)
            g_webUI.executeJavaScript("vbVisitorPopupShow()")
            ShowingAwayPopup = True
        End If

    End Sub
    ''' <summary>
    ''' Handler with the (WebUI, Object) signature, called from the page. It returns Nothing because
    ''' the outcome is shown through toasts and state changes, not a return value.
    ''' </summary>
    Public Function loadWorkRef(ByVal webui As WebUI, jsonObj As Object) As Object
        ' Reads the iTeam field from the JSON payload. If the helper gives back Nothing, CInt
        ' turns it into 0, so the complaint is handled as coming from home.
        Dim iTeam As Integer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iTeam", Nothing))
        WorkRef(iTeam)
        Return Nothing
    End Function
    ''' <summary>
    ''' Handles one complaint from team intTeam (0 for home, otherwise visitor). The parameter is
    ''' ByRef, but it is only read here.
    ''' </summary>
    Private Sub WorkRef(ByRef intTeam As Integer)
        'This sub will decide whether or not the complaint was considered or ignored.
        If GamePlayType = 7 Then Exit Sub
        ' A team leading by 20 or more cannot work the referee, so the call returns before any
        ' counter or favor changes.
        If intTeam = 0 And mWorking.ScoreHome - mWorking.ScoreAway >= 20 Then Exit Sub
        If intTeam = 1 And mWorking.ScoreAway - mWorking.ScoreHome >= 20 Then Exit Sub
        Dim Ref As Integer
        Dim x As String


        ' The home and visitor branches are the same except for the roll range and which counters,
        ' favor and tech fields they use.
        If intTeam = 0 Then
            mRef.HomeTimesWorked = mRef.HomeTimesWorked + 1
            ' Every 20th complaint from a side lowers the shared Tolerance by 5 and resets that
            ' side's counter. This makes warnings more likely for both teams afterwards.
            If mRef.HomeTimesWorked >= 20 Then
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.HomeTimesWorked = 0
            End If
            ' The home roll runs from 1 to 100. A larger roll than Tolerance gives a warning, a
            ' roll below one seventh of Tolerance gives a favor, and anything between is ignored.
            Ref = RandomRange(1, 100)
            ' For example, with Tolerance at 80, rolls of 81 and up warn. Int(80/7) is 11, so
            ' rolls of 1 to 10 are considered, and rolls of 11 to 80 are ignored.
            If Ref > mRef.Tolerance Then
                mRef.HomeFavor = mRef.HomeFavor - 1
                x = mTeam(0).SchoolName & " - The referee warns the coach."
                ' The apostrophe is escaped with a backslash so school names like "St. Mary's"
                ' don't end the JavaScript string literal early. The toast is skipped in
                ' FastForward, but the change to favor still applies.
                If Not FastForward Then g_webUI.executeJavaScript("showToastbad('" & x.Replace("'", "\'") & "')")
            ElseIf Ref < Int(mRef.Tolerance / 7) Then
                mRef.HomeFavor = mRef.HomeFavor + 1
                x = mTeam(0).SchoolName & " - The referee considers the complaint."
                If Not FastForward Then g_webUI.executeJavaScript("showToastgood('" & x.Replace("'", "\'") & "')")
            Else
                x = mTeam(0).SchoolName & " - The referee ignores the coach."
                If Not FastForward Then g_webUI.executeJavaScript("showToastmeh('" & x.Replace("'", "\'") & "')")
            End If
            ' Once HomeFavor falls to -8 or lower while HomeTechs is 2 or less, HomeTech is set.
            ' This check runs after every roll, so further complaints keep setting it while favor
            ' stays that low.
            If mRef.HomeFavor <= -8 And mRef.HomeTechs <= 2 Then mWorking.HomeTech = True

        Else
            ' The visitor side keeps its own complaint counter but shares the same Tolerance, so
            ' either team's 20th complaint lowers it for both.
            mRef.VisitorTimesWorked = mRef.VisitorTimesWorked + 1
            If mRef.VisitorTimesWorked >= 20 Then
                mRef.Tolerance = mRef.Tolerance - 5
                mRef.VisitorTimesWorked = 0
            End If
            ' The visitor roll runs up to 130 against the same Tolerance, so more of its range
            ' lands above it. With Tolerance at 80, rolls of 81 to 130 warn, compared with 81 to
            ' 100 for home.
            Ref = RandomRange(1, 130)
            If Ref > mRef.Tolerance Then
                mRef.VisitorFavor = mRef.VisitorFavor - 1
                x = mTeam(1).SchoolName & " - The referee warns the coach."
                If Not FastForward Then g_webUI.executeJavaScript("showToastbad('" & x.Replace("'", "\'") & "')")
            ElseIf Ref < Int(mRef.Tolerance / 7) Then
                mRef.VisitorFavor = mRef.VisitorFavor + 1
                x = mTeam(1).SchoolName & " - The referee considers the complaint."
                If Not FastForward Then g_webUI.executeJavaScript("showToastgood('" & x.Replace("'", "\'") & "')")
            Else
                x = mTeam(1).SchoolName & " - The referee ignores the coach."
                If Not FastForward Then g_webUI.executeJavaScript("showToastmeh('" & x.Replace("'", "\'") & "')")
            End If
            ' Same technical rule as home: VisitorFavor at -8 or lower with VisitorTechs at 2 or
            ' less sets VisitorTech.
            If mRef.VisitorFavor <= -8 And mRef.VisitorTechs <= 2 Then mWorking.VisitorTech = True

        End If

    End Sub

End Class
