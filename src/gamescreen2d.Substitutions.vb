' Builds the HTML and JSON results for the 2D game screen's stat table, substitution panel and
' animation ordering, and applies substitutions to the lineup. Lineup state lives in two pairs of
' shared arrays: mPlayers/mStats hold each side's roster by roster index, and mInGame/mInGameStats
' hold the five on-floor slots by position 1-5. On-floor records are copied back into roster rows
' before stats are listed and when an on-floor player moves to another slot. loadMakeSub checks
' and applies a substitution, then calls UpdateOnFloor to redraw that side's five tiles and tells
' the page to refresh matchups. Energy values go through AdjustEN before they are drawn as meters.
Option Explicit On
Option Strict On
Imports ElectricUI.CustomExtensionMethods

Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground


    ''' <summary>
    ''' Returns the box score of side 1 as thead plus tbody HTML for the caller to insert. As a side
    ''' effect, it writes a label with that team's name in its primary color into #vstatsheader.
    ''' </summary>
    Public Function loadDisplayVStats(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim s As String
        Dim sRow3 As String
        Dim row3_data_sort As String
        Dim row4_data_sort As String
        Dim row5_data_sort As String
        Dim iPCnt As Integer
        Dim iSide As Integer
        Dim iPid As Integer
        Dim iEN As Integer
        Dim s_oncourt As String

        ' PrimeColor holds an OLE color integer, which is converted here to an HTML color string
        ' for the inline style.
        s = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(CInt(mTeam(1).PrimeColor)))
        sRow3 = "<div class='ui label' " &
                "style='background-color:" & s & "; " &
                "color:white;font-family: Oswald'>" &
                UCase(mTeam(1).SchoolName) & " " &
                UCase(mTeam(1).MascotName) & "</div>"
        g_webUI.html("#vstatsheader", sRow3)

        sRow3 = "<thead><tr><th>pid</th><th>NO</th><th>POS</th><th style='width:20%'>PLAYER</th>" &
                "<th>MIN</th><th>PTS</th><th>FG</th><th>FG%</th><th>FT</th><th>FT%</th><th>3P</th><th>3P%</th>" &
                "<th>A</th><th>OR</th><th>DR</th><th>ST</th><th>BK</th><th>TO</th><th>PF</th><th>+/-</th></tr></thead>"
        sRow3 = sRow3 & "<tbody>"
        iSide = 1

        ' Each on-floor player's live record and stats are copied into the matching roster row, so
        ' the table shows current numbers for players in the game. The PlayerID > 0 test keeps
        ' empty slots from matching empty roster rows.
        For iPCnt = 1 To mTeam(1).NumPlayers
            For iEN = 1 To 5
                If mPlayers(iSide, iPCnt).PlayerID = mInGame(iSide, iEN).PlayerID And mPlayers(iSide, iPCnt).PlayerID > 0 Then
                    mPlayers(iSide, iPCnt) = mInGame(iSide, iEN)
                    mStats(iSide, iPCnt) = mInGameStats(iSide, iEN)
                End If
            Next
        Next

        For iPCnt = 1 To mTeam(1).NumPlayers
            iPid = mPlayers(iSide, iPCnt).PlayerID
            If iPid > 0 Then
                ' Each percentage prints with three decimals and no leading zero, so 7 of 15 gives
                ' ".467". Zero attempts prints "-" instead of dividing by zero.
                If mStats(iSide, iPCnt).FGA = 0 Then
                    row3_data_sort = "-"
                Else
                    row3_data_sort = Format(mStats(iSide, iPCnt).FGM / mStats(iSide, iPCnt).FGA, ".000")
                End If
                If mStats(iSide, iPCnt).FTA = 0 Then
                    row4_data_sort = "-"
                Else
                    row4_data_sort = Format(mStats(iSide, iPCnt).FTM / mStats(iSide, iPCnt).FTA, ".000")
                End If
                If mStats(iSide, iPCnt).FGA3 = 0 Then
                    row5_data_sort = "-"
                Else
                    row5_data_sort = Format(mStats(iSide, iPCnt).FGM3 / mStats(iSide, iPCnt).FGA3, ".000")
                End If
                'determine if player is out or playing
                iEN = CInt(Int(mPlayers(iSide, iPCnt).Rating_CurrentEnergy))
                iEN = AdjustEN(iEN)
                ' A positive OnFloor value gets an explicit plus, so 5 shows as "+5". Zero or
                ' negative values print as they are, because CStr already includes the minus sign.
                If mStats(iSide, iPCnt).OnFloor > 0 Then
                    s_oncourt = "+" & mStats(iSide, iPCnt).OnFloor
                Else
                    s_oncourt = CStr(mStats(iSide, iPCnt).OnFloor)
                End If

                ' Jersey, position and name come from PlayerList by ID, while every number comes
                ' from the mStats row.
                With PlayerList(mPlayers(iSide, iPCnt).PlayerID)
                    ' Minutes round a partial minute up: 61 seconds gives Int(120/60) = 2, and 0
                    ' seconds gives 0. The position and +/- cells carry raw data-sort values, so
                    ' sorting uses numbers rather than the displayed text.
                    sRow3 = sRow3 & "<tr><td>" & .PlayerID & "</td><td>" & .JerseyNum & "</td>" &
                    "<td data-sort=" & .Position & ">" & ConvertPosition(.Position) & "</td><td><a playerID=" & .PlayerID & " class='player-link'>" & .GetFirstName & " " & .GetLastName & "</a></td>" &
                    "<td>" & Int((mStats(iSide, iPCnt).SecondsPlayed + 59) / 60) & "</td>" &
                    "<td>" & mStats(iSide, iPCnt).Points & "</td>" &
                    "<td>" & mStats(iSide, iPCnt).FGM & "/" & mStats(iSide, iPCnt).FGA & "</td>" &
                    "<td>" & row3_data_sort & "</td>" &
                    "<td>" & mStats(iSide, iPCnt).FTM & "/" & mStats(iSide, iPCnt).FTA & "</td>" &
                    "<td>" & row4_data_sort & "</td>" &
                    "<td>" & mStats(iSide, iPCnt).FGM3 & "/" & mStats(iSide, iPCnt).FGA3 & "</td>" &
                    "<td>" & row5_data_sort & "</td>" &
                    "<td>" & mStats(iSide, iPCnt).Assists & "</td>" &
                    "<td>" & mStats(iSide, iPCnt).ORebs & "</td>" &
                    "<td>" & mStats(iSide, iPCnt).DRebs & "</td>" &
                    "<td>" & mStats(iSide, iPCnt).Steals & "</td>" &
                    "<td>" & mStats(iSide, iPCnt).Blocks & "</td>" &
                    "<td>" & mStats(iSide, iPCnt).Turnovers & "</td>" &
                    "<td>" & mStats(iSide, iPCnt).Fouls & "</td>" &
                    "<td data-sort=" & mStats(iSide, iPCnt).OnFloor & ">" & s_oncourt & "</td></tr>"
                End With
            End If
        Next

        sRow3 = sRow3 & "</tbody>"

        Return sRow3
    End Function


    ''' <summary>
    ''' Redraws the five on-floor tiles for one side, each with a photo, an optional jersey overlay,
    ''' a name label and an energy meter. Side 0 is written to #subarea0 and any other value to
    ''' #subarea1.
    ''' </summary>
    Private Sub UpdateOnFloor(iSide As Integer)
        Dim sColor As String
        Dim sHTML As String
        Dim iEN As Integer
        Dim arrColor(5) As String
        Dim index As Integer
        Dim arrJersey(5) As String
        Dim s_en_color As String

        sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(CInt(mTeam(iSide).PrimeColor)))

        For index = 1 To 5
            ' Players whose photo is under "fac/" or is the default image get a jersey overlay
            ' from the team's LogoPath, falling back to FA.png when that file is not on disk.
            ' Every other player gets an empty jersey src.
            If mInGame(iSide, index).Photo.Substring(0, 4) = "fac/" Or mInGame(iSide, index).Photo = "default.png" Then
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & mTeam(iSide).LogoPath) = True Then
                    arrJersey(index) = "disk://graphics/players/jerseys/" & mTeam(iSide).LogoPath
                Else
                    arrJersey(index) = "disk://graphics/players/jerseys/FA.png"
                End If

            Else
                arrJersey(index) = ""
            End If
            ' The meter color is banded by adjusted energy: 99 and up, 90-98, 70-89, 50-69, 30-49,
            ' and below 30. The same value is used as the bar width in percent.
            iEN = CInt(Int(mInGame(iSide, index).Rating_CurrentEnergy))
            iEN = AdjustEN(iEN)
            If iEN >= 99 Then
                s_en_color = "#21BA45"
            ElseIf iEN >= 90 Then
                s_en_color = "#66DA81"
            ElseIf iEN >= 70 Then
                s_en_color = "#B4D95D"
            ElseIf iEN >= 50 Then
                s_en_color = "#DDC928"
            ElseIf iEN >= 30 Then
                s_en_color = "#EFBC72"
            Else
                s_en_color = "#D95E5E"
            End If

            arrColor(index) = "<div class='meter' style='height:12px; background-color:#333333'>"
            arrColor(index) = arrColor(index) & "<span style='background-color: " &
                s_en_color & "; width: " & iEN & "%'></span>"
            arrColor(index) = arrColor(index) & "</div>"

        Next


        sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(CInt(mTeam(iSide).PrimeColor)))
        sHTML = "<div class='ui five column grid' style='width:100%'>"

        For index = 1 To 5
            ' Each tile id combines slot and side, so slot 3 of side 1 becomes "onfloor3_1".
            sHTML = sHTML & "<div class='ui column' id='onfloor" & index & "_" & iSide & "'>"
            sHTML = sHTML & "<div class='image'>"
            sHTML = sHTML & "<div class='parent'>"
            sHTML = sHTML & "<div class='imgPhoto'>"
            sHTML = sHTML & "<image src='disk://graphics/players/" & mInGame(iSide, index).Photo & "' style='max-width:59px; max-height:37px';>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "<div class='imgJersey'>"
            sHTML = sHTML & "<image src='" & arrJersey(index) & "' style='max-width:59px; max-height:37px'>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "<div style='background-color:" & sColor & "; width:65px; margin-top:-3px'>"
            sHTML = sHTML & "<label style='color:white; font-size:8px'>#" & mInGame(iSide, index).JerseyNumber & " " & mInGame(iSide, index).LastName & "</label>"
            sHTML = sHTML & "<div style='height:4px'></div>"
            sHTML = sHTML & "<div class='ui column'>"
            sHTML = sHTML & arrColor(index)
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"
        Next

        sHTML = sHTML & "</div>"

        If iSide = 0 Then
            g_webUI.html("#subarea0", sHTML)
        Else
            g_webUI.html("#subarea1", sHTML)
        End If

    End Sub
    ''' <summary>
    ''' Fills the motivation target dropdown for the side given in "stratdisplayteam". Value 0 means
    ''' none chosen, -1 means the whole team, and any other value is a roster PlayerID.
    ''' </summary>
    Public Function loadShowMotivate(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim iSide As Integer
        Dim iPCnt As Integer
        Dim sRowInfo As New System.Text.StringBuilder

        iSide = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "stratdisplayteam"))

        sRowInfo.Append("<div class='item' data-value='0'>Not Chosen</div>")
        sRowInfo.Append("<div class='item' data-value='-1'>ENTIRE TEAM</div>")
        For iPCnt = 1 To mTeam(iSide).NumPlayers
            sRowInfo.Append("<div Class='item' data-value='" & mPlayers(iSide, iPCnt).PlayerID & "'> " & mPlayers(iSide, iPCnt).PlayerName & "</div>")
        Next
        webui.html("#ddmotivationtargetselect", sRowInfo.ToString)
        Return Nothing

    End Function
    ''' <summary>
    ''' Stretches raw energy so that each point below 100 costs three, then clamps the result to
    ''' 1..100. For example, 90 gives 70, 70 gives 10, and anything at or below 67 gives 1. A raw
    ''' value of 105 would give 115, which is capped at 100.
    ''' </summary>
    Private Function AdjustEN(iEN As Integer) As Integer
        Dim temp As Integer
        temp = CInt(Int(100 - ((100 - iEN) * 3)))
        If temp <= 1 Then
            temp = 1
        ElseIf temp > 100 Then
            temp = 100
        End If
        AdjustEN = temp
    End Function
    ''' <summary>
    ''' Maps a model number to an image URL. Model 0, or a model whose file is not on disk, gets the
    ''' built-in player.png.
    ''' </summary>
    Private Function GetModelSource(iModel As Integer) As String
        If iModel = 0 Then
            GetModelSource = "app://html/images/gamescreen2d/player.png"
        Else
            If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/models/" & iModel & ".png") = True Then
                GetModelSource = "disk://graphics/players/models/" & iModel & ".png"
            Else
                GetModelSource = "app://html/images/gamescreen2d/player.png"
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads the side, the slot "pos" being replaced and the incoming PlayerID "iSubPlayer".
    ''' Reports in "makesub" whether the substitution was allowed.
    ''' </summary>
    Public Function loadMakeSub(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim iSide As Integer
        Dim iPCntSub As Integer
        Dim iPCntSub_In As Integer
        Dim bPCntSub_In As Boolean
        Dim iPCntSub_There As Integer
        Dim CanSub As Boolean
        Dim iPCnt As Integer
        Dim canBeSubbed(5) As Boolean
        Dim temp As Integer
        Dim stemp As Integer
        Dim rData As New System.Collections.Generic.Dictionary(Of String, Object)

        iSide = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "stratdisplayteam"))
        iPCntSub = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "pos"))
        iPCntSub_In = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iSubPlayer"))

        For iPCnt = 1 To 5
            canBeSubbed(iPCnt) = True
        Next
        ' Substitutions are allowed only during a dead ball and only with a positive ID. While
        ' free throws remain, the shooting side's ball holder is locked: he cannot leave his slot,
        ' and through canBeSubbed no one can swap with him.
        If mWorking.IsDeadball And iPCntSub_In > 0 Then
            If mPossession.FoulShotsLeft > 0 Then
                If mWorking.Possession = iSide Then
                    canBeSubbed(mWorking.PlayerWithBall) = False
                    If iPCntSub = mWorking.PlayerWithBall Then
                        CanSub = False
                    Else
                        CanSub = True
                    End If
                Else
                    CanSub = True
                End If
            Else
                CanSub = True
            End If
        Else
            CanSub = False
        End If
        ' A side whose control flag is 0 can never substitute here, which overrides the checks
        ' above. Side 0 follows HomeControl and side 1 follows VisitorControl.
        If iSide = 0 And HomeControl = 0 Then
            CanSub = False
        ElseIf iSide = 1 And VisitorControl = 0 Then
            CanSub = False
        End If

        If CanSub Then
            ' If the incoming ID already holds a slot, this is a swap between two on-floor slots
            ' rather than an entry from the bench.
            For iPCnt = 1 To 5
                If iPCntSub_In = mInGame(iSide, iPCnt).PlayerID Then
                    bPCntSub_In = True
                    iPCntSub_There = iPCnt
                End If
            Next iPCnt
            ' For an entry from the bench, the incoming player inherits the defender assignment of
            ' the slot he replaces.
            temp = mInGame(iSide, iPCntSub).DefendedByOrig
            If bPCntSub_In Then
                If canBeSubbed(iPCntSub_There) = False Or canBeSubbed(iPCntSub) = False Then
                    CanSub = False
                Else
                    ' In a swap each player keeps his own defender: the outgoing player moves to
                    ' iPCntSub_There with stemp, and the incoming one takes iPCntSub with temp
                    ' from his old slot. His live record goes back to the roster first, because
                    ' the next block reads him from mPlayers.
                    stemp = mInGame(iSide, iPCntSub).DefendedByOrig
                    temp = mInGame(iSide, iPCntSub_There).DefendedByOrig
                    For iPCnt = 1 To mTeam(iSide).NumPlayers
                        If mPlayers(iSide, iPCnt).PlayerID = iPCntSub_In Then
                            mPlayers(iSide, iPCnt) = mInGame(iSide, iPCntSub_There)
                            mStats(iSide, iPCnt) = mInGameStats(iSide, iPCntSub_There)
                        End If
                    Next iPCnt
                    mInGame(iSide, iPCntSub_There) = mInGame(iSide, iPCntSub)
                    mInGameStats(iSide, iPCntSub_There) = mInGameStats(iSide, iPCntSub)
                    mInGame(iSide, iPCntSub_There).DefendedBy = stemp
                    mInGame(iSide, iPCntSub_There).DefendedByOrig = stemp
                End If
            End If
            If CanSub Then
                ' Finds the incoming player in the roster and copies him into the slot. Setting
                ' the loop counter to NumPlayers ends the loop after the first match.
                For iPCnt = 1 To mTeam(iSide).NumPlayers
                    If mPlayers(iSide, iPCnt).PlayerID = iPCntSub_In Then
                        mInGame(iSide, iPCntSub) = mPlayers(iSide, iPCnt)
                        mInGameStats(iSide, iPCntSub) = mStats(iSide, iPCnt)
                        mInGame(iSide, iPCntSub).DefendedBy = temp
                        mInGame(iSide, iPCntSub).DefendedByOrig = temp
                        iPCnt = mTeam(iSide).NumPlayers
                    End If
                Next iPCnt
            End If
            If CanSub Then
                ' The tiles are redrawn before the page function vbUpdateMatchups runs.
                UpdateOnFloor(iSide)
                g_webUI.executeJavaScript("vbUpdateMatchups()")
            End If
            rData.Add("makesub", CanSub)
        Else
            rData.Add("makesub", False)
        End If
        Return rData
    End Function
    ''' <summary>
    ''' Turns the ten players' stored positions into ordering values for the page, and clears
    ''' IsAnimating.
    ''' </summary>
    Public Function loadEndAnimation(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim rData As New System.Collections.Generic.Dictionary(Of String, Object)
        Dim temp(10) As Integer
        Dim iPCnt As Integer
        Dim iLimit As Integer
        Dim iHigh As Integer
        Dim iFound As Integer
        Dim ballToUse As Integer

        ' Entries 1-5 hold away players and 6-10 hold home players, matching a1-a5 and h1-h5 in
        ' the result.
        For iPCnt = 1 To 5
            temp(iPCnt) = LocationAway_T(iPCnt)
            temp(iPCnt + 5) = LocationHome_T(iPCnt)
        Next iPCnt
        ' Ranks by repeated selection. Each pass finds the largest value still above 0, taking the
        ' first index on ties, and replaces it with a negative rank: -11 on the first pass down to
        ' -2 on the tenth. This stops an entry from being picked twice. Negating afterwards gives
        ' 11 to the largest position and 2 to the smallest.
        For iLimit = 1 To 10
            iHigh = 0
            For iPCnt = 1 To 10
                If temp(iPCnt) > iHigh Then
                    iHigh = temp(iPCnt)
                    iFound = iPCnt
                End If
            Next iPCnt
            temp(iFound) = (12 - iLimit) * -1
        Next iLimit
        For iPCnt = 1 To 10
            temp(iPCnt) = temp(iPCnt) * -1
        Next iPCnt
        ' Possession 0 means the home side has the ball, so the holder's entry is offset by 5.
        If mWorking.Possession = 0 Then
            ballToUse = temp(mWorking.PlayerWithBall + 5)
        Else
            ballToUse = temp(mWorking.PlayerWithBall)
        End If
        ' Every entry at or below the ball's value, the holder included, moves down one, so the
        ' ball sits just above its holder. For example, with the holder at 7 the ball gets 7, the
        ' holder becomes 6, ranks 6..2 become 5..1, and ranks 8-11 are unchanged.
        For iPCnt = 1 To 10
            If temp(iPCnt) <= ballToUse Then
                temp(iPCnt) = temp(iPCnt) - 1
            End If
        Next iPCnt

        IsAnimating = False

        rData.Add("ball", ballToUse)
        rData.Add("a1", temp(1))
        rData.Add("a2", temp(2))
        rData.Add("a3", temp(3))
        rData.Add("a4", temp(4))
        rData.Add("a5", temp(5))
        rData.Add("h1", temp(6))
        rData.Add("h2", temp(7))
        rData.Add("h3", temp(8))
        rData.Add("h4", temp(9))
        rData.Add("h5", temp(10))

        Return rData
    End Function
End Class
