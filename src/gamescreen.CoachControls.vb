' Runs the coach's in-game actions on the game screen: working or yelling at the referee, calling
' timeouts and plays, changing speed, and starting or pausing the simulation. The public load
' functions take a JS data object from the web UI, read named fields from it and change shared
' state (mRef, mWorking, mTeam, mPossession and the in-game player arrays). Referee actions move a
' per-side favor and the shared Tolerance through random rolls, and report each result in a toast
' whose text passes through ToastText. loadPlay must set ContinueOn and clear GamePaused before
' ResumeGame runs its loop, and pauseGame ends that loop by raising GamePaused.
Imports EVVITO.ModGlobals
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Escapes text for a single-quoted JavaScript string literal. Backslashes are doubled first
    ''' and quotes escaped second; the other order would double the backslashes just added before
    ''' quotes. For example, O'Neil becomes O\'Neil.
    ''' </summary>
    Private Function ToastText(ByVal strText As String) As String
        Return Replace(Replace(strText, "\", "\\"), "'", "\'")
    End Function

    ''' <summary>
    ''' Resolves one attempt to work the referee for a player of side intTeam, where 0 uses the home
    ''' fields and any other value uses the visitor fields. Each call raises the side's worked
    ''' count, rolls against Tolerance and may move the side's favor by one. Once favor is -10 or
    ''' lower, the player is charged a technical and the UI shows it.
    ''' </summary>
    Private Sub WorkRefPlayer(ByRef intTeam As Integer, ByRef intPlayer As Integer)
        Dim intRoll As Integer
        Dim strWork As String
        Dim myjs As String

        ' When GamePlayType is 7, the referee is never worked and no state changes.
        If GamePlayType = 7 Then Exit Sub

        'Reviews referee duties and opportunity to tamper
        If intTeam = 0 And (mWorking.ScoreHome - mWorking.ScoreAway >= 20) Then Exit Sub
        ' Together with the home check above, this skips a side that leads by 20 or more. A side
        ' that trails by any margin still gets through.
        If intTeam = 1 And (mWorking.ScoreAway - mWorking.ScoreHome >= 20) Then Exit Sub

        ' Skips a player whose technicals equal 1 or whose fouls equal 4, so such a player never
        ' reaches the technical path below.
        If mInGameStats(intTeam, intPlayer).Techs = 1 Or mInGameStats(intTeam, intPlayer).Fouls = 4 Then Exit Sub

        If intTeam = 0 Then
            ' Every 25 home workings lower Tolerance by 5 and restart the count. Tolerance is one
            ' shared field, so either side's count lowers it for both sides.
            mRef.HomeTimesWorked += 1
            If mRef.HomeTimesWorked >= 25 Then
                mRef.Tolerance -= 5
                mRef.HomeTimesWorked = 0
            End If
            intRoll = RandomRange(1, 100)
            ' Example with Tolerance 80: a roll above 80 costs one favor, a roll below Int(80 /
            ' 10) = 8 gains one, and any other roll changes nothing. As Tolerance drops, the bad
            ' band widens and the good band narrows.
            If intRoll > mRef.Tolerance Then
                'bad mojo. warning and favor hit
                mRef.HomeFavor -= 1
                ' Mid takes the first character of the first name, so the text reads like "J.
                ' Smith".
                strWork = mTeam(intTeam).SchoolName & " - " & "The referee warns " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                ' In fast-forward the toast is skipped, but the favor change still applies.
                If FastForward = False Then
                    myjs = "showToastbad('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If
            ElseIf intRoll < Int(mRef.Tolerance / 10) Then
                'good mojo. favor improved.
                mRef.HomeFavor += 1
                strWork = mTeam(intTeam).SchoolName & " - " & "The referee listens to " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If FastForward = False Then
                    myjs = "showToastgood('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If
            Else
                'neutral mojo. no tampering no favor change.
                strWork = mTeam(intTeam).SchoolName & " - " & "The referee ignores " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName
                If FastForward = False Then
                    myjs = "showToastmeh('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If
            End If
            ' This is checked after every roll and favor is not reset here. While favor stays at
            ' -10 or lower, each later working by this side charges another technical, unless a
            ' good roll lifts favor above -10.
            If mRef.HomeFavor <= -10 Then
                mWorking.HomeTech = True
                ' Team fouls are capped at 10, and from 7 on the opponent is in the bonus. For
                ' example, going from 6 to 7 sets BonusAway.
                mWorking.TeamFoulsHome += 1
                If mWorking.TeamFoulsHome > 10 Then mWorking.TeamFoulsHome = 10
                If mWorking.TeamFoulsHome >= 7 Then mWorking.BonusAway = True
                mInGameStats(intTeam, intPlayer).Techs += 1
                mInGameStats(intTeam, intPlayer).Fouls += 1

                myjs = "whistle"
                PlayGameSound(myjs)

                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>")

                sGamePBP = sGamePBP & "<br>" & "The ref has called a technical foul on " & mInGame(intTeam, intPlayer).PlayerName & "!"

                g_webUI.html("#pbptxt", sGamePBP & "")

                ' PrimeColor is an OLE color integer; ColorTranslator turns it into an HTML color
                ' for the label background.
                g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle((mTeam(intTeam).PrimeColor))) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(intTeam).LogoPath & "> Technical Foul - " & mInGame(intTeam, intPlayer).PlayerName & " </div>")

                Exit Sub

            End If

        Else
            ' The visitor branch mirrors the home branch on the Visitor fields and uses the same
            ' shared Tolerance.
            mRef.VisitorTimesWorked += 1
            If mRef.VisitorTimesWorked >= 25 Then
                mRef.Tolerance -= 5
                mRef.VisitorTimesWorked = 0
            End If
            intRoll = RandomRange(1, 100)
            If intRoll > mRef.Tolerance Then
                'bad mojo. warning and favor hit
                mRef.VisitorFavor -= 1
                strWork = mTeam(intTeam).SchoolName & " - " & "The referee warns " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName

                If FastForward = False Then
                    myjs = "showToastbad('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If
            ElseIf intRoll < Int(mRef.Tolerance / 10) Then
                'good mojo. favor improved.
                mRef.VisitorFavor += 1
                strWork = mTeam(intTeam).SchoolName & " - " & "The referee listens to " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName

                If FastForward = False Then
                    myjs = "showToastgood('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If
            Else
                'neutral mojo. no tampering no favor change.
                strWork = mTeam(intTeam).SchoolName & " - " & "The referee ignores " & Trim(Mid(mInGame(intTeam, intPlayer).FirstName, 1, 1)) & ". " & mInGame(intTeam, intPlayer).LastName

                If FastForward = False Then
                    myjs = "showToastmeh('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If
            End If
            If mRef.VisitorFavor <= -10 Then
                mWorking.VisitorTech = True
                mWorking.TeamFoulsAway += 1
                If mWorking.TeamFoulsAway > 10 Then mWorking.TeamFoulsAway = 10
                ' A visitor technical gives the bonus to the home side once visitor team fouls
                ' reach 7.
                If mWorking.TeamFoulsAway >= 7 Then mWorking.BonusHome = True
                mInGameStats(intTeam, intPlayer).Techs += 1
                mInGameStats(intTeam, intPlayer).Fouls += 1

                myjs = "whistle"
                PlayGameSound(myjs)

                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/tech.png'>")

                sGamePBP = sGamePBP & "<br>" & "The ref has called a technical foul on " & mInGame(intTeam, intPlayer).PlayerName & "!"
                g_webUI.html("#pbptxt", sGamePBP & "")

                g_webUI.html("#labpbp", "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle((mTeam(intTeam).PrimeColor))) & "; color:white'><img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(intTeam).LogoPath & "> Technical Foul - " & mInGame(intTeam, intPlayer).PlayerName & " </div>")
                Exit Sub

            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads iTeam from the UI data and passes it to YellRef. It returns Nothing, so no data goes
    ''' back to the page.
    ''' </summary>
    Public Function loadYellRef(webui As WebUI, jsonObj As Object) As Object
        Dim intTeam As Integer
        intTeam = HelperLib.getValueFromJSDataObject(jsonObj, "iTeam")
        YellRef(intTeam)
        Return Nothing
    End Function
    ''' <summary>
    ''' Resolves the coach yelling at the referee for side intTeam. Each yell counts 10 toward the
    ''' worked count, so yells lower Tolerance much faster than player workings. The coach is
    ''' warned, threatened or ignored. Only a threat can flag a technical, and no fouls or stats are
    ''' changed in this method.
    ''' </summary>
    Private Sub YellRef(ByRef intTeam As Integer)
        Dim intRoll As Integer
        Dim strWork As String
        Dim blnTalk As Boolean
        Dim myjs As String

        If GamePlayType = 7 Then Exit Sub

        'Reviews referee duties and opportunity to tamper
        If intTeam = 0 And (mWorking.ScoreHome - mWorking.ScoreAway >= 20) Then Exit Sub
        If intTeam = 1 And (mWorking.ScoreAway - mWorking.ScoreHome >= 20) Then Exit Sub

        If intTeam = 0 Then
            mRef.HomeTimesWorked += 10
            ' The test is for 20 or more. A count already raised by WorkRefPlayer, for example to
            ' 3, goes 13, 23 and is reset at 23.
            If mRef.HomeTimesWorked >= 20 Then
                mRef.Tolerance -= 5
                mRef.HomeTimesWorked = 0
            End If
            intRoll = RandomRange(1, 100)
            ' Example with Tolerance 80: rolls under Int(80 / 2) = 40 dock 2 favor, rolls from 40
            ' up to 98 take the threatened path, and 99 or more are ignored. A lower Tolerance
            ' shrinks the warned band and widens the threatened one.
            If intRoll < Int(mRef.Tolerance / 2) Then
                'we're warned you ref and get your favor docked
                mRef.HomeFavor -= 2

                strWork = mTeam(0).SchoolName & " - " & "The referee sternly warns the coach."
                If FastForward = False Then
                    myjs = "showToastbad('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If

                blnTalk = False
            ElseIf intRoll < 99 Then
                'we're threatened and listened to
                mRef.HomeFavor += RandomRange(0, 7) - 3
                strWork = mTeam(0).SchoolName & " - " & "The referee threatens the coach!"
                If FastForward = False Then
                    myjs = "showToastbad('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If
                blnTalk = True
            Else
                'we're ignored
                strWork = mTeam(0).SchoolName & " - " & "The referee ignores the coach."
                If FastForward = False Then
                    myjs = "showToastmeh('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If
                blnTalk = False
            End If
            ' The flag is raised only after a threat, and only while HomeTechs is 2 or less. Apart
            ' from the flag, the tech itself is not recorded here.
            If blnTalk = True Then
                If mRef.HomeTechs <= 2 Then
                    'tee it up
                    mWorking.HomeTech = True
                End If
            End If
            Exit Sub
        Else

            mRef.VisitorTimesWorked += 10
            If mRef.VisitorTimesWorked >= 20 Then
                mRef.Tolerance -= 5
                mRef.VisitorTimesWorked = 0
            End If
            ' The visitor roll reaches 130 but the thresholds are the same as for home. Rolls of
            ' 99 or more, which are ignored, therefore make up a larger share for the visitor, and
            ' the warned band makes up a smaller one.
            intRoll = RandomRange(1, 130)
            If intRoll < Int(mRef.Tolerance / 2) Then
                'we're warned you ref and get your favor docked
                mRef.VisitorFavor -= 2

                strWork = mTeam(1).SchoolName & " - " & "The referee sternly warns the coach."
                If FastForward = False Then
                    myjs = "showToastbad('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If
                blnTalk = False
            ElseIf intRoll < 99 Then
                'we're threatened and listened to
                mRef.VisitorFavor += RandomRange(0, 7) - 3
                strWork = mTeam(1).SchoolName & " - " & "The referee threatens the coach!"
                If FastForward = False Then
                    myjs = "showToastbad('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If
                blnTalk = True
            Else
                'we're ignored
                strWork = mTeam(1).SchoolName & " - " & "The referee ignores the coach."
                If FastForward = False Then
                    myjs = "showToastmeh('" & ToastText(strWork) & "')"
                    g_webUI.executeJavaScript(myjs)
                End If
                blnTalk = False
            End If
            ' This mirrors the home rule: the flag is raised only after a threat and only while
            ' VisitorTechs is 2 or less.
            If blnTalk = True Then
                If mRef.VisitorTechs <= 2 Then
                    'tee it up
                    mWorking.VisitorTech = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records a timeout request for the side in iTeam in shared fields, with TimeOutLength 60. The
    ''' 30 version below differs only in length.
    ''' </summary>
    Public Function loadCallFullTimeOut(webui As WebUI, jsonObj As Object) As Object
        Dim intTeam As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iTeam")
        TimeOutFlag = True
        TimeOutTeam = intTeam
        TimeOutLength = 60
        Return Nothing
    End Function
    Public Function loadCall30TimeOut(webui As WebUI, jsonObj As Object) As Object
        Dim intTeam As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iTeam")
        TimeOutFlag = True
        TimeOutTeam = intTeam
        TimeOutLength = 30
        Return Nothing
    End Function
    ''' <summary>
    ''' Stores iSpeed in GameSimSpeed as it is, with no range check here.
    ''' </summary>
    Public Function loadChangeSpeed(webui As WebUI, jsonObj As Object) As Object
        Dim intSpeed As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iSpeed")
        GameSimSpeed = intSpeed

        Return Nothing
    End Function


    ''' <summary>
    ''' Starts or resumes the simulation. bFF turns on fast-forward, which also keeps the looping
    ''' ambience from playing. ContinueOn and GamePaused are set before ResumeGame because its loop
    ''' exits at once if ContinueOn is false and stops on its first pass if GamePaused is true. It
    ''' returns an empty dictionary.
    ''' </summary>
    Public Function loadPlay(webui As WebUI, jsonObj As Object) As Object
        Dim dic As New Dictionary(Of String, Object)

        FastForward = HelperLib.getValueFromJSDataObject(jsonObj, "bFF")

        If GameSounds = True And FastForward = False Then
            g_webUI.Audio.play("ingame\ambience.wav", True)
        End If

        ContinueOn = True
        GamePaused = False
        ClearMediaFlag()

        ResumeGame()
        Return dic
    End Function


    ''' <summary>
    ''' Raises the pause flag only. ResumeGame's loop sees it before its next ContinueGame call,
    ''' clears ContinueOn and ends.
    ''' </summary>
    Public Sub pauseGame()
        GamePaused = True
        StopAllLoopSounds()
    End Sub

    ''' <summary>
    ''' Runs the game loop on the UI thread, calling ContinueGame over and over until it sees a
    ''' pause. In fast-forward, MessagePumpSet(20) runs on every pass, including the last pass after
    ''' a pause.
    ''' </summary>
    Private Sub ResumeGame()
        g_webUI.runOnUIThread(Sub()
                                  While ContinueOn
                                      If GamePaused Then
                                          ContinueOn = False
                                      Else
                                          ContinueGame()
                                      End If

                                      If FastForward = True Then MessagePumpSet(20)
                                  End While
                              End Sub)
    End Sub

    ''' <summary>
    ''' Tells the UI which team's strategy to display: team 1 when VisitorControl is 1, otherwise
    ''' team 0. It then copies each on-court player's record and stats back into the roster arrays
    ''' of both teams, matching on PlayerID.
    ''' </summary>
    Public Function loadUpdateCoaching(webui As WebUI, jsonObj As Object) As Object
        Dim dic As New Dictionary(Of String, Object)

        Dim t, p1 As Integer

        If VisitorControl = 1 Then
            dic.Add("stratdisplayteam", 1)
        Else
            dic.Add("stratdisplayteam", 0)
        End If

        For t = 0 To 1
            For p = 1 To mTeam(t).NumPlayers
                p1 = 1
                Do
                    ' Every roster player is checked against all five on-court slots. IDs of 0 or
                    ' less never match, so empty slots cannot overwrite roster entries.
                    If mPlayers(t, p).PlayerID = mInGame(t, p1).PlayerID And mPlayers(t, p).PlayerID > 0 Then
                        mPlayers(t, p) = mInGame(t, p1)
                        mStats(t, p) = mInGameStats(t, p1)
                    End If
                    p1 += 1
                Loop Until p1 > 5
            Next p
        Next t

        Return dic
    End Function

    ''' <summary>
    ''' Decides which coaching panels the UI may offer the team in stratdisplayteam. Example: in a
    ''' called timeout with home in possession and HomeControl 1, home gets both timeout and
    ''' motivate, while a visitor with VisitorControl 1 gets motivate only. A media timeout allows
    ''' motivate only, and no timeout allows neither.
    ''' </summary>
    Public Function loadUpdateTimeout(webui As WebUI, jsonObj As Object) As Object
        Dim dic As New Dictionary(Of String, Object)
        Dim str As New Text.StringBuilder
        Dim intTeam, intPlayer As Integer
        Dim blnTimeOut, blnMotivate As Boolean

        intTeam = HelperLib.getValueFromJSDataObject(jsonObj, "stratdisplayteam")

        If mWorking.IsTimeout = True Then
            If mWorking.Possession = intTeam Then
                ' And binds tighter than Or, so this reads as (home and HomeControl 1) or (visitor
                ' and VisitorControl 1).
                If intTeam = 0 And HomeControl = 1 Or intTeam = 1 And VisitorControl = 1 Then
                    blnTimeOut = True
                Else
                    blnTimeOut = False
                End If
            Else
                blnTimeOut = False
            End If
            If intTeam = 0 And HomeControl = 1 Or intTeam = 1 And VisitorControl = 1 Then
                blnMotivate = True
            Else
                blnMotivate = False
            End If
        ElseIf mWorking.MediaTimeOut = True Then
            blnTimeOut = False
            If intTeam = 0 And HomeControl = 1 Or intTeam = 1 And VisitorControl = 1 Then
                blnMotivate = True
            Else
                blnMotivate = False
            End If
        Else
            blnTimeOut = False
            blnMotivate = False
        End If

        dic.Add("timeout", blnTimeOut)
        dic.Add("motivate", blnMotivate)


        If blnTimeOut = True Then
            ' The option values are PlayerIDs, with 0 for no player. The same five on-court
            ' players fill both dropdowns.
            str.Append("<div Class='item' data-value='0'>No Player</div>")
            For intPlayer = 1 To 5
                str.Append("<div Class='item' data-value='" & mInGame(intTeam, intPlayer).PlayerID & "'>" & mInGame(intTeam, intPlayer).FirstName & " " & mInGame(intTeam, intPlayer).LastName & "</div>")
            Next intPlayer

            webui.html("#ddplayer1select", str.ToString)
            webui.html("#ddplayer2select", str.ToString)

        End If

        Return dic
    End Function


    ''' <summary>
    ''' Stores the play call and two player IDs on the team record, then may recompute the
    ''' possession's offense or defense set.
    ''' </summary>
    Public Function loadCallPlay(webui As WebUI, jsonObj As Object) As Object
        Dim intTeam, intPlay, player1, player2 As Integer

        intTeam = HelperLib.getValueFromJSDataObject(jsonObj, "stratdisplayteam")
        intPlay = HelperLib.getValueFromJSDataObject(jsonObj, "playcall")
        player1 = HelperLib.getValueFromJSDataObject(jsonObj, "p1")
        player2 = HelperLib.getValueFromJSDataObject(jsonObj, "p2")
        mTeam(intTeam).PlayCalled = intPlay
        mTeam(intTeam).PlayerCalled(1) = player1
        mTeam(intTeam).PlayerCalled(2) = player2


        ' When HomeControl is 1 and home has the ball, the offense set is recomputed only if
        ' home's stored PlayCalled is 0. Without the ball, the defense set is recomputed only when
        ' Defenders is 0 and DefenseSet is 5 or less. Both blocks read the stored team records
        ' rather than intTeam, so both can run on one call.
        If HomeControl = 1 Then
            If mWorking.Possession = 0 Then
                If mTeam(0).PlayCalled = 0 Then
                    mPossession.OffenseSet = GetOffenseSet()
                End If
            Else
                If mWorking.Defenders = 0 And mPossession.DefenseSet <= 5 Then
                    mPossession.DefenseSet = GetDefenseSet()
                End If
            End If
        End If
        ' This mirrors the home block for VisitorControl, with possession 1 and Defenders 1.
        If VisitorControl = 1 Then
            If mWorking.Possession = 1 Then
                If mTeam(1).PlayCalled = 0 Then
                    mPossession.OffenseSet = GetOffenseSet()
                End If
            Else
                If mWorking.Defenders = 1 And mPossession.DefenseSet <= 5 Then
                    mPossession.DefenseSet = GetDefenseSet()
                End If
            End If
        End If
        Return Nothing
    End Function


End Class
