' Handles the dead-ball and popup side of the 2D game screen: it tells the page which timeout
' buttons are live, plays in-game sound effects, builds stat cards for the #statpopup element,
' loads saved game settings from an SQLite database, and renders each team's on-court box score.
' All of it reads shared game state and writes to the page through g_webUI, either by replacing
' HTML or by calling page JavaScript functions. The shared state includes mWorking for possession
' and ball holder, mInGame and mInGameStats for the five court slots, mTeam, PlayerList and
' TeamList. Both popup builders set ShowingStatPopup after showing the card, and DeadballItems,
' PlayGameSound and ShowPopup cut some or all of their output while FastForward is True. Option
' Strict Off lets the settings loop compare reader columns to True without casts.
Option Strict Off
Option Explicit On

Imports System.Text
Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Works out four Y/N flags for the page's timeout buttons. A side's flags can only become Y
    ''' when its control value is 1 and it has possession (Possession 0 for home, 1 for away), and
    ''' each flag is Y only if that kind of timeout still has a count above zero. Example: home
    ''' controlled, Possession 0, HomeFullTimeOuts 2 and Home30sTimeOuts 0 gives FullHome Y and
    ''' ThirtyHome N.
    ''' </summary>
    Private Sub DeadballItems()
        Dim FullHome As String
        Dim FullAway As String
        Dim ThirtyHome As String
        Dim ThirtyAway As String

        ' Defaults of N cover a side whose control value is not 1, since the If blocks below never
        ' touch that side.
        FullHome = "N"
        FullAway = "N"
        ThirtyHome = "N"
        ThirtyAway = "N"

        If HomeControl = 1 Then
            If mWorking.Possession = 0 Then
                If mWorking.HomeFullTimeOuts > 0 Then FullHome = "Y" Else FullHome = "N"
                If mWorking.Home30sTimeOuts > 0 Then ThirtyHome = "Y" Else ThirtyHome = "N"
            Else
                ' Without possession the home buttons stay off even when timeouts remain.
                FullHome = "N"
                ThirtyHome = "N"
            End If

        End If

        If VisitorControl = 1 Then
            If mWorking.Possession = 1 Then
                If mWorking.AwayFullTimeOuts > 0 Then FullAway = "Y" Else FullAway = "N"
                If mWorking.Away30sTimeOuts > 0 Then ThirtyAway = "Y" Else ThirtyAway = "N"
            Else
                ' Same rule for the away side: no possession means no live timeout buttons.
                FullAway = "N"
                ThirtyAway = "N"
            End If

        End If


        ' The four flags are passed in a fixed order: FullHome, ThirtyHome, FullAway, ThirtyAway.
        ' Changing the order here moves flags between buttons on the page.
        g_webUI.executeJavaScript("vbUpdateTimeout('" & FullHome & "', '" & ThirtyHome & "', '" & FullAway & "', '" & ThirtyAway & "')")

        ' Only the substitution percentage refresh is skipped while fast forwarding; the timeout
        ' flags above are still sent.
        If FastForward = False Then g_webUI.executeJavaScript("vbUpdateSubPct()")
    End Sub

    ''' <summary>
    ''' Maps a sound key to a file under ingame\ and plays it with False as the second argument,
    ''' doing nothing unless GameSounds is on and FastForward is off. Keys that match no branch play
    ''' nothing. Scoring keys call this method again for follow-up sounds, and those calls pass
    ''' through the same gate.
    ''' </summary>
    Private Sub PlayGameSound(ByRef sSound As String)
        If GameSounds = True And FastForward = False Then
            If sSound = "buzzer" Then
                g_webUI.Audio.play("ingame\buzzer.wav", False)
            ElseIf sSound = "horn" Then
                g_webUI.Audio.play("ingame\horn.wav", False)
            ElseIf sSound = "whistle" Then
                g_webUI.Audio.play("ingame\whistle.wav", False)
            ElseIf sSound = "dunk" Then
                g_webUI.Audio.play("ingame\dunk.wav", False)

                ' After a dunk by the home side (Possession 0) the crowd cheer and the ball
                ' handler's own clip, if one exists, also play; away scores get only the dunk
                ' sound.
                If mWorking.Possession = 0 Then
                    PlayGameSound("cheer")
                    PlayGameSound("homeplayer")
                End If
            ElseIf sSound = "layup" Then
                ' Layups reuse the dunk clip and the same home follow-ups.
                g_webUI.Audio.play("ingame\dunk.wav", False)

                If mWorking.Possession = 0 Then
                    PlayGameSound("cheer")
                    PlayGameSound("homeplayer")
                End If
            ElseIf sSound = "make" Then
                ' A made shot plays made1.wav and, for the home side only, the same cheer and
                ' player clip.
                g_webUI.Audio.play("ingame\made1.wav", False)

                If mWorking.Possession = 0 Then
                    PlayGameSound("cheer")
                    PlayGameSound("homeplayer")
                End If
            ElseIf sSound = "miss" Then
                g_webUI.Audio.play("ingame\miss4.wav", False)
            ElseIf sSound = "ftmake" Then
                g_webUI.Audio.play("ingame\ftmade.wav", False)
            ElseIf sSound = "ftmiss" Then
                g_webUI.Audio.play("ingame\ftmiss.wav", False)
            ElseIf sSound = "cheer" Then
                g_webUI.Audio.play("ingame\cheers1.wav", False)
            ElseIf sSound = "boo" Then
                g_webUI.Audio.play("ingame\boos1.wav", False)
            ElseIf sSound = "ohh" Then
                g_webUI.Audio.play("ingame\ohh.wav", False)
            ElseIf sSound = "chant" Then
                ' Crowd chants are skipped for the LocalOffline, Playoffs and Custom play types.
                If GamePlayType <> eLeaguePlayType.LocalOffline And GamePlayType <> eLeaguePlayType.Playoffs And GamePlayType <> eLeaguePlayType.Custom Then
                    Dim iRand As Integer

                    ' Only a first roll of 2 or less leads to a chant; any higher roll leaves the
                    ' crowd silent for this call.
                    iRand = RandomRange(1, 10)

                    If iRand <= 2 Then
                        ' The second roll picks the clip: 1 or 2 gives chant1, 3 or 4 gives
                        ' chant2, and 5 gives a team or defense chant.
                        iRand = RandomRange(1, 5)

                        If iRand = 1 Then
                            g_webUI.Audio.play("ingame\chant1.wav", False)
                        ElseIf iRand = 2 Then
                            g_webUI.Audio.play("ingame\chant1.wav", False)
                        ElseIf iRand = 3 Then
                            g_webUI.Audio.play("ingame\chant2.wav", False)
                        ElseIf iRand = 4 Then
                            g_webUI.Audio.play("ingame\chant2.wav", False)
                        ElseIf iRand = 5 Then
                            ' On a 5, when home has the ball, a team chant plays if a file named
                            ' team plus mTeam(0)'s team abbreviation plus chant.wav exists,
                            ' otherwise chant1; when away has the ball the defense chant plays
                            ' instead.
                            If mWorking.Possession = 0 Then
                                'If the file is a team chant play that one
                                If fileExists(My.Application.Info.DirectoryPath & "/app/sound/ingame/team" & TeamList(mTeam(0).TeamID).GetTeamAbbrev & "chant.wav") Then
                                    g_webUI.Audio.play("ingame\team" & TeamList(mTeam(0).TeamID).GetTeamAbbrev & "chant.wav", False)
                                Else
                                    g_webUI.Audio.play("ingame\chant1.wav", False)
                                End If
                            Else
                                g_webUI.Audio.play("ingame\defense.wav", False)
                            End If

                        End If
                    End If
                End If
            ElseIf sSound = "homeplayer" Then
                ' The clip name is the ball handler's first and last name in lower case joined by
                ' an underscore, in the form first_last.wav. The existence check builds a slash
                ' path under app/sound/ingame while play takes the ingame\ relative name, so both
                ' must point at the same folder; no file means no sound.
                Dim sDir As String

                'See if the file exists for that players
                sDir = My.Application.Info.DirectoryPath & "/app/sound/ingame/" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName) & "_" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName) & ".wav"

                If fileExists(sDir) = True Then
                    g_webUI.Audio.play("ingame\" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName) & "_" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName) & ".wav", False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the stat card for the player tied to the play. Scores, rebounds and free throws use
    ''' the ball handler on the Possession side, while steals and blocks use intDefender on the
    ''' Defenders side (intDefender2 for Block2). The stat line goes into sQuery; for example, a 3
    ''' Points call for a player with 12 points on 2 of 5 threes shows 12 Points / 2-5 3P. The card
    ''' is then written into #statpopup and vbStatPopupShow is called.
    ''' </summary>
    Private Sub ShowPopup(sType As String)
        If FastForward = False Then
            Dim sHTML As String
            Dim sImage As String
            Dim iTeamID As Integer
            Dim iPID As Integer
            Dim sHex As String

            Dim sQuery As String

            If sType = "2 Points" Then
                iTeamID = mWorking.Possession
                iPID = mWorking.PlayerWithBall
                sQuery = CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points) & " Points / " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM) & "-" & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA) & " FG"
            ElseIf sType = "3 Points" Then
                iTeamID = mWorking.Possession
                iPID = mWorking.PlayerWithBall
                sQuery = CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points) & " Points / " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3) & "-" & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3) & " 3P"
            ElseIf sType = "Steal" Then
                iTeamID = mWorking.Defenders
                iPID = intDefender
                sQuery = CStr(mInGameStats(mWorking.Defenders, intDefender).Points) & " Points / " & CStr(mInGameStats(mWorking.Defenders, intDefender).Steals) & " Steals"
            ElseIf sType = "Block" Then
                iTeamID = mWorking.Defenders
                iPID = intDefender
                sQuery = CStr(mInGameStats(mWorking.Defenders, intDefender).Points) & " Points / " & CStr(mInGameStats(mWorking.Defenders, intDefender).Blocks) & " Blocks"
            ElseIf sType = "Block2" Then
                iTeamID = mWorking.Defenders
                iPID = intDefender2
                sQuery = CStr(mInGameStats(mWorking.Defenders, intDefender2).Points) & " Points / " & CStr(mInGameStats(mWorking.Defenders, intDefender2).Blocks) & " Blocks"
            ElseIf sType = "DReb" Or sType = "OReb" Then
                iTeamID = mWorking.Possession
                iPID = mWorking.PlayerWithBall
                sQuery = CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points) & " Points"
                If sType = "DReb" Then
                    ' DReb shows total rebounds (offensive plus defensive), while OReb shows only
                    ' offensive rebounds; four non-breaking spaces separate the two parts instead
                    ' of a slash.
                    sQuery = sQuery & "&nbsp;&nbsp;&nbsp;&nbsp;" & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs) & " Rebounds"
                ElseIf sType = "OReb" Then
                    sQuery = sQuery & "&nbsp;&nbsp;&nbsp;&nbsp;" & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs) & " Off Rebs"
                End If

            ElseIf sType = "FT" Then
                iTeamID = mWorking.Possession
                iPID = mWorking.PlayerWithBall
                sQuery = CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points) & " Points / " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTM) & "-" & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTA) & " FT"
            End If

            ' PrimeColor is read as an OLE colour value, turned into a Color, then into an HTML
            ' colour string for the team banner background.
            sHex = ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(CInt(mTeam(iTeamID).PrimeColor)))

            ' Generated faces (fac/ paths) and the default picture get the team's jersey image in
            ' the imgJersey div, with FA.png used when the team's jersey file is missing; any
            ' other photo gets an empty jersey src.
            If mInGame(iTeamID, iPID).Photo.Substring(0, 4) = "fac/" Or mInGame(iTeamID, iPID).Photo = "default.png" Then
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & mTeam(iTeamID).LogoPath) Then
                    sImage = "disk://graphics/players/jerseys/" & mTeam(iTeamID).LogoPath
                Else
                    sImage = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sImage = ""
            End If

            sHTML = "<div class='ui two column grid' style='margin-top:5px'>"
            sHTML = sHTML & "<div class='ui column' style='width:207px; margin-left:0px'>"
            sHTML = sHTML & "<div class='image' style='opacity:.75'>"
            sHTML = sHTML & "<div class='parent'>"
            sHTML = sHTML & "<div class='imgPhoto'>"
            ' The photo and jersey divs sit in one parent so the page can layer them; both images
            ' share the 207 by 153 pixel limits.
            sHTML = sHTML & "<image src='disk://graphics/players/" & mInGame(iTeamID, iPID).Photo & "' style='max-width:207px; max-height:153px';>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "<div class='imgJersey'>"
            sHTML = sHTML & "<image src='" & sImage & "' style='max-width:207px; max-height:153px'>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"
            sHTML = sHTML & "<div class='ui column' style='width:352px'>"
            sHTML = sHTML & "<label style='font-family:Score Board; font-size:35px; color:white; margin-top:18px'> #" & CStr(mInGame(iTeamID, iPID).JerseyNumber) & " - " & ConvertPosition(mInGame(iTeamID, iPID).Position) & "</label><br>"
            sHTML = sHTML & "<label style='font-family:Score Board; font-size:45px; color:white'>" & UCase(mInGame(iTeamID, iPID).FirstName) & "</label><span style='display:block;margin-bottom:-15px;'></span>"
            ' Last names longer than 13 characters drop from 45px to 30px so they fit the 352px
            ' column.
            If mInGame(iTeamID, iPID).LastName.Length > 13 Then
                sHTML = sHTML & "<label style='font-family:Score Board; font-size:30px; color:white'><b>" & UCase(mInGame(iTeamID, iPID).LastName) & "</b></label><br>"
            Else
                sHTML = sHTML & "<label style='font-family:Score Board; font-size:45px; color:white'><b>" & UCase(mInGame(iTeamID, iPID).LastName) & "</b></label><br>"
            End If

            sHTML = sHTML & "</div>"
            sHTML = sHTML & "</div>"
            ' The banner spans the full 549px card width and shows school and mascot on the team's
            ' primary colour.
            sHTML = sHTML & "<div class='ui label' style='width:549px; margin-left:0px; background-color:" & sHex & "; color:white; letter-spacing:4px; opacity:.75; margin-top:-5px'><center>" & mTeam(iTeamID).SchoolName & " " & mTeam(iTeamID).MascotName & "</center></div>"

            sHTML = sHTML & "<div class='ui column' style='width:549px; margin-left:0px; margin-top:20px'>"

            sHTML = sHTML & "<center><label style='font-family:Score Board; font-size:40px; color:white'>" & sQuery & "</label></center>"

            sHTML = sHTML & "</div>"

            g_webUI.html("#statpopup", sHTML, False)
            g_webUI.executeJavaScript("vbStatPopupShow()")
            ' ShowingStatPopup records that the card is now on screen.
            ShowingStatPopup = True
        End If
    End Sub

    ''' <summary>
    ''' Shows a milestone card for a player picked by PlayerList index rather than by court slot, so
    ''' name, jersey, photo, colour and team come from season records. Play types 0 and 100 and a
    ''' player index of 0 leave without showing anything. The sType key picks the milestone text
    ''' placed under the banner.
    ''' </summary>
    Private Sub SpecialPopup(ByVal iSide As Integer, ByVal iPID As Integer, ByVal sType As String)
        Dim sHTML As String
        Dim sImage As String
        Dim sHex As String
        Dim iCount As Integer
        Dim J As Integer
        Dim sQuery As String

        If GamePlayType = 0 Then Exit Sub
        If GamePlayType = 100 Then Exit Sub
        If iPID = 0 Then Exit Sub


        ' Same jersey overlay rule as ShowPopup, except that a player whose TeamID is not above
        ' zero gets FA.png directly.
        If PlayerList(iPID).GetPhoto.Substring(0, 4) = "fac/" Or PlayerList(iPID).GetPhoto = "default.png" Then
            If PlayerList(iPID).TeamID > 0 Then
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList(PlayerList(iPID).TeamID).GetLogoPath) Then
                    sImage = "disk://graphics/players/jerseys/" & TeamList(PlayerList(iPID).TeamID).GetLogoPath
                Else
                    sImage = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                sImage = "disk://graphics/players/jerseys/FA.png"
            End If
        Else
            sImage = ""
        End If

        ' Colour and banner text come from TeamList for the player's TeamID, not from mTeam.
        sHex = ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList(PlayerList(iPID).TeamID).PrimeColor))

        sHTML = "<div class='ui two column grid' style='margin-top:5px'>"
        sHTML = sHTML & "<div class='ui column' style='width:207px; margin-left:5px'>"
        sHTML = sHTML & "<div class='image' style='opacity:.75'>"

        sHTML = sHTML & "<div class='parent'>"
        sHTML = sHTML & "<div class='imgPhoto'>"
        sHTML = sHTML & "<image src='disk://graphics/players/" & PlayerList(iPID).GetPhoto & "' style='max-width:207px; max-height:153px'>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "<div class='imgJersey'>"
        sHTML = sHTML & "<image src='" & sImage & "' style='max-width:207px; max-height:153px'>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</div>"

        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "<div class='ui column' style='width:342px'>"
        sHTML = sHTML & "<label style='font-family:Score Board; font-size:30px; color:white; margin-top:18px'> #" & CStr(PlayerList(iPID).JerseyNum) & " - " & ConvertPosition(PlayerList(iPID).Position) & "</label><br>"
        sHTML = sHTML & "<label style='font-family:Score Board; font-size:45px; color:white'>" & UCase(PlayerList(iPID).GetFirstName) & "</label><span style='display:block;margin-bottom:-15px;'></span>"

        sHTML = sHTML & "<label style='font-family:Score Board; font-size:45px; color:white'><b>" & UCase(PlayerList(iPID).GetLastName) & "</b></label><br>"

        sHTML = sHTML & "</div>"
        sHTML = sHTML & "</div>"
        sHTML = sHTML & "<div class='ui label' style='width:549px; margin-left:0px; background-color:" & sHex & "; color:white; letter-spacing:4px; opacity:.75; margin-top:-5px'><center>" & TeamList(PlayerList(iPID).TeamID).GetSchoolName & " " & TeamList(PlayerList(iPID).TeamID).GetMascotName & "</center></div>"

        'Add their record information here
        If sType = "20pointcheck" Then
            ' The count starts at 1 for the current game, then adds each stored game with 20 or
            ' more points. Example: three earlier 20-point games give 4 and the text SCORED 20+ 4
            ' x THIS YEAR; none gives the first-game text.
            iCount = 1

            With PlayerList(iPID)
                For J = 1 To .clsGameStatsList.Count
                    If .clsGameStatsList(J).Points >= 20 Then
                        iCount = iCount + 1
                    End If
                Next J
            End With

            If iCount = 1 Then
                sQuery = "1ST 20 POINT GAME OF YEAR"
            Else
                sQuery = "SCORED 20+ " & iCount & " x THIS YEAR"
            End If
        ElseIf sType = "30points" Then
            sQuery = "SCORED 30 POINTS"
        ElseIf sType = "40points" Then
            sQuery = "40 POINTS TONIGHT!"
        ElseIf sType = "50points" Then
            sQuery = "SCORED 50 POINTS TONIGHT!"
        ElseIf sType = "60points" Then
            sQuery = "WOW! 60 POINTS TONIGHT!"
        ElseIf sType = "70points" Then
            sQuery = "LEGENDARY 70 POINTS!!!"
        ElseIf sType = "15rebounds" Then
            sQuery = "15 REBOUND GAME"
        ElseIf sType = "20rebounds" Then
            sQuery = "20 REBOUNDS TONIGHT"
        ElseIf sType = "25rebounds" Then
            sQuery = "25 REBOUNDS TONIGHT!"
        ElseIf sType = "15assists" Then
            sQuery = "15 ASSISTS TONIGHT"
        ElseIf sType = "20assists" Then
            sQuery = "20 ASSISTS TONIGHT!"
        ElseIf sType = "tripledouble" Then
            ' One is added to the stored TripleDoubles for tonight's game, so 2 stored shows 3
            ' TRIPLE DOUBLES THIS YR and 0 stored shows the first-of-year text.
            iCount = PlayerList(iPID).TripleDoubles + 1
            If iCount = 1 Then
                sQuery = "1ST TRIPLE DOUBLE OF YEAR"
            Else
                sQuery = CStr(iCount) & " TRIPLE DOUBLES THIS YR"
            End If
        End If

        sHTML = sHTML & "<div class='ui column' style='width:549px; margin-left:5px; margin-top:10px'>"

        sHTML = sHTML & "<center><label style='font-family:Score Board; font-size:40px; color:white'>" & sQuery & "</label></center>"

        sHTML = sHTML & "</div>"


        ' Output mirrors ShowPopup: the card replaces #statpopup content, is shown, and the flag
        ' is set.
        g_webUI.html("#statpopup", sHTML, False)
        g_webUI.executeJavaScript("vbStatPopupShow()")
        ShowingStatPopup = True
    End Sub

    ''' <summary>
    ''' Page callback that returns startup settings as a dictionary: the temporary control values
    ''' for each side, then AutoSub, PauseAtStops, ShowHalf, GameSounds and gamespeed from the
    ''' Settings table of app/data/gamesettings.db. Reading the table also sets those shared fields
    ''' on the class, so sound, pause and speed behaviour follow it for the rest of the game.
    ''' </summary>
    Public Function returnItems(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim response As New Dictionary(Of String, Object)

        response.Add("homecontrol", HomeControlTemp)
        response.Add("visitorcontrol", AwayControlTemp)

        Dim m_dbpath As String = ("Data Source=" + My.Application.Info.DirectoryPath & "/app/data/gamesettings.db")
        Dim cmd As New SQLite.SQLiteCommand
        ' Columns are read by position (2 to 6), so the Settings table's column order has to stay
        ' as it is.
        cmd.CommandText = "Select * From Settings"
        cmd.Connection = New SQLite.SQLiteConnection(m_dbpath)
        cmd.Connection.Open()

        Dim reader As SQLite.SQLiteDataReader
        'Fill our standard variables on start up
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            ' With several rows the last one decides each field; with no rows the fields keep
            ' whatever values they held before.
            While reader.Read

                ' With Option Strict Off the column value is compared to True by late binding.
                If reader(2) = True Then
                    AutoSub = True
                Else
                    AutoSub = False
                End If

                If reader(3) = True Then
                    PauseAtStops = True
                Else
                    PauseAtStops = False
                End If

                If reader(4) = True Then
                    ShowHalf = True
                Else
                    ShowHalf = False
                End If

                ' CInt turns the stored speed into the integer range check used below.
                GameSimSpeed = CInt(reader(5))

                If reader(6) = True Then
                    GameSounds = True
                Else
                    GameSounds = False
                End If
            End While
        End If


        ' The reader is closed before the connection, and the command is disposed after the
        ' connection closes.
        reader.Close()

        cmd.Connection.Close()
        cmd.Dispose()

        response.Add("autosub", AutoSub)
        response.Add("pauseatstops", PauseAtStops)
        response.Add("showhalf", ShowHalf)
        response.Add("gamesounds", GameSounds)

        ' Any speed other than 8 or 9 is replaced by 8 before it is sent, so a stored 5 reaches
        ' the page as 8; the shared field itself is changed too.
        If GameSimSpeed <> 8 And GameSimSpeed <> 9 Then GameSimSpeed = 8

        response.Add("gamespeed", GameSimSpeed)

        Return response
    End Function

    ''' <summary>
    ''' Returns the table head and body HTML for the home side (index 0) box score. A row appears
    ''' only for a roster player in slots 1 to 12 of mPlayers whose PlayerID matches one of the five
    ''' court slots in mInGame, so bench players are left out and rows follow roster order. Stats
    ''' come from mInGameStats at the matching court slot, not the roster slot.
    ''' </summary>
    Public Function loadShowHomeStats(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim sHTML As New StringBuilder()

        sHTML.Append("<thead><tr><th>#</th><th>Player</th><th>FLS</th><th>PTS</th><th>AST</th><th>REB</th><th>STL</th><th>BLK</th><th>TOS</th><th>FG</th></tr></thead>")
        sHTML.Append("<tbody>")
        For J As Integer = 1 To 12
            For I As Integer = 1 To 5
                If mPlayers(0, J).PlayerID = mInGame(0, I).PlayerID Then
                    ' The name shows the first initial and last name. Because + binds tighter than
                    ' &, REB is the sum of ORebs and DRebs, not two joined digits. FG shows
                    ' made-attempted, so 4 of 9 becomes 4-9.
                    sHTML.Append("<tr><td>" & mPlayers(0, J).JerseyNumber & "</td><td>" & Trim(Mid(mPlayers(0, J).FirstName, 1, 1)) & ". " & mPlayers(0, J).LastName & "</td><td>" & mInGameStats(0, I).Fouls & "</td><td>" & mInGameStats(0, I).Points & "</td><td>" & mInGameStats(0, I).Assists & "</td><td>" & mInGameStats(0, I).ORebs + mInGameStats(0, I).DRebs & "</td><td>" & mInGameStats(0, I).Steals & "</td><td>" & mInGameStats(0, I).Blocks & "</td><td>" & mInGameStats(0, I).Turnovers & "</td><td>" & mInGameStats(0, I).FGM & "-" & mInGameStats(0, I).FGA & "</td></tr>")
                End If
            Next
        Next
        sHTML.Append("</tbody>")
        Return sHTML.ToString()

    End Function

    ''' <summary>
    ''' Same box score as loadShowHomeStats, built from side index 1 for the away team.
    ''' </summary>
    Public Function loadShowAwayStats(webui As ElectricUI.WebUI, jsonObj As Object) As Object
        Dim sHTML As New StringBuilder

        sHTML.Append("<thead><tr><th>#</th><th>Player</th><th>FLS</th><th>PTS</th><th>AST</th><th>REB</th><th>STL</th><th>BLK</th><th>TOS</th><th>FG</th></tr></thead>")
        sHTML.Append("<tbody>")

        For J As Integer = 1 To 12
            For I As Integer = 1 To 5
                If mPlayers(1, J).PlayerID = mInGame(1, I).PlayerID Then
                    sHTML.Append("<tr><td>" & mPlayers(1, J).JerseyNumber & "</td><td>" & Trim(Mid(mPlayers(1, J).FirstName, 1, 1)) & ". " & mPlayers(1, J).LastName & "</td><td>" & mInGameStats(1, I).Fouls & "</td><td>" & mInGameStats(1, I).Points & "</td><td>" & mInGameStats(1, I).Assists & "</td><td>" & mInGameStats(1, I).ORebs + mInGameStats(1, I).DRebs & "</td><td>" & mInGameStats(1, I).Steals & "</td><td>" & mInGameStats(1, I).Blocks & "</td><td>" & mInGameStats(1, I).Turnovers & "</td><td>" & mInGameStats(1, I).FGM & "-" & mInGameStats(1, I).FGA & "</td></tr>")
                End If
            Next
        Next
        sHTML.Append("</tbody>")

        Return sHTML.ToString()

    End Function

End Class
