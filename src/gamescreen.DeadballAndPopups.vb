' Feeds the game screen's web page during a simulated game: it reports which timeout buttons are
' usable, plays event sounds, shows player popups, loads saved game settings and builds on-court
' box-score tables. All of it reads shared game state in mWorking (possession, ball handler,
' defenders) and the per-side arrays mTeam, mInGame, mInGameStats and mPlayers, whose first index
' is the side, 0 or 1. Results reach the page through g_webUI.executeJavaScript, g_webUI.Audio, or
' values returned to the page. returnItems is where GameSounds and GameSimSpeed are set from the
' settings database, and PlayGameSound and ShowPopup check those fields before doing anything.
Option Explicit On

Imports ElectricUI
Imports System.Text
Imports System.Data.SQLite
Imports QLMLicenseLib

Partial Public Class gamescreen : Inherits ElectricUI.BasePageHandler : Implements ICustomPageBackground
    'Possession - 0 = home, 1 = away

    Private Sub DeadballItems()

        ' Each flag starts as "N" and becomes "Y" only when that side is user-controlled, holds
        ' the ball and still has that kind of timeout left; a side that is not controlled keeps
        ' "N" without any further check.
        Dim home30s As String = "N"
        Dim away30s As String = "N"
        Dim homefull As String = "N"
        Dim awayfull As String = "N"
        Dim sDate As String = ""
        Dim sComm As String = ""
        Dim iTemp As Integer

        If HomeControl = 1 Then
            If mWorking.Possession = 0 Then

                If mWorking.HomeFullTimeOuts > 0 Then
                    homefull = "Y"
                Else
                    homefull = "N"
                End If

                If mWorking.Home30sTimeOuts > 0 Then
                    home30s = "Y"
                Else
                    home30s = "N"
                End If
            Else
                ' A controlled side without the ball always reports "N" for both timeout kinds.
                homefull = "N"
                home30s = "N"
            End If
        End If

        If VisitorControl = 1 Then
            If mWorking.Possession = 1 Then

                If mWorking.AwayFullTimeOuts > 0 Then
                    awayfull = "Y"
                Else
                    awayfull = "N"
                End If

                If mWorking.Away30sTimeOuts > 0 Then
                    away30s = "Y"
                Else
                    away30s = "N"
                End If
            Else
                awayfull = "N"
                away30s = "N"
            End If
        End If

        ' The page function receives the flags by position in the order home full, home 30s, away
        ' full, away 30s. Example: home controlled with the ball, 2 full and 0 thirty-second
        ' timeouts left, away not controlled, gives vbUpdateTimeout('Y', 'N', 'N', 'N').
        g_webUI.executeJavaScript("vbUpdateTimeout('" & homefull & "', '" & home30s & "', '" & awayfull & "', '" & away30s & "')")


    End Sub

    ''' <summary>
    ''' Maps an event name to a wav file under ingame and plays it once; any name not listed plays
    ''' nothing. Some branches call back into this method for follow-up sounds, and each nested call
    ''' passes the same guards below.
    ''' </summary>
    Private Sub PlayGameSound(ByRef sSound As String)

        Dim iRand As Integer

        ' The guards come first, so turning sounds off or fast forwarding also silences the nested
        ' crowd and player calls.
        If GameSounds = False Then Exit Sub
        If FastForward = True Then Exit Sub

        If sSound = "buzzer" Then
            g_webUI.Audio.play("ingame\buzzer.wav", False)
        ElseIf sSound = "horn" Then
            g_webUI.Audio.play("ingame\horn.wav", False)
        ElseIf sSound = "whistle" Then
            g_webUI.Audio.play("ingame\whistle.wav", False)
        ElseIf sSound = "dunk" Then
            g_webUI.Audio.play("ingame\dunk.wav", False)
            ' When the home side has the ball, a scored basket adds a crowd cheer and then the
            ' scorer's name call; away baskets play only the shot sound.
            If mWorking.Possession = 0 Then
                PlayGameSound("cheer")
                PlayGameSound("homeplayer")
            End If
        ElseIf sSound = "layup" Then
            ' Layups reuse the dunk sample.
            g_webUI.Audio.play("ingame\dunk.wav", False)
            If mWorking.Possession = 0 Then
                PlayGameSound("cheer")
                PlayGameSound("homeplayer")
            End If
        ElseIf sSound = "make" Then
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
            ' Chants are skipped in playoff, custom and local offline games.
            If GamePlayType <> eLeaguePlayType.Playoffs And Not GamePlayType = eLeaguePlayType.Custom And Not GamePlayType = eLeaguePlayType.LocalOffline Then

                iRand = RandomRange(1, 10)
                ' Two nested draws: a chant plays only when the first draw is 2 or lower, and the
                ' second draw picks which; results 1 and 2 both give chant1, and 3 and 4 both give
                ' chant2.
                If iRand <= 2 Then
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
                        ' On result 5 the home side in possession gets its own chant if a file
                        ' named from the team abbreviation exists on disk, otherwise chant1; when
                        ' the away side has the ball, defense.wav plays instead.
                        If mWorking.Possession = 0 Then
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
            ' The name call is looked up as the ball handler's lower-case first name, an
            ' underscore and lower-case last name plus .wav, checked under app/sound/ingame; with
            ' no such file nothing plays.
            If fileExists(My.Application.Info.DirectoryPath & "/app/sound/ingame/" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName) & "_" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName) & ".wav") Then
                g_webUI.Audio.play("ingame\" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName) & "_" & LCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName) & ".wav", False)

            End If
        End If

    End Sub


    ''' <summary>
    ''' Builds a popup for the player in a play and sends it to showInfoToast with a heading of
    ''' position, jersey number and upper-cased name, an HTML stats footer and a logo path. sType
    ''' selects whose data is used and which stats the footer shows.
    ''' </summary>
    Private Sub ShowPopup(ByVal sType As String)
        Dim sColor As String
        Dim sImage As String
        Dim sNum As String
        Dim sFirst As String
        Dim sLast As String
        Dim sPos As String
        Dim sFooter As String
        Dim iTemp As Integer

        ' Popups are suppressed while fast forwarding or when the speed enum is above s4Min, so
        ' only that speed and lower values show them.
        If FastForward = True Then Exit Sub
        If GameSimSpeed > eGameSimSpeed.s4Min Then Exit Sub

        If sType = "2 Points" Then
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor))
            sImage = "disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath
            sPos = ConvertPosition(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position)
            sNum = CStr(mInGame(mWorking.Possession, mWorking.PlayerWithBall).JerseyNumber)
            sFirst = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName)
            sLast = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName)

            ' The footer starts with points and made/attempted field goals, then adds one extra
            ' stat picked by a draw from 1 to 6. Because + binds tighter than &, DRebs + ORebs is
            ' summed before joining. Example: 14 points, 6/11 FG and a draw of 2 with 3 defensive
            ' and 2 offensive rebounds gives "14 Points", "6/11 FG" and "5 Rebounds", each
            ' separated by four &nbsp; entities.
            sFooter = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points & " Points" & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM & "/" & _
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA & " FG"
            iTemp = RandomRange(1, 6)
            If iTemp = 1 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists & " Assists"
            ElseIf iTemp = 2 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs & " Rebounds"
            ElseIf iTemp = 3 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " Fouls"
            ElseIf iTemp = 4 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers & " Turnovers"
            ElseIf iTemp = 5 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Steals & " Steals"
            ElseIf iTemp = 6 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Blocks & " Blocks"
            End If

        ElseIf sType = "3 Points" Then
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor))
            sImage = "disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath
            sPos = ConvertPosition(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position)
            sNum = CStr(mInGame(mWorking.Possession, mWorking.PlayerWithBall).JerseyNumber)
            sFirst = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName)
            sLast = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName)

            ' Same layout as the two-point case, with the three-point made/attempted pair in place
            ' of field goals.
            sFooter = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points & " Points" & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGM3 & "/" & _
                mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FGA3 & " 3P"
            iTemp = RandomRange(1, 6)
            If iTemp = 1 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists & " Assists"
            ElseIf iTemp = 2 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs & " Rebounds"
            ElseIf iTemp = 3 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " Fouls"
            ElseIf iTemp = 4 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers & " Turnovers"
            ElseIf iTemp = 5 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Steals & " Steals"
            ElseIf iTemp = 6 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Blocks & " Blocks"
            End If
        ElseIf sType = "Block" Then
            ' Blocks describe the defending side, not the side with the ball. Block uses slot
            ' intDefender and Block2 uses intDefender2 on mWorking.Defenders, and the footer is
            ' fixed to points and blocks with no random extra.
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor))
            sImage = "disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath
            sPos = ConvertPosition(mInGame(mWorking.Defenders, intDefender).Position)
            sNum = CStr(mInGame(mWorking.Defenders, intDefender).JerseyNumber)
            sFirst = UCase(mInGame(mWorking.Defenders, intDefender).FirstName)
            sLast = UCase(mInGame(mWorking.Defenders, intDefender).LastName)
            sFooter = mInGameStats(mWorking.Defenders, intDefender).Points & " Points" & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Defenders, intDefender).Blocks & " Blocks"
        ElseIf sType = "Block2" Then
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor))
            sImage = "disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath
            sPos = ConvertPosition(mInGame(mWorking.Defenders, intDefender2).Position)
            sNum = CStr(mInGame(mWorking.Defenders, intDefender2).JerseyNumber)
            sFirst = UCase(mInGame(mWorking.Defenders, intDefender2).FirstName)
            sLast = UCase(mInGame(mWorking.Defenders, intDefender2).LastName)
            sFooter = mInGameStats(mWorking.Defenders, intDefender2).Points & " Points" & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Defenders, intDefender2).Blocks & " Blocks"
        ElseIf sType = "DReb" Or sType = "OReb" Then
            ' Rebound popups show whoever is PlayerWithBall on mWorking.Possession, so they name
            ' the rebounder only if possession and ball handler already point to that player.
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor))
            sImage = "disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath
            sPos = ConvertPosition(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position)
            sNum = CStr(mInGame(mWorking.Possession, mWorking.PlayerWithBall).JerseyNumber)
            sFirst = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName)
            sLast = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName)
            sFooter = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points & " Points"
            ' A defensive rebound shows the total of both rebound kinds, while an offensive one
            ' shows only the offensive count.
            If sType = "DReb" Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs & " Rebounds"
            ElseIf sType = "OReb" Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs & " Off Rebounds"
            End If
        ElseIf sType = "FT" Then
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor))
            sImage = "disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath
            sPos = ConvertPosition(mInGame(mWorking.Possession, mWorking.PlayerWithBall).Position)
            sNum = CStr(mInGame(mWorking.Possession, mWorking.PlayerWithBall).JerseyNumber)
            sFirst = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName)
            sLast = UCase(mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName)
            ' Free throws show made/attempted FT, then the same random extra stat as scoring
            ' plays.
            sFooter = mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Points & " Points" & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTM & "/" & _
            mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).FTA & " FT"
            iTemp = RandomRange(1, 6)
            If iTemp = 1 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Assists & " Assists"
            ElseIf iTemp = 2 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).DRebs + mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).ORebs & " Rebounds"
            ElseIf iTemp = 3 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " Fouls"
            ElseIf iTemp = 4 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Turnovers & " Turnovers"
            ElseIf iTemp = 5 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Steals & " Steals"
            ElseIf iTemp = 6 Then
                sFooter = sFooter & "&nbsp;&nbsp;&nbsp;&nbsp;" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Blocks & " Blocks"
            End If
        End If

        ' An sType not matched above leaves every part unset; VB treats those Nothing strings as
        ' empty when joining, so the call still goes out with only the fixed text. The footer
        ' carries &nbsp; entities, so the page has to render it as HTML for the spacing to show.
        g_webUI.executeJavaScript("showInfoToast('" & sPos & " - #" & sNum & "  " & sFirst & " " & sLast & "', '" & sFooter & "', '" & sImage & "')")

    End Sub

    ''' <summary>
    ''' Called from the page to fill its settings panel. The two control values come from
    ''' HomeControlTemp and AwayControlTemp; the rest are read from the Settings table and also
    ''' written into the shared setting fields.
    ''' </summary>
    Public Function returnItems(webui As WebUI, jsonObj As Object) As Object
        Dim json = New Dictionary(Of String, Object)
        Dim items As New Dictionary(Of String, Object)
        Dim g_MyConnection As String
        Dim g_MySQLCount As New SQLiteCommand
        Dim g_dbObject As SQLiteDataReader


        json.Add("homecontrol", HomeControlTemp)
        json.Add("visitorcontrol", AwayControlTemp)

        g_MyConnection = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
        g_MySQLCount.CommandText = "Select * From Settings"
        g_MySQLCount.Connection = New SQLiteConnection(g_MyConnection)
        g_MySQLCount.Connection.Open()
        g_dbObject = g_MySQLCount.ExecuteReader()

        ' Columns are read by position, 2 to 6, so the table's column order must match. Each row
        ' overwrites the same fields, so with several rows the last one wins; with no rows the
        ' fields keep their earlier values and those are returned.
        If g_dbObject.HasRows = True Then
            Do While g_dbObject.Read()
                If g_dbObject.Item(2) = True Then
                    AutoSub = True
                Else
                    AutoSub = False
                End If

                If g_dbObject.Item(3) = True Then
                    PauseAtStops = True
                Else
                    PauseAtStops = False
                End If

                If g_dbObject.Item(4) = True Then
                    ShowHalf = True
                Else
                    ShowHalf = False
                End If

                ' The stored speed goes straight into GameSimSpeed, which ShowPopup compares
                ' against s4Min.
                GameSimSpeed = g_dbObject.Item(5)

                If g_dbObject.Item(6) = True Then
                    GameSounds = True
                Else
                    GameSounds = False
                End If

            Loop
        End If
        ' The reader is closed before its connection, then the command is disposed.
        g_dbObject.Close()
        g_MySQLCount.Connection.Close()
        g_MySQLCount.Dispose()

        ' These keys are what the page reads; the values are the fields just loaded, not the raw
        ' row.
        json.Add("autosub", AutoSub)
        json.Add("pauseatstops", PauseAtStops)
        json.Add("showhalf", ShowHalf)
        json.Add("gamesounds", GameSounds)
        json.Add("gamespeed", GameSimSpeed)

        Return json
    End Function

    ''' <summary>
    ''' Returns the head and body of the home box-score table as HTML text, without the enclosing
    ''' table tag. Only on-court players are listed: for each of the 12 roster slots it scans
    ''' on-court slots 1 to 5 for the same PlayerID, so rows follow roster order, while stats come
    ''' from the matching on-court slot i rather than roster slot Y.
    ''' </summary>
    Public Function loadShowHomeStats(webui As WebUI, jsonObj As Object) As Object
        Dim sBuf As New StringBuilder
        Dim Y As Integer
        Dim i As Integer


        sBuf.Append("<thead><tr><th>#</th><th>Player</th><th>FLS</th><th>PTS</th><th>AST</th><th>REB</th><th>STL</th><th>BLK</th><th>FG</th></tr></thead>")
        sBuf.Append("<tbody>")
        For Y = 1 To 12
            For i = 1 To 5
                If mPlayers(0, Y).PlayerID = mInGame(0, i).PlayerID Then
                    ' The name shows as the first initial, a period and the last name; REB sums
                    ' both rebound kinds and FG is made-attempted, e.g. 6-11.
                    sBuf.Append("<tr><td>" & mPlayers(0, Y).JerseyNumber & "</td><td>" & Trim(Mid(mPlayers(0, Y).FirstName, 1, 1)) & ". " & mPlayers(0, Y).LastName & _
                                "</td><td>" & mInGameStats(0, i).Fouls & "</td><td>" & mInGameStats(0, i).Points & "</td><td>" & mInGameStats(0, i).Assists & "</td><td>" & _
                                mInGameStats(0, i).ORebs + mInGameStats(0, i).DRebs & "</td><td>" & mInGameStats(0, i).Steals & "</td><td>" & mInGameStats(0, i).Blocks & _
                                "</td><td>" & mInGameStats(0, i).FGM & "-" & mInGameStats(0, i).FGA & "</td></tr>")
                End If
            Next
        Next
        sBuf.Append("</tbody>")

        Return sBuf.ToString
    End Function

    ''' <summary>
    ''' Same table as loadShowHomeStats, built for side 1; the header and row cells in both methods
    ''' must stay in the same column order.
    ''' </summary>
    Public Function loadShowAwayStats(webui As WebUI, jsonObj As Object) As Object
        Dim sBuf As New StringBuilder
        Dim Y As Integer
        Dim i As Integer

        sBuf.Append("<thead><tr><th>#</th><th>Player</th><th>FLS</th><th>PTS</th><th>AST</th><th>REB</th><th>STL</th><th>BLK</th><th>FG</th></tr></thead>")
        sBuf.Append("<tbody>")
        For Y = 1 To 12
            For i = 1 To 5
                If mPlayers(1, Y).PlayerID = mInGame(1, i).PlayerID Then
                    sBuf.Append("<tr><td>" & mPlayers(1, Y).JerseyNumber & "</td><td>" & Trim(Mid(mPlayers(1, Y).FirstName, 1, 1)) & ". " & mPlayers(1, Y).LastName & _
                                "</td><td>" & mInGameStats(1, i).Fouls & "</td><td>" & mInGameStats(1, i).Points & "</td><td>" & mInGameStats(1, i).Assists & "</td><td>" & _
                                mInGameStats(1, i).ORebs + mInGameStats(1, i).DRebs & "</td><td>" & mInGameStats(1, i).Steals & "</td><td>" & mInGameStats(1, i).Blocks & _
                                "</td><td>" & mInGameStats(1, i).FGM & "-" & mInGameStats(1, i).FGA & "</td></tr>")
                End If
            Next
        Next
        sBuf.Append("</tbody>")

        Return sBuf.ToString
    End Function



End Class
