' Applies a motivation attempt to a team during a game, and advances play by one possession. The
' motivation handler reads the team, the approach and the target from a script data object. It
' counts the use against that team's tally for the approach, rolls random numbers against fixed or
' personality-based limits, and scales the eleven ratings of the whole roster or of one player in
' mPlayers. It also adjusts AttitudeC in PlayerList, clamps every AttitudeC to 0–100 and reports
' the outcome as a toast. ContinueGame checks for foul-outs, runs a possession, handles deadballs
' and the two-step end of game, setting ContinueOn on each path.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Nothing useful is returned: all results are side effects on mPlayers, PlayerList and mTeam,
    ''' plus one toast. Approaches 1, 2 and 3 weaken in that order, and each allows more uses before
    ''' it backfires: 5% for up to 2 uses, 3% for up to 5 uses and 2% for up to 10 uses. A StaffID
    ''' of zero or less targets the whole roster; a positive StaffID targets the roster entry whose
    ''' PlayerID matches it.
    ''' </summary>
    Public Function loadMotivatePlayers(webui As WebUI, jsonObj As Object) As Object
        Dim StartIdx As Integer
        ' These are the success and failure limits for a single-player attempt. They are set from
        ' the target's Personality, and only when a roster entry matches StaffID; otherwise they
        ' stay at 0.
        Dim GoodRollMax As Integer
        Dim BadRollMin As Integer

        Dim Team As Integer
        Dim Strategy As Integer
        Dim StaffID As Integer
        Dim AttChng As Integer
        Dim AttChngS As Integer

        ' The three inputs come from the page's data object under the keys "stratdisplayteam",
        ' "motapproach" and "mottarget". Team indexes mTeam and the first dimension of mPlayers.
        Team = HelperLib.getValueFromJSDataObject(jsonObj, "stratdisplayteam", Nothing)
        Strategy = HelperLib.getValueFromJSDataObject(jsonObj, "motapproach", Nothing)
        StaffID = HelperLib.getValueFromJSDataObject(jsonObj, "mottarget", Nothing)

        ' The count is raised before any check, so the first use of an approach is compared as 1.
        ' A limit such as "<= 2" therefore allows exactly two effective uses of that approach
        ' before the over-use branch takes over.
        mTeam(Team).MotivatesUsed(Strategy) = mTeam(Team).MotivatesUsed(Strategy) + 1

        Dim strExp As String
        Dim strClass As String

        ' The team-wide path is chosen for zero or negative targets. The single-player path is
        ' chosen for positive PlayerIDs.
        If StaffID <= 0 Then
            If Strategy = 1 Then
                ' Approach 1 on the whole team: rolls of 25 or under boost everyone, rolls of 70
                ' or over weaken everyone and cost attitude, and rolls in between change nothing.
                If mTeam(Team).MotivatesUsed(Strategy) <= 2 Then
                    AttChng = RandomRange(1, 100)
                    If AttChng <= 25 Then
                        strExp = "The players are fired up!"
                        strClass = "good"
                        With mTeam(Team)
                            For StartIdx = 1 To mTeam(Team).NumPlayers
                                ' Int truncates the scaled value, so a 5% gain only shows on
                                ' ratings of 20 or more. For example, 63 * 1.05 = 66.15 becomes
                                ' 66, but 19 * 1.05 = 19.95 stays 19. A successful team-wide
                                ' attempt changes no attitude.
                                mPlayers(Team, StartIdx).Rating_Athletic = Int(mPlayers(Team, StartIdx).Rating_Athletic * 1.05)
                                mPlayers(Team, StartIdx).Rating_Block = Int(mPlayers(Team, StartIdx).Rating_Block * 1.05)
                                mPlayers(Team, StartIdx).Rating_Defender = Int(mPlayers(Team, StartIdx).Rating_Defender * 1.05)
                                mPlayers(Team, StartIdx).Rating_Discipline = Int(mPlayers(Team, StartIdx).Rating_Discipline * 1.05)
                                mPlayers(Team, StartIdx).Rating_DReb = Int(mPlayers(Team, StartIdx).Rating_DReb * 1.05)
                                mPlayers(Team, StartIdx).Rating_Handling = Int(mPlayers(Team, StartIdx).Rating_Handling * 1.05)
                                mPlayers(Team, StartIdx).Rating_IQ = Int(mPlayers(Team, StartIdx).Rating_IQ * 1.05)
                                mPlayers(Team, StartIdx).Rating_OReb = Int(mPlayers(Team, StartIdx).Rating_OReb * 1.05)
                                mPlayers(Team, StartIdx).Rating_Passing = Int(mPlayers(Team, StartIdx).Rating_Passing * 1.05)
                                mPlayers(Team, StartIdx).Rating_Scoring = Int(mPlayers(Team, StartIdx).Rating_Scoring * 1.05)
                                mPlayers(Team, StartIdx).Rating_Steal = Int(mPlayers(Team, StartIdx).Rating_Steal * 1.05)
                            Next
                        End With
                    ElseIf AttChng >= 70 Then
                        strExp = "The players are tuning you out!"
                        strClass = "bad"
                        With mTeam(Team)
                            For StartIdx = 1 To mTeam(Team).NumPlayers
                                ' Truncation makes losses slightly larger than 5%: 63 * 0.95 =
                                ' 59.85 becomes 59. This is the only team-wide failure under
                                ' approach 1 that also takes 1 AttitudeC from each player.
                                mPlayers(Team, StartIdx).Rating_Athletic = Int(mPlayers(Team, StartIdx).Rating_Athletic * 0.95)
                                mPlayers(Team, StartIdx).Rating_Block = Int(mPlayers(Team, StartIdx).Rating_Block * 0.95)
                                mPlayers(Team, StartIdx).Rating_Defender = Int(mPlayers(Team, StartIdx).Rating_Defender * 0.95)
                                mPlayers(Team, StartIdx).Rating_Discipline = Int(mPlayers(Team, StartIdx).Rating_Discipline * 0.95)
                                mPlayers(Team, StartIdx).Rating_DReb = Int(mPlayers(Team, StartIdx).Rating_DReb * 0.95)
                                mPlayers(Team, StartIdx).Rating_Handling = Int(mPlayers(Team, StartIdx).Rating_Handling * 0.95)
                                mPlayers(Team, StartIdx).Rating_IQ = Int(mPlayers(Team, StartIdx).Rating_IQ * 0.95)
                                mPlayers(Team, StartIdx).Rating_OReb = Int(mPlayers(Team, StartIdx).Rating_OReb * 0.95)
                                mPlayers(Team, StartIdx).Rating_Passing = Int(mPlayers(Team, StartIdx).Rating_Passing * 0.95)
                                mPlayers(Team, StartIdx).Rating_Scoring = Int(mPlayers(Team, StartIdx).Rating_Scoring * 0.95)
                                mPlayers(Team, StartIdx).Rating_Steal = Int(mPlayers(Team, StartIdx).Rating_Steal * 0.95)
                                PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC - 1
                            Next
                        End With
                    Else
                        strExp = "The players are not responding."
                        strClass = "meh"
                    End If
                Else
                    ' Over-use of approach 1 on the whole team: every player rolls separately. 20
                    ' or under costs 2 attitude, 21–60 costs 1, and higher rolls cost nothing.
                    ' strExp and strClass are overwritten on each pass, so the toast reflects only
                    ' the last player's roll.
                    With mTeam(Team)
                        For StartIdx = 1 To mTeam(Team).NumPlayers
                            AttChng = RandomRange(1, 100)
                            If AttChng <= 20 Then
                                strExp = "The players are getting sick of being yelled at."
                                strClass = "bad"
                                PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC - 2
                            ElseIf AttChng <= 60 Then
                                strExp = "The players are getting annoyed."
                                strClass = "bad"
                                PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC - 1
                            Else
                                strExp = "The players are not responding."
                                strClass = "meh"
                            End If
                        Next
                    End With
                End If
            ElseIf Strategy = 2 Then
                ' Approach 2 on the whole team: rolls of 25 or under give +3%, and rolls of 90 or
                ' over give −3%. The failure is still labelled "meh" and costs no attitude.
                If mTeam(Team).MotivatesUsed(Strategy) <= 5 Then
                    AttChng = RandomRange(1, 100)
                    If AttChng <= 25 Then
                        strExp = "The players are showing some signs of life!"
                        strClass = "good"
                        With mTeam(Team)
                            For StartIdx = 1 To mTeam(Team).NumPlayers
                                ' The smaller factor means a rating must reach 34 before a 3% gain
                                ' survives truncation: 33 * 1.03 = 33.99 stays 33, while 34 * 1.03
                                ' = 35.02 becomes 35.
                                mPlayers(Team, StartIdx).Rating_Athletic = Int(mPlayers(Team, StartIdx).Rating_Athletic * 1.03)
                                mPlayers(Team, StartIdx).Rating_Block = Int(mPlayers(Team, StartIdx).Rating_Block * 1.03)
                                mPlayers(Team, StartIdx).Rating_Defender = Int(mPlayers(Team, StartIdx).Rating_Defender * 1.03)
                                mPlayers(Team, StartIdx).Rating_Discipline = Int(mPlayers(Team, StartIdx).Rating_Discipline * 1.03)
                                mPlayers(Team, StartIdx).Rating_DReb = Int(mPlayers(Team, StartIdx).Rating_DReb * 1.03)
                                mPlayers(Team, StartIdx).Rating_Handling = Int(mPlayers(Team, StartIdx).Rating_Handling * 1.03)
                                mPlayers(Team, StartIdx).Rating_IQ = Int(mPlayers(Team, StartIdx).Rating_IQ * 1.03)
                                mPlayers(Team, StartIdx).Rating_OReb = Int(mPlayers(Team, StartIdx).Rating_OReb * 1.03)
                                mPlayers(Team, StartIdx).Rating_Passing = Int(mPlayers(Team, StartIdx).Rating_Passing * 1.03)
                                mPlayers(Team, StartIdx).Rating_Scoring = Int(mPlayers(Team, StartIdx).Rating_Scoring * 1.03)
                                mPlayers(Team, StartIdx).Rating_Steal = Int(mPlayers(Team, StartIdx).Rating_Steal * 1.03)
                            Next
                        End With
                    ElseIf AttChng >= 90 Then
                        strExp = "The players do not seem interested."
                        strClass = "meh"
                        With mTeam(Team)
                            For StartIdx = 1 To mTeam(Team).NumPlayers
                                ' 50 * 0.97 = 48.5 truncates to 48, so a rating of 50 drops by 2
                                ' rather than 1.5.
                                mPlayers(Team, StartIdx).Rating_Athletic = Int(mPlayers(Team, StartIdx).Rating_Athletic * 0.97)
                                mPlayers(Team, StartIdx).Rating_Block = Int(mPlayers(Team, StartIdx).Rating_Block * 0.97)
                                mPlayers(Team, StartIdx).Rating_Defender = Int(mPlayers(Team, StartIdx).Rating_Defender * 0.97)
                                mPlayers(Team, StartIdx).Rating_Discipline = Int(mPlayers(Team, StartIdx).Rating_Discipline * 0.97)
                                mPlayers(Team, StartIdx).Rating_DReb = Int(mPlayers(Team, StartIdx).Rating_DReb * 0.97)
                                mPlayers(Team, StartIdx).Rating_Handling = Int(mPlayers(Team, StartIdx).Rating_Handling * 0.97)
                                mPlayers(Team, StartIdx).Rating_IQ = Int(mPlayers(Team, StartIdx).Rating_IQ * 0.97)
                                mPlayers(Team, StartIdx).Rating_OReb = Int(mPlayers(Team, StartIdx).Rating_OReb * 0.97)
                                mPlayers(Team, StartIdx).Rating_Passing = Int(mPlayers(Team, StartIdx).Rating_Passing * 0.97)
                                mPlayers(Team, StartIdx).Rating_Scoring = Int(mPlayers(Team, StartIdx).Rating_Scoring * 0.97)
                                mPlayers(Team, StartIdx).Rating_Steal = Int(mPlayers(Team, StartIdx).Rating_Steal * 0.97)
                            Next
                        End With
                    Else
                        strExp = "The players are not responding."
                        strClass = "meh"
                    End If
                Else
                    ' After five uses, approach 2 no longer rolls: each player on the roster loses
                    ' 1 AttitudeC and the toast is "bad".
                    strExp = "The players are getting annoyed."
                    strClass = "bad"
                    With mTeam(Team)
                        For StartIdx = 1 To mTeam(Team).NumPlayers
                            PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC - 1
                        Next
                    End With
                End If
            ElseIf Strategy = 3 Then
                ' Approach 3 on the whole team has no failing roll. Rolls of 20 or under give +2%,
                ' and everything else is reported as no response. Past ten uses, no branch runs
                ' and no message is set.
                If mTeam(Team).MotivatesUsed(Strategy) <= 10 Then
                    AttChng = RandomRange(1, 100)
                    If AttChng <= 20 Then
                        strExp = "The players appreciate the praise!"
                        strClass = "good"
                        With mTeam(Team)
                            For StartIdx = 1 To mTeam(Team).NumPlayers
                                ' A 2% gain needs a rating of 50 or more to survive truncation: 49
                                ' * 1.02 = 49.98 stays 49, while 50 * 1.02 = 51 becomes 51.
                                mPlayers(Team, StartIdx).Rating_Athletic = Int(mPlayers(Team, StartIdx).Rating_Athletic * 1.02)
                                mPlayers(Team, StartIdx).Rating_Block = Int(mPlayers(Team, StartIdx).Rating_Block * 1.02)
                                mPlayers(Team, StartIdx).Rating_Defender = Int(mPlayers(Team, StartIdx).Rating_Defender * 1.02)
                                mPlayers(Team, StartIdx).Rating_Discipline = Int(mPlayers(Team, StartIdx).Rating_Discipline * 1.02)
                                mPlayers(Team, StartIdx).Rating_DReb = Int(mPlayers(Team, StartIdx).Rating_DReb * 1.02)
                                mPlayers(Team, StartIdx).Rating_Handling = Int(mPlayers(Team, StartIdx).Rating_Handling * 1.02)
                                mPlayers(Team, StartIdx).Rating_IQ = Int(mPlayers(Team, StartIdx).Rating_IQ * 1.02)
                                mPlayers(Team, StartIdx).Rating_OReb = Int(mPlayers(Team, StartIdx).Rating_OReb * 1.02)
                                mPlayers(Team, StartIdx).Rating_Passing = Int(mPlayers(Team, StartIdx).Rating_Passing * 1.02)
                                mPlayers(Team, StartIdx).Rating_Scoring = Int(mPlayers(Team, StartIdx).Rating_Scoring * 1.02)
                                mPlayers(Team, StartIdx).Rating_Steal = Int(mPlayers(Team, StartIdx).Rating_Steal * 1.02)
                            Next
                        End With
                    Else
                        strExp = "The players are not responding."
                        strClass = "meh"
                    End If
                End If
            End If
        Else
            ' The loop does not stop at the first match, so if two entries shared the same
            ' PlayerID, the last one's Personality would set the limits. A higher Personality
            ' widens the success range and narrows the failure range. For example, Personality 65
            ' gives success at 25 or under and failure at 70 or over, while Personality 10 gives
            ' 15 or under and 60 or over.
            For StartIdx = 1 To mTeam(Team).NumPlayers
                If mPlayers(Team, StartIdx).PlayerID = StaffID Then
                    If PlayerList(mPlayers(Team, StartIdx).PlayerID).Personality >= 80 Then
                        GoodRollMax = 30
                        BadRollMin = 80
                    ElseIf PlayerList(mPlayers(Team, StartIdx).PlayerID).Personality >= 60 Then
                        GoodRollMax = 25
                        BadRollMin = 70
                    ElseIf PlayerList(mPlayers(Team, StartIdx).PlayerID).Personality >= 40 Then
                        GoodRollMax = 20
                        BadRollMin = 70
                    ElseIf PlayerList(mPlayers(Team, StartIdx).PlayerID).Personality >= 20 Then
                        GoodRollMax = 20
                        BadRollMin = 65
                    Else
                        GoodRollMax = 15
                        BadRollMin = 60
                    End If
                End If
            Next

            ' The single-player branches roll once and then search the roster again for the
            ' target. Only that entry's ratings and attitude change, and the player's FirstName is
            ' placed into the toast text.
            If Strategy = 1 Then
                If mTeam(Team).MotivatesUsed(Strategy) <= 2 Then
                    AttChng = RandomRange(1, 100)
                    If AttChng <= GoodRollMax Then
                        For StartIdx = 1 To mTeam(Team).NumPlayers
                            If mPlayers(Team, StartIdx).PlayerID = StaffID Then
                                strExp = mPlayers(Team, StartIdx).FirstName & " is really fired up!"
                                strClass = "good"
                                ' A successful single-player use of approach 1 raises only the
                                ' target's ratings by the same 5% as the team-wide version, and
                                ' leaves attitude alone.
                                mPlayers(Team, StartIdx).Rating_Athletic = Int(mPlayers(Team, StartIdx).Rating_Athletic * 1.05)
                                mPlayers(Team, StartIdx).Rating_Block = Int(mPlayers(Team, StartIdx).Rating_Block * 1.05)
                                mPlayers(Team, StartIdx).Rating_Defender = Int(mPlayers(Team, StartIdx).Rating_Defender * 1.05)
                                mPlayers(Team, StartIdx).Rating_Discipline = Int(mPlayers(Team, StartIdx).Rating_Discipline * 1.05)
                                mPlayers(Team, StartIdx).Rating_DReb = Int(mPlayers(Team, StartIdx).Rating_DReb * 1.05)
                                mPlayers(Team, StartIdx).Rating_Handling = Int(mPlayers(Team, StartIdx).Rating_Handling * 1.05)
                                mPlayers(Team, StartIdx).Rating_IQ = Int(mPlayers(Team, StartIdx).Rating_IQ * 1.05)
                                mPlayers(Team, StartIdx).Rating_OReb = Int(mPlayers(Team, StartIdx).Rating_OReb * 1.05)
                                mPlayers(Team, StartIdx).Rating_Passing = Int(mPlayers(Team, StartIdx).Rating_Passing * 1.05)
                                mPlayers(Team, StartIdx).Rating_Scoring = Int(mPlayers(Team, StartIdx).Rating_Scoring * 1.05)
                                mPlayers(Team, StartIdx).Rating_Steal = Int(mPlayers(Team, StartIdx).Rating_Steal * 1.05)
                            End If
                        Next
                    ElseIf AttChng >= BadRollMin Then
                        For StartIdx = 1 To mTeam(Team).NumPlayers
                            If mPlayers(Team, StartIdx).PlayerID = StaffID Then
                                strExp = mPlayers(Team, StartIdx).FirstName & " has tuned you out!"
                                strClass = "bad"
                                ' Failure here costs the target 2 AttitudeC on top of the 5% loss,
                                ' twice the per-player attitude loss of the team-wide failure.
                                mPlayers(Team, StartIdx).Rating_Athletic = Int(mPlayers(Team, StartIdx).Rating_Athletic * 0.95)
                                mPlayers(Team, StartIdx).Rating_Block = Int(mPlayers(Team, StartIdx).Rating_Block * 0.95)
                                mPlayers(Team, StartIdx).Rating_Defender = Int(mPlayers(Team, StartIdx).Rating_Defender * 0.95)
                                mPlayers(Team, StartIdx).Rating_Discipline = Int(mPlayers(Team, StartIdx).Rating_Discipline * 0.95)
                                mPlayers(Team, StartIdx).Rating_DReb = Int(mPlayers(Team, StartIdx).Rating_DReb * 0.95)
                                mPlayers(Team, StartIdx).Rating_Handling = Int(mPlayers(Team, StartIdx).Rating_Handling * 0.95)
                                mPlayers(Team, StartIdx).Rating_IQ = Int(mPlayers(Team, StartIdx).Rating_IQ * 0.95)
                                mPlayers(Team, StartIdx).Rating_OReb = Int(mPlayers(Team, StartIdx).Rating_OReb * 0.95)
                                mPlayers(Team, StartIdx).Rating_Passing = Int(mPlayers(Team, StartIdx).Rating_Passing * 0.95)
                                mPlayers(Team, StartIdx).Rating_Scoring = Int(mPlayers(Team, StartIdx).Rating_Scoring * 0.95)
                                mPlayers(Team, StartIdx).Rating_Steal = Int(mPlayers(Team, StartIdx).Rating_Steal * 0.95)
                                PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC - 2
                            End If
                        Next
                    Else
                        strExp = "He is not showing any response."
                        strClass = "meh"
                    End If
                Else
                    ' Over-use of approach 1 on one player: rolls of 20 or under cost 3 attitude,
                    ' 21–60 cost 2, and higher rolls cost nothing. This is harsher than the
                    ' team-wide over-use, which costs 2 and 1.
                    With mTeam(Team)
                        For StartIdx = 1 To mTeam(Team).NumPlayers
                            If mPlayers(Team, StartIdx).PlayerID = StaffID Then
                                AttChng = RandomRange(1, 100)
                                If AttChng <= 20 Then
                                    PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC - 3
                                    strExp = mPlayers(Team, StartIdx).FirstName & " is very upset with you!"
                                    strClass = "bad"
                                ElseIf AttChng <= 60 Then
                                    PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC - 2
                                    strExp = mPlayers(Team, StartIdx).FirstName & " looks very annoyed with you!"
                                    strClass = "bad"
                                Else
                                    strExp = "He is not showing any response."
                                    strClass = "meh"
                                End If
                            End If
                        Next
                    End With
                End If
            ElseIf Strategy = 2 Then
                ' Approach 2 on one player succeeds on the same personality limit as approach 1,
                ' but fails only at BadRollMin + 20. Personality 80 or more gives 100 and over;
                ' Personality under 20 gives 80 and over. Failure brings −3% and 1 attitude lost.
                If mTeam(Team).MotivatesUsed(Strategy) <= 5 Then
                    AttChng = RandomRange(1, 100)
                    If AttChng <= GoodRollMax Then
                        For StartIdx = 1 To mTeam(Team).NumPlayers
                            If mPlayers(Team, StartIdx).PlayerID = StaffID Then
                                strExp = mPlayers(Team, StartIdx).FirstName & " nods along in agreement!"
                                strClass = "good"
                                ' The target's ratings rise by 3%. As in the team-wide version,
                                ' ratings under 34 are left unchanged by truncation.
                                mPlayers(Team, StartIdx).Rating_Athletic = Int(mPlayers(Team, StartIdx).Rating_Athletic * 1.03)
                                mPlayers(Team, StartIdx).Rating_Block = Int(mPlayers(Team, StartIdx).Rating_Block * 1.03)
                                mPlayers(Team, StartIdx).Rating_Defender = Int(mPlayers(Team, StartIdx).Rating_Defender * 1.03)
                                mPlayers(Team, StartIdx).Rating_Discipline = Int(mPlayers(Team, StartIdx).Rating_Discipline * 1.03)
                                mPlayers(Team, StartIdx).Rating_DReb = Int(mPlayers(Team, StartIdx).Rating_DReb * 1.03)
                                mPlayers(Team, StartIdx).Rating_Handling = Int(mPlayers(Team, StartIdx).Rating_Handling * 1.03)
                                mPlayers(Team, StartIdx).Rating_IQ = Int(mPlayers(Team, StartIdx).Rating_IQ * 1.03)
                                mPlayers(Team, StartIdx).Rating_OReb = Int(mPlayers(Team, StartIdx).Rating_OReb * 1.03)
                                mPlayers(Team, StartIdx).Rating_Passing = Int(mPlayers(Team, StartIdx).Rating_Passing * 1.03)
                                mPlayers(Team, StartIdx).Rating_Scoring = Int(mPlayers(Team, StartIdx).Rating_Scoring * 1.03)
                                mPlayers(Team, StartIdx).Rating_Steal = Int(mPlayers(Team, StartIdx).Rating_Steal * 1.03)
                            End If
                        Next
                    ElseIf AttChng >= BadRollMin + 20 Then
                        For StartIdx = 1 To mTeam(Team).NumPlayers
                            If mPlayers(Team, StartIdx).PlayerID = StaffID Then
                                strExp = mPlayers(Team, StartIdx).FirstName & " seems less motivated."
                                strClass = "bad"
                                ' This is the only approach 2 failure that is labelled "bad" and
                                ' costs attitude. The team-wide failure is "meh" and costs none.
                                mPlayers(Team, StartIdx).Rating_Athletic = Int(mPlayers(Team, StartIdx).Rating_Athletic * 0.97)
                                mPlayers(Team, StartIdx).Rating_Block = Int(mPlayers(Team, StartIdx).Rating_Block * 0.97)
                                mPlayers(Team, StartIdx).Rating_Defender = Int(mPlayers(Team, StartIdx).Rating_Defender * 0.97)
                                mPlayers(Team, StartIdx).Rating_Discipline = Int(mPlayers(Team, StartIdx).Rating_Discipline * 0.97)
                                mPlayers(Team, StartIdx).Rating_DReb = Int(mPlayers(Team, StartIdx).Rating_DReb * 0.97)
                                mPlayers(Team, StartIdx).Rating_Handling = Int(mPlayers(Team, StartIdx).Rating_Handling * 0.97)
                                mPlayers(Team, StartIdx).Rating_IQ = Int(mPlayers(Team, StartIdx).Rating_IQ * 0.97)
                                mPlayers(Team, StartIdx).Rating_OReb = Int(mPlayers(Team, StartIdx).Rating_OReb * 0.97)
                                mPlayers(Team, StartIdx).Rating_Passing = Int(mPlayers(Team, StartIdx).Rating_Passing * 0.97)
                                mPlayers(Team, StartIdx).Rating_Scoring = Int(mPlayers(Team, StartIdx).Rating_Scoring * 0.97)
                                mPlayers(Team, StartIdx).Rating_Steal = Int(mPlayers(Team, StartIdx).Rating_Steal * 0.97)
                                PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC - 1
                            End If
                        Next
                    Else
                        strExp = "He is not showing any response."
                        strClass = "meh"
                    End If
                Else
                    ' After five uses on one player, the target loses 1 AttitudeC without a roll.
                    For StartIdx = 1 To mTeam(Team).NumPlayers
                        If mPlayers(Team, StartIdx).PlayerID = StaffID Then
                            strExp = mPlayers(Team, StartIdx).FirstName & " seems kind of annoyed with you."
                            strClass = "bad"
                            PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC - 1
                        End If
                    Next
                End If
            ElseIf Strategy = 3 Then
                If mTeam(Team).MotivatesUsed(Strategy) <= 10 Then
                    AttChng = RandomRange(1, 100)
                    ' Success here needs a roll five lower than the other approaches:
                    ' GoodRollMax 30 gives 25 or under. This approach has no failing roll.
                    If AttChng <= GoodRollMax - 5 Then
                        For StartIdx = 1 To mTeam(Team).NumPlayers
                            If mPlayers(Team, StartIdx).PlayerID = StaffID Then
                                strExp = mPlayers(Team, StartIdx).FirstName & " seems a little more motivated!"
                                strClass = "good"
                                ' A successful approach 3 raises the target's ratings by 2%. It
                                ' then rolls a second time, and 20 or under adds 1 AttitudeC, the
                                ' only path in this handler that raises attitude.
                                mPlayers(Team, StartIdx).Rating_Athletic = Int(mPlayers(Team, StartIdx).Rating_Athletic * 1.02)
                                mPlayers(Team, StartIdx).Rating_Block = Int(mPlayers(Team, StartIdx).Rating_Block * 1.02)
                                mPlayers(Team, StartIdx).Rating_Defender = Int(mPlayers(Team, StartIdx).Rating_Defender * 1.02)
                                mPlayers(Team, StartIdx).Rating_Discipline = Int(mPlayers(Team, StartIdx).Rating_Discipline * 1.02)
                                mPlayers(Team, StartIdx).Rating_DReb = Int(mPlayers(Team, StartIdx).Rating_DReb * 1.02)
                                mPlayers(Team, StartIdx).Rating_Handling = Int(mPlayers(Team, StartIdx).Rating_Handling * 1.02)
                                mPlayers(Team, StartIdx).Rating_IQ = Int(mPlayers(Team, StartIdx).Rating_IQ * 1.02)
                                mPlayers(Team, StartIdx).Rating_OReb = Int(mPlayers(Team, StartIdx).Rating_OReb * 1.02)
                                mPlayers(Team, StartIdx).Rating_Passing = Int(mPlayers(Team, StartIdx).Rating_Passing * 1.02)
                                mPlayers(Team, StartIdx).Rating_Scoring = Int(mPlayers(Team, StartIdx).Rating_Scoring * 1.02)
                                mPlayers(Team, StartIdx).Rating_Steal = Int(mPlayers(Team, StartIdx).Rating_Steal * 1.02)
                                ' AttChng is reused for the second roll. Nothing after this point
                                ' reads the first roll, so overwriting it is harmless.
                                AttChng = RandomRange(1, 100)
                                If AttChng <= 20 Then
                                    PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC + 1
                                End If
                            End If
                        Next
                    Else
                        strExp = "He is not showing any response."
                        strClass = "meh"
                    End If
                End If
            End If
        End If

        ' The clamp runs over the whole roster every call, whatever branch ran, so every AttitudeC
        ' ends within 0–100. For example, an attitude of 1 that loses 3 becomes −2 and is reset to
        ' 0.
        For StartIdx = 1 To mTeam(Team).NumPlayers
            If PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC < 0 Then
                PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = 0
            ElseIf PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC > 100 Then
                PlayerList(mPlayers(Team, StartIdx).PlayerID).AttitudeC = 100
            End If
        Next

        ' The message is placed inside a single-quoted script string, and names can contain
        ' apostrophes. Backslashes are doubled first, then quotes are escaped. If the order were
        ' reversed, a quote escaped as \' would become \\', which ends the string early.
        Dim strJs As String = Replace(Replace(strExp, "\", "\\"), "'", "\'")

        ' strClass picks one of three page toast functions. Any value other than "good" or "bad"
        ' falls through to the meh toast.
        If strClass = "good" Then
            g_webUI.executeJavaScript("showToastgood('" & strJs & "')")
        ElseIf strClass = "bad" Then
            g_webUI.executeJavaScript("showToastbad('" & strJs & "')")
        Else
            g_webUI.executeJavaScript("showToastmeh('" & strJs & "')")
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Advances the game by at most one possession. ContinueOn is set False whenever play must
    ''' pause: a foul-out, a deadball with PauseAtStops on, or the end of the game. It is set True
    ''' otherwise.
    ''' </summary>
    Public Sub ContinueGame()
        Dim StartIdx As Integer
        Dim bFoulOut As Boolean

        bFoulOut = False
        ' Once mWorking reports end of game, no possession is run; only the end-of-game steps at
        ' the bottom apply.
        If Not mWorking.IsEndOfGame Then
            ' Slots 1 through 5 of both sides (0 and 1) of mInGameStats are checked. A count of
            ' exactly 5 fouls flags a foul-out; any other count is not flagged.
            StartIdx = 1
            Do
                If mInGameStats(0, StartIdx).Fouls = 5 Then bFoulOut = True
                If mInGameStats(1, StartIdx).Fouls = 5 Then bFoulOut = True

                StartIdx = StartIdx + 1
            Loop Until StartIdx > 5

            ' The check runs before RunPossession, so no play happens while a fouled-out player is
            ' still in a checked slot. The routine stops, warns the user and hands off to
            ' CheckForSubs.
            If bFoulOut Then
                Call StopAllLoopSounds()
                ContinueOn = False
                ' The text has no quotes or backslashes, so it is inserted without the escaping
                ' used for motivation messages. Text added here with an apostrophe would need that
                ' escaping.
                Dim toastMsg = "ATTENTION: A player has fouled out and must be replaced before continuing."
                g_webUI.executeJavaScript("showToastbad('" & toastMsg & "')")
                Call CheckForSubs()
                Exit Sub
            End If

            ' The deadball test below reads mWorking.IsDeadball, so RunPossession must run first.
            Call RunPossession()

            ' On a deadball, DeadballItems runs and the page is told to update the play. If
            ' PauseAtStops is set, play halts here; otherwise the media flag is cleared and play
            ' continues.
            If mWorking.IsDeadball = True Then
                Call DeadballItems()
                g_webUI.executeJavaScript("vbUpdatePlay('Y')")
                If PauseAtStops Then
                    Call StopAllLoopSounds()
                    ContinueOn = False
                    Exit Sub
                Else
                    Call ClearMediaFlag()
                    ContinueOn = True
                End If
            ElseIf mWorking.IsDeadball = False Then
                ContinueOn = True
            End If
        Else
            ' Ending the game takes two calls. The first call after IsEndOfGame sets sGameOver to
            ' "Yes" and only stops sounds. A later call finds "Yes" and asks the page to show the
            ' post-game view with vbShowHalfPost('P').
            ContinueOn = False
            If sGameOver = "Yes" Then
                Call StopAllLoopSounds()
                g_webUI.executeJavaScript("vbShowHalfPost('P')")
            Else
                Call StopAllLoopSounds()
                sGameOver = "Yes"
            End If
        End If
    End Sub
End Class
