' Handles two actions on the in-game screen: a coaching attempt to motivate players, and advancing
' play by one step. loadMotivatePlayers reads the team, approach and target from a page data
' object and counts the use. It then rolls random numbers that scale every rating of the team or
' of one player up or down and change attitude in PlayerList. It clamps attitude to 0–100 and
' shows a colored toast through JavaScript. ContinueGame checks entries 1 to 5 of each side's
' mInGameStats for a foul-out, runs a possession, and handles dead balls and the end of the game.
' It sets ContinueOn to say whether play may keep going without stopping.
Imports ElectricUI

Imports Steamworks

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Handles a motivation request from the page. A tarPlay of zero or less addresses the whole
    ''' roster, and any other value is matched against PlayerID on the current team. pMotType 1, 2
    ''' and 3 are high intensity, pep talk and praise. The result is delivered only through rating
    ''' and attitude changes and a toast, never through the return value.
    ''' </summary>
    Public Function loadMotivatePlayers(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim curteam As Integer = CType(HelperLib.getValueFromJSDataObject(jsonObj, "stratdisplayteam", Nothing), Integer)
        Dim pMotType As Integer = CType(HelperLib.getValueFromJSDataObject(jsonObj, "motapproach", Nothing), Integer)
        Dim tarPlay As Integer = CType(HelperLib.getValueFromJSDataObject(jsonObj, "mottarget", Nothing), Integer)

        ' The count is raised before any test, so the first use compares as 1. For example, high
        ' intensity works normally on uses 1 and 2, and the third use falls to the annoyed branch.
        ' A pMotType other than 1–3 is still counted but changes nothing else.
        mTeam(curteam).MotivatesUsed(pMotType) += 1
        Dim i, z As Integer
        Dim GoodRollMax As Integer
        Dim BadRollMin As Integer
        Dim msg As String
        Dim jsonstr As String
        ' Team-wide branch: one roll decides the outcome for the whole roster, except in the
        ' overuse case below.
        If tarPlay <= 0 Then
            If pMotType = 1 Then
                If mTeam(curteam).MotivatesUsed(pMotType) <= 2 Then
                    ' A roll of 25 or less raises every rating 5%, 70 or more lowers them 5% and
                    ' costs each player one attitude point, and anything between changes nothing.
                    ' Int drops the fraction, so a rating must be at least 20 to gain: Int(19 *
                    ' 1.05) = Int(19.95) = 19, but Int(20 * 1.05) = 21.
                    i = RandomRange(1, 100)
                    If i <= 25 Then
                        msg = "The players are fired up!"
                        jsonstr = "good"
                        ' mPlayers is indexed by team and a 1-based roster slot up to NumPlayers.
                        For z = 1 To mTeam(curteam).NumPlayers
                            With mPlayers(curteam, z)
                                .Rating_Athletic = Int(.Rating_Athletic * 1.05)
                                .Rating_Block = Int(.Rating_Block * 1.05)
                                .Rating_Defender = Int(.Rating_Defender * 1.05)
                                .Rating_Discipline = Int(.Rating_Discipline * 1.05)
                                .Rating_DReb = Int(.Rating_DReb * 1.05)
                                .Rating_Handling = Int(.Rating_Handling * 1.05)
                                .Rating_IQ = Int(.Rating_IQ * 1.05)
                                .Rating_OReb = Int(.Rating_OReb * 1.05)
                                .Rating_Passing = Int(.Rating_Passing * 1.05)
                                .Rating_Scoring = Int(.Rating_Scoring * 1.05)
                                .Rating_Steal = Int(.Rating_Steal * 1.05)
                            End With
                        Next
                    ElseIf i >= 70 Then
                        msg = "The players are tuning you out!"
                        jsonstr = "bad"
                        For z = 1 To mTeam(curteam).NumPlayers
                            With mPlayers(curteam, z)
                                ' A 5% cut on 61 gives Int(57.95) = 57. After a good and a bad
                                ' result in turn, a rating ends below where it started.
                                .Rating_Athletic = Int(.Rating_Athletic * 0.95)
                                .Rating_Block = Int(.Rating_Block * 0.95)
                                .Rating_Defender = Int(.Rating_Defender * 0.95)
                                .Rating_Discipline = Int(.Rating_Discipline * 0.95)
                                .Rating_DReb = Int(.Rating_DReb * 0.95)
                                .Rating_Handling = Int(.Rating_Handling * 0.95)
                                .Rating_IQ = Int(.Rating_IQ * 0.95)
                                .Rating_OReb = Int(.Rating_OReb * 0.95)
                                .Rating_Passing = Int(.Rating_Passing * 0.95)
                                .Rating_Scoring = Int(.Rating_Scoring * 0.95)
                                .Rating_Steal = Int(.Rating_Steal * 0.95)
                                ' Attitude lives in PlayerList, keyed by PlayerID, and not in the
                                ' mPlayers roster entry whose ratings change above.
                                PlayerList(.PlayerID).AttitudeC -= 1
                            End With
                        Next
                    Else
                        msg = "The players are not responding."
                        jsonstr = "meh"
                    End If
                Else
                    ' After the second high-intensity use, each player rolls separately and only
                    ' attitude is affected. msg and jsonstr are overwritten on each pass, so the
                    ' toast reflects the last roster slot's roll alone.
                    For z = 1 To mTeam(curteam).NumPlayers
                        With mPlayers(curteam, z)
                            ' A roll of 1–20 costs two attitude points, 21–60 costs one, and
                            ' higher rolls cost nothing.
                            i = RandomRange(1, 100)
                            If i <= 20 Then
                                msg = "The players are getting sick of being yelled at."
                                jsonstr = "bad"
                                PlayerList(.PlayerID).AttitudeC -= 2
                            ElseIf i <= 60 Then
                                msg = "The players are getting annoyed."
                                jsonstr = "bad"
                                PlayerList(.PlayerID).AttitudeC -= 1
                            Else
                                msg = "The players are not responding."
                                jsonstr = "meh"
                            End If
                        End With
                    Next
                End If
            ElseIf pMotType = 2 Then
                ' A pep talk works for up to five uses, with smaller 3% steps. For example, Int(50
                ' * 1.03) = Int(51.5) = 51.
                If mTeam(curteam).MotivatesUsed(pMotType) <= 5 Then
                    i = RandomRange(1, 100)
                    If i <= 25 Then
                        msg = "The players are showing some signs of life!"
                        jsonstr = "good"
                        For z = 1 To mTeam(curteam).NumPlayers
                            With mPlayers(curteam, z)
                                .Rating_Athletic = Int(.Rating_Athletic * 1.03)
                                .Rating_Block = Int(.Rating_Block * 1.03)
                                .Rating_Defender = Int(.Rating_Defender * 1.03)
                                .Rating_Discipline = Int(.Rating_Discipline * 1.03)
                                .Rating_DReb = Int(.Rating_DReb * 1.03)
                                .Rating_Handling = Int(.Rating_Handling * 1.03)
                                .Rating_IQ = Int(.Rating_IQ * 1.03)
                                .Rating_OReb = Int(.Rating_OReb * 1.03)
                                .Rating_Passing = Int(.Rating_Passing * 1.03)
                                .Rating_Scoring = Int(.Rating_Scoring * 1.03)
                                .Rating_Steal = Int(.Rating_Steal * 1.03)
                            End With
                        Next
                    ElseIf i >= 90 Then
                        ' A roll of 90 or more still cuts ratings 3%, but it is reported with the
                        ' neutral toast and leaves attitude alone.
                        msg = "The players do not seem interested."
                        jsonstr = "meh"
                        For z = 1 To mTeam(curteam).NumPlayers
                            With mPlayers(curteam, z)
                                .Rating_Athletic = Int(.Rating_Athletic * 0.97)
                                .Rating_Block = Int(.Rating_Block * 0.97)
                                .Rating_Defender = Int(.Rating_Defender * 0.97)
                                .Rating_Discipline = Int(.Rating_Discipline * 0.97)
                                .Rating_DReb = Int(.Rating_DReb * 0.97)
                                .Rating_Handling = Int(.Rating_Handling * 0.97)
                                .Rating_IQ = Int(.Rating_IQ * 0.97)
                                .Rating_OReb = Int(.Rating_OReb * 0.97)
                                .Rating_Passing = Int(.Rating_Passing * 0.97)
                                .Rating_Scoring = Int(.Rating_Scoring * 0.97)
                                .Rating_Steal = Int(.Rating_Steal * 0.97)
                            End With
                        Next
                    Else
                        msg = "The players are not responding."
                        jsonstr = "meh"
                    End If
                Else
                    ' From the sixth pep talk on there is no roll: every player loses one attitude
                    ' point.
                    msg = "The players are getting annoyed."
                    jsonstr = "bad"
                    For z = 1 To mTeam(curteam).NumPlayers
                        With mPlayers(curteam, z)
                            PlayerList(.PlayerID).AttitudeC -= 1
                        End With
                    Next
                End If
            ElseIf pMotType = 3 Then
                ' Praise works for up to ten uses and only raises ratings by 2%, on a roll of 20
                ' or less. A rating below 50 cannot rise by 2%: Int(49 * 1.02) = 49, while Int(50
                ' * 1.02) = 51. Beyond ten uses, team-wide praise changes nothing.
                If mTeam(curteam).MotivatesUsed(pMotType) <= 10 Then
                    i = RandomRange(1, 100)
                    If i <= 20 Then
                        msg = "The players appreciate the praise!"
                        jsonstr = "good"
                        For z = 1 To mTeam(curteam).NumPlayers
                            With mPlayers(curteam, z)
                                .Rating_Athletic = Int(.Rating_Athletic * 1.02)
                                .Rating_Block = Int(.Rating_Block * 1.02)
                                .Rating_Defender = Int(.Rating_Defender * 1.02)
                                .Rating_Discipline = Int(.Rating_Discipline * 1.02)
                                .Rating_DReb = Int(.Rating_DReb * 1.02)
                                .Rating_Handling = Int(.Rating_Handling * 1.02)
                                .Rating_IQ = Int(.Rating_IQ * 1.02)
                                .Rating_OReb = Int(.Rating_OReb * 1.02)
                                .Rating_Passing = Int(.Rating_Passing * 1.02)
                                .Rating_Scoring = Int(.Rating_Scoring * 1.02)
                                .Rating_Steal = Int(.Rating_Steal * 1.02)
                            End With
                        Next
                    Else
                        msg = "The players are not responding."
                        jsonstr = "meh"
                    End If
                End If
            End If
        Else
            ' GoodRollMax is the roll at or below which the player responds well, and BadRollMin is the roll at
            ' or above which it backfires. A higher Personality widens the good band. If tarPlay
            ' is not on this roster, both stay 0, no player matches below, and no rating changes,
            ' but the use was still counted.
            For z = 1 To mTeam(curteam).NumPlayers 'get the player rating
                ' This finds the target's Personality. For example, a Personality of 65 meets the
                ' second tier, so GoodRollMax = 25 and BadRollMin = 70.
                If mPlayers(curteam, z).PlayerID = tarPlay Then
                    If PlayerList(mPlayers(curteam, z).PlayerID).Personality >= 80 Then
                        GoodRollMax = 30
                        BadRollMin = 80
                    ElseIf PlayerList(mPlayers(curteam, z).PlayerID).Personality >= 60 Then
                        GoodRollMax = 25
                        BadRollMin = 70
                    ElseIf PlayerList(mPlayers(curteam, z).PlayerID).Personality >= 40 Then
                        GoodRollMax = 20
                        BadRollMin = 70
                    ElseIf PlayerList(mPlayers(curteam, z).PlayerID).Personality >= 20 Then
                        GoodRollMax = 20
                        BadRollMin = 65
                    Else
                        GoodRollMax = 15
                        BadRollMin = 60
                    End If
                End If
            Next
            ' Targeted high intensity has the same two-use limit as the team version, but the
            ' bands come from the target's Personality instead of fixed values.
            If pMotType = 1 Then 'high intensity
                If mTeam(curteam).MotivatesUsed(pMotType) <= 2 Then
                    i = RandomRange(1, 100)
                    ' Each outcome searches the roster again and only the matching slot is
                    ' changed, so msg is set only when the target is found.
                    If i <= GoodRollMax Then
                        For z = 1 To mTeam(curteam).NumPlayers
                            With mPlayers(curteam, z)
                                If .PlayerID = tarPlay Then
                                    msg = .FirstName & " is really fired up!"
                                    jsonstr = "good"
                                    .Rating_Athletic = Int(.Rating_Athletic * 1.05)
                                    .Rating_Block = Int(.Rating_Block * 1.05)
                                    .Rating_Defender = Int(.Rating_Defender * 1.05)
                                    .Rating_Discipline = Int(.Rating_Discipline * 1.05)
                                    .Rating_DReb = Int(.Rating_DReb * 1.05)
                                    .Rating_Handling = Int(.Rating_Handling * 1.05)
                                    .Rating_IQ = Int(.Rating_IQ * 1.05)
                                    .Rating_OReb = Int(.Rating_OReb * 1.05)
                                    .Rating_Passing = Int(.Rating_Passing * 1.05)
                                    .Rating_Scoring = Int(.Rating_Scoring * 1.05)
                                    .Rating_Steal = Int(.Rating_Steal * 1.05)
                                End If
                            End With
                        Next
                    ElseIf i >= BadRollMin Then
                        ' With Personality 85, a roll of 1–30 is good, 80 or more is bad, and
                        ' 31–79 is neutral. A bad result costs two attitude points as well as 5%
                        ' of each rating.
                        For z = 1 To mTeam(curteam).NumPlayers
                            With mPlayers(curteam, z)
                                If .PlayerID = tarPlay Then
                                    msg = .FirstName & " has tuned you out!"
                                    jsonstr = "bad"
                                    .Rating_Athletic = Int(.Rating_Athletic * 0.95)
                                    .Rating_Block = Int(.Rating_Block * 0.95)
                                    .Rating_Defender = Int(.Rating_Defender * 0.95)
                                    .Rating_Discipline = Int(.Rating_Discipline * 0.95)
                                    .Rating_DReb = Int(.Rating_DReb * 0.95)
                                    .Rating_Handling = Int(.Rating_Handling * 0.95)
                                    .Rating_IQ = Int(.Rating_IQ * 0.95)
                                    .Rating_OReb = Int(.Rating_OReb * 0.95)
                                    .Rating_Passing = Int(.Rating_Passing * 0.95)
                                    .Rating_Scoring = Int(.Rating_Scoring * 0.95)
                                    .Rating_Steal = Int(.Rating_Steal * 0.95)
                                    PlayerList(.PlayerID).AttitudeC -= 2
                                End If
                            End With
                        Next
                    Else
                        ' The neutral message uses no name, so it needs no roster match.
                        msg = "He is not showing any response."
                        jsonstr = "meh"
                    End If
                Else
                    ' Overusing high intensity on one player rolls once for that player only. A
                    ' roll of 1–20 costs three attitude points, 21–60 costs two, and the rest cost
                    ' nothing.
                    For z = 1 To mTeam(curteam).NumPlayers
                        With mPlayers(curteam, z)
                            If .PlayerID = tarPlay Then
                                i = RandomRange(1, 100)
                                If i <= 20 Then
                                    PlayerList(.PlayerID).AttitudeC -= 3
                                    msg = .FirstName & " is very upset with you!"
                                    jsonstr = "bad"
                                ElseIf i <= 60 Then
                                    PlayerList(.PlayerID).AttitudeC -= 2
                                    msg = .FirstName & " looks very annoyed with you!"
                                    jsonstr = "bad"
                                Else
                                    msg = "He is not showing any response."
                                    jsonstr = "meh"
                                End If
                            End If
                        End With
                    Next
                End If
            ElseIf pMotType = 2 Then 'pep talk
                ' A pep talk on one player uses the same good band as high intensity but a bad
                ' band shifted up by 20, which makes a backfire rarer.
                If mTeam(curteam).MotivatesUsed(pMotType) <= 5 Then
                    i = RandomRange(1, 100)
                    If i <= GoodRollMax Then
                        For z = 1 To mTeam(curteam).NumPlayers
                            With mPlayers(curteam, z)
                                If .PlayerID = tarPlay Then
                                    msg = .FirstName & " nods along in agreement!"
                                    jsonstr = "good"
                                    .Rating_Athletic = Int(.Rating_Athletic * 1.03)
                                    .Rating_Block = Int(.Rating_Block * 1.03)
                                    .Rating_Defender = Int(.Rating_Defender * 1.03)
                                    .Rating_Discipline = Int(.Rating_Discipline * 1.03)
                                    .Rating_DReb = Int(.Rating_DReb * 1.03)
                                    .Rating_Handling = Int(.Rating_Handling * 1.03)
                                    .Rating_IQ = Int(.Rating_IQ * 1.03)
                                    .Rating_OReb = Int(.Rating_OReb * 1.03)
                                    .Rating_Passing = Int(.Rating_Passing * 1.03)
                                    .Rating_Scoring = Int(.Rating_Scoring * 1.03)
                                    .Rating_Steal = Int(.Rating_Steal * 1.03)
                                End If
                            End With
                        Next
                    ElseIf i >= (BadRollMin + 20) Then
                        ' This runs when the roll is at least BadRollMin + 20. That is 100 for the
                        ' top Personality tier and 80 for the bottom tier, so a calm player
                        ' backfires only on the highest roll.
                        For z = 1 To mTeam(curteam).NumPlayers
                            With mPlayers(curteam, z)
                                If .PlayerID = tarPlay Then
                                    msg = .FirstName & " seems less motivated."
                                    jsonstr = "bad"
                                    .Rating_Athletic = Int(.Rating_Athletic * 0.97)
                                    .Rating_Block = Int(.Rating_Block * 0.97)
                                    .Rating_Defender = Int(.Rating_Defender * 0.97)
                                    .Rating_Discipline = Int(.Rating_Discipline * 0.97)
                                    .Rating_DReb = Int(.Rating_DReb * 0.97)
                                    .Rating_Handling = Int(.Rating_Handling * 0.97)
                                    .Rating_IQ = Int(.Rating_IQ * 0.97)
                                    .Rating_OReb = Int(.Rating_OReb * 0.97)
                                    .Rating_Passing = Int(.Rating_Passing * 0.97)
                                    .Rating_Scoring = Int(.Rating_Scoring * 0.97)
                                    .Rating_Steal = Int(.Rating_Steal * 0.97)
                                    ' Besides the 3% rating cut, the target loses one attitude
                                    ' point.
                                    PlayerList(.PlayerID).AttitudeC -= 1
                                End If
                            End With
                        Next
                    Else
                        msg = "He is not showing any response."
                        jsonstr = "meh"
                    End If
                Else
                    ' From the sixth pep talk on, the target loses one attitude point with no
                    ' roll.
                    For z = 1 To mTeam(curteam).NumPlayers
                        With mPlayers(curteam, z)
                            If .PlayerID = tarPlay Then
                                msg = .FirstName & " seems kind of annoyed with you."
                                jsonstr = "bad"
                                PlayerList(.PlayerID).AttitudeC -= 1
                            End If
                        End With
                    Next
                End If
            ElseIf pMotType = 3 Then 'praise
                If mTeam(curteam).MotivatesUsed(pMotType) <= 10 Then
                    i = RandomRange(1, 100)
                    ' Praise succeeds on a roll at or below GoodRollMax minus 5: 25 for the highest
                    ' Personality tier and 10 for the lowest. Praise never lowers ratings.
                    If i <= GoodRollMax - 5 Then
                        ' The good band here is 5 below the targeted ones: for Personality 45,
                        ' GoodRollMax is 20, so rolls 1–15 succeed.
                        For z = 1 To mTeam(curteam).NumPlayers
                            With mPlayers(curteam, z)
                                If .PlayerID = tarPlay Then
                                    msg = .FirstName & " seems a little more motivated!"
                                    jsonstr = "good"
                                    .Rating_Athletic = Int(.Rating_Athletic * 1.02)
                                    .Rating_Block = Int(.Rating_Block * 1.02)
                                    .Rating_Defender = Int(.Rating_Defender * 1.02)
                                    .Rating_Discipline = Int(.Rating_Discipline * 1.02)
                                    .Rating_DReb = Int(.Rating_DReb * 1.02)
                                    .Rating_Handling = Int(.Rating_Handling * 1.02)
                                    .Rating_IQ = Int(.Rating_IQ * 1.02)
                                    .Rating_OReb = Int(.Rating_OReb * 1.02)
                                    .Rating_Passing = Int(.Rating_Passing * 1.02)
                                    .Rating_Scoring = Int(.Rating_Scoring * 1.02)
                                    .Rating_Steal = Int(.Rating_Steal * 1.02)
                                    ' A second roll reuses i. On 20 or less the target gains one
                                    ' attitude point, the only step in this method that raises
                                    ' attitude.
                                    i = RandomRange(1, 100)
                                    If i <= 20 Then
                                        PlayerList(.PlayerID).AttitudeC += 1
                                    End If
                                End If
                            End With
                        Next
                    Else
                        msg = "He is not showing any response."
                        jsonstr = "meh"
                    End If
                End If
            End If
        End If

        ' Attitude is clamped for the whole roster after every change. For example, a player at 1
        ' who loses 3 ends at 0 rather than -2.
        For z = 1 To mTeam(curteam).NumPlayers
            If PlayerList(mPlayers(curteam, z).PlayerID).AttitudeC < 0 Then
                PlayerList(mPlayers(curteam, z).PlayerID).AttitudeC = 0
            ElseIf PlayerList(mPlayers(curteam, z).PlayerID).AttitudeC > 100 Then
                PlayerList(mPlayers(curteam, z).PlayerID).AttitudeC = 100
            End If
        Next
        ' Backslashes are doubled before apostrophes are escaped, so the text can sit inside the
        ' single-quoted JavaScript string. Doing it in the other order would turn the added
        ' backslash in \' into \\' and end the string early, for example on a first name
        ' containing an apostrophe.
        msg = Replace(Replace(msg, "\", "\\"), "'", "\'")
        ' Only "good" and "bad" pick their own toast styles; "meh", or any unset value, gets the
        ' neutral toast.
        If jsonstr = "good" Then
            g_webUI.executeJavaScript("showToastgood('" & msg & "')")
        ElseIf jsonstr = "bad" Then
            g_webUI.executeJavaScript("showToastbad('" & msg & "')")
        Else
            g_webUI.executeJavaScript("showToastmeh('" & msg & "')")
        End If
        ' The page gets no data back; the toast carries the outcome.
        Return Nothing
    End Function

    ''' <summary>
    ''' Advances the game by one step and sets ContinueOn: True lets play run on, and False stops it
    ''' until something else resumes it. While the game is still running, a foul-out check comes
    ''' first, then one possession, then dead-ball handling.
    ''' </summary>
    Public Sub ContinueGame()
        Dim i As Integer
        Dim foulOut As Boolean = False


        If mWorking.IsEndOfGame = False Then
            ' Only entries 1 to 5 of each side, 0 and 1, are checked. A foul-out is recognized
            ' when the count equals exactly 5.
            For i = 1 To 5 'check for players who may have fouled out
                If mInGameStats(0, i).Fouls = 5 Then
                    foulOut = True
                End If
                If mInGameStats(1, i).Fouls = 5 Then
                    foulOut = True
                End If
            Next
            ' Play halts before the possession runs. Sounds stop, ContinueOn is cleared, the user
            ' is warned, and CheckForSubs is called, so no play happens until a replacement is
            ' made.
            If foulOut = True Then
                StopAllLoopSounds()
                StopAllSounds()
                ContinueOn = False
                ' This text has no apostrophes or backslashes, so it goes into the JavaScript
                ' string without the escaping used for motivation messages.
                Dim toaststr As String = "ATTENTION: A player has fouled out and must be replaced before continuing."
                g_webUI.executeJavaScript("showToastbad('" & toaststr & "')")
                CheckForSubs()
                Return
            End If
            ' IsDeadball is read after the possession, so the branch below reacts to how this
            ' possession ended.
            RunPossession()

            ' At a dead ball, its bookkeeping runs and the page is told to update before deciding
            ' whether to pause.
            If mWorking.IsDeadball = True Then
                DeadballItems()
                g_webUI.executeJavaScript("vbUpdatePlay('Y')")
                ' With PauseAtStops set, every dead ball silences the audio and stops play;
                ' otherwise ClearMediaFlag runs and play continues.
                If PauseAtStops = True Then
                    StopAllLoopSounds()
                    StopAllSounds()
                    ContinueOn = False
                Else
                    ClearMediaFlag()
                    ContinueOn = True
                End If
            ElseIf mWorking.IsDeadball = False Then
                ContinueOn = True
            End If
        Else
            ' The end of the game takes two calls. The first finds sGameOver not yet "Yes", stops
            ' the sounds and sets it. A later call, with sGameOver already "Yes", asks the page to
            ' show the post-game view with 'P'. ContinueOn is False both times.
            ContinueOn = False
            If sGameOver = "Yes" Then
                StopAllLoopSounds()
                StopAllSounds()
                g_webUI.executeJavaScript("vbShowHalfPost('P')")
            Else
                StopAllLoopSounds()
                StopAllSounds()
                sGameOver = "Yes"
            End If
        End If
    End Sub

End Class
