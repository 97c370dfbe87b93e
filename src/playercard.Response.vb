' Runs the coach's one-on-one talk with a player as a step-by-step state machine. Each call to
' loadPCResponse handles one response number, and the class fields sType (current step) and
' iSubjectList (topic) decide how it is read. iChoice(1) to iChoice(3) carry the coach's picks
' from one call to the next. Every step writes the player's reply to #pccallerresponse and the
' next buttons to #pcresponsearea. Finished talks on playing style, attitude or grades roll
' against the player's ratings and may shift preferences or AttitudeC. They may also record a
' clsSuggestion or call CreateMPSuggestion, and can mark the player out and take him off the
' lineups.
Imports System.Data.SQLite
Imports System.Math
Imports Steamworks
Imports ElectricUI

Partial Public Class playercard
    Implements IPageModal

    ''' <summary>
    ''' Handles one response; iResponse is one-based. Calls must come in step order, because each
    ''' call reads the sType, iSubjectList and iChoice values the previous call left behind. Nothing
    ''' is returned: output goes to the page through g_webUI.html, and effects land in PlayerList,
    ''' SuggestionList and TeamList.
    ''' </summary>
    Public Sub loadPCResponse(iResponse As Integer)
        ' bOK is local, so it starts False on every call. The branches set it from a rating roll
        ' and clear it again when a matching suggestion is still running, so in the end it means
        ' "record a new suggestion now". i and j are reused as loop counters after holding other
        ' values.
        Dim i As Integer, j As Integer, k As Integer, bOK As Boolean
        ' s is only created on the single-player paths, where it is filled and added to
        ' SuggestionList within the same call.
        Dim s As clsSuggestion
        Dim buttonHTML As String

        ' hf is the team of the coach at index UserLoaded. Every new suggestion is stamped with
        ' it, and the sub matrix and depth chart edits for suspensions act on TeamList.Item(hf).
        Dim hf As Integer = CoachList.Item(UserLoaded).TeamID

        ' Response numbers start at 1 but the first step matches from 0, so response 1 gives
        ' iRItem 0. Later steps add the 1 back when they store a pick in iChoice.
        Dim iRItem As Integer = iResponse - 1
        ' Only the topic menu step is matched by name here. Every later step falls to Case Else,
        ' where iSubjectList picks the topic and sType the step within it.
        Select Case sType
            Case Is = "playerinstruct1"

                ' The step moves on before the topic is known. An iRItem outside 0 to 2 therefore
                ' leaves sType at player_ok with iSubjectList still holding the previous topic.
                sType = "player_ok"
                Select Case iRItem
                    Case Is = 0
                        ' Topic 1 is playing style. The four "do more" buttons are ordered threes,
                        ' midrange, post, drive, and that order 1 to 4 is the index used for the
                        ' "do less" picks and for the preference fields in later steps.
                        iSubjectList = 1
                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>OK so what do you want me to work on?</div>", False)

                        buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "You should shoot more threes"
                        buttonHTML += "</button><br /><br /><br />"
                        buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "You should shoot more midrange jumpers"
                        buttonHTML += "</button><br /><br /><br />"
                        buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "You should try and post up more"
                        buttonHTML += "</button><br /><br /><br />"
                        buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response4pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "You should look to drive more"
                        buttonHTML += "</button><br /><br /><br />"
                        ' If(buttonHTML, "") would only substitute an empty string if buttonHTML
                        ' were Nothing; here it is always built just above.
                        g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)

                    Case Is = 1
                        ' Topic 2 is attitude. The praise option is listed first but carries id
                        ' btn-response5pc, while the four discipline options take ids 1 to 4. The
                        ' attitude step treats pick 5 as praise, and picks 3 and 4 as the one- and
                        ' two-week suspensions.
                        iSubjectList = 2
                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>OK what about my attitude?</div>", False)

                        buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response5pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "Just reaching out to say you are doing great and keep it up"
                        buttonHTML += "</button><br /><br /><br />"
                        buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "I've heard you're having difficulties with some of the guys"
                        buttonHTML += "</button><br /><br /><br />"
                        buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "Your attitude has been lousy and you need to shape up"
                        buttonHTML += "</button><br /><br /><br />"
                        buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "I'm suspending you for a week due to your poor attitude"
                        buttonHTML += "</button><br /><br /><br />"
                        buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response4pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "I'm giving you a two week suspension to think about your attitude"
                        buttonHTML += "</button><br /><br /><br />"
                        g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)


                    Case Is = 2
                        ' Topic 3 is grades, with three picks: study more (1), get a tutor (2) and
                        ' time away from the team (3). Only pick 3 takes the player off the
                        ' lineups later.
                        iSubjectList = 3

                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>What do you want me to do about my grades?</div>", False)

                        buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "I would like it if you spent a little more time studying"
                        buttonHTML += "</button><br /><br /><br />"
                        buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "You better get yourself a tutor and get those grades up"
                        buttonHTML += "</button><br /><br /><br />"
                        buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
                        buttonHTML += "<i class='quote left icon'></i>"
                        buttonHTML += "I think some time away from the team will be good for your grades"
                        buttonHTML += "</button><br /><br /><br />"
                        g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)

                End Select
            Case Else
                ' iSubjectList is fixed when the topic is chosen and stays the same through every
                ' step of that topic's conversation.
                Select Case iSubjectList

                    Case Is = 1 'playing style

                        If sType = "player_ok" Then 'Coach instructs to change playing style.. work on or change

                            ' Saves the "do more" pick in iChoice(1) as 1 to 4, then asks which
                            ' part of the game to cut back.
                            sType = "instruct_a2"
                            iChoice(1) = iRItem + 1
                            g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>OK and what part of my game should I do less of to account for this?</div>", False)

                            buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                            buttonHTML += "<i class='quote left icon'></i>"
                            buttonHTML += "You should shoot fewer threes"
                            buttonHTML += "</button><br /><br /><br />"
                            buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                            buttonHTML += "<i class='quote left icon'></i>"
                            buttonHTML += "You should shoot fewer midrange jumpers"
                            buttonHTML += "</button><br /><br /><br />"
                            buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
                            buttonHTML += "<i class='quote left icon'></i>"
                            buttonHTML += "You should try and post up less"
                            buttonHTML += "</button><br /><br /><br />"
                            buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response4pc'>"
                            buttonHTML += "<i class='quote left icon'></i>"
                            buttonHTML += "You should look to drive less"
                            buttonHTML += "</button><br /><br /><br />"
                            g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)

                        Else

                            If sType = "instruct_a2" Then 'for how long

                                sType = "instruct_a3"
                                ' Saves the "do less" pick as 1 to 4. The options are not filtered
                                ' against the first pick, so the same area can be chosen for both
                                ' more and less.
                                iChoice(2) = iRItem + 1
                                g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>OK and how long should I try this out for?</div>", False)

                                buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                                buttonHTML += "<i class='quote left icon'></i>"
                                buttonHTML += "1 week"
                                buttonHTML += "</button><br /><br /><br />"
                                buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                                buttonHTML += "<i class='quote left icon'></i>"
                                buttonHTML += "2 weeks"
                                buttonHTML += "</button><br /><br /><br />"
                                buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
                                buttonHTML += "<i class='quote left icon'></i>"
                                buttonHTML += "3 weeks"
                                buttonHTML += "</button><br /><br /><br />"
                                buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response4pc'>"
                                buttonHTML += "<i class='quote left icon'></i>"
                                buttonHTML += "1 month"
                                buttonHTML += "</button><br /><br /><br />"
                                g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)

                            Else

                                If sType = "instruct_a3" Then

                                    ' Saves the duration index 1 to 4. It becomes days later as
                                    ' iChoice(3) * 7, so "1 month" is 28 days rather than a
                                    ' calendar month.
                                    iChoice(3) = iRItem + 1

                                    ' Acceptance is a percentile check against WorkEthic: the
                                    ' player agrees when the roll is at or below it. With
                                    ' WorkEthic 70, any roll from 1 to 70 is an acceptance.
                                    j = RandomRange(1, 100)
                                    If j <= PlayerList.Item(iCallerList).WorkEthic Then
                                        bOK = True
                                    Else
                                        bOK = False
                                    End If

                                    If bOK = False Then
                                        'suggestion rejected  - what to do now
                                        sType = "player_rejected"
                                        ' Both replies offered next lead to the player_rejected
                                        ' step, which reads only a new roll and not which of the
                                        ' two was pressed. iChoice(1) to iChoice(3) stay set, so
                                        ' that step can still record this instruction.
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Coach, I don't like the sound of that. I don't think it is going to help my game.</div>", False)
                                        buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                                        buttonHTML += "<i class='quote left icon'></i>"
                                        buttonHTML += "Alright, just thought it would help."
                                        buttonHTML += "</button><br /><br /><br />"
                                        buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                                        buttonHTML += "<i class='quote left icon'></i>"
                                        buttonHTML += "OK I'm not asking you, this is what you're going to do. Got it?"
                                        buttonHTML += "</button><br /><br /><br />"
                                        g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)

                                        ' Leaves with sType at player_rejected, so the next call
                                        ' runs the coach-overrule step instead of the acceptance
                                        ' code below.
                                        Exit Sub
                                    End If


                                    'suggestion accepted
                                    g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>OK Coach, I will do my best! Is there anything else you want?</div>", False)

                                    ' Scans every recorded suggestion for one on the same player
                                    ' that is still running (Length above TimeExpired) and whose
                                    ' tens digit equals this "do more" pick. For example, an
                                    ' active ID 24 (more midrange, less driving) blocks any new
                                    ' pick of 2. Attitude IDs 61 to 65 and grades IDs 51 to 53
                                    ' have tens digits 6 and 5, so they never block a style
                                    ' change.
                                    For i = 1 To SuggestionList.Count
                                        With SuggestionList.Item(i)
                                            If .Player = iCallerList And .Length > .TimeExpired And Int(.SuggestionID / 10) = iChoice(1) Then
                                                bOK = False
                                            End If
                                        End With
                                    Next i

                                    ' bOK is still True here only if the work-ethic roll passed
                                    ' and no matching suggestion is running. When blocked, the
                                    ' player still gives the accepting reply shown above, but
                                    ' nothing is recorded and no preference changes.
                                    If bOK Then

                                        'set up a match suggestion that runs this week
                                        If League.IsMPLeague And League.GameType = SchoolType.iAssoc Then
                                            'multiplayer game
                                            If CoachList.Item(UserLoaded).TeamID > 0 Then
                                                ' The multiplayer association path passes
                                                ' CreateMPSuggestion the same length in days,
                                                ' player, ID and team, plus both picks separately,
                                                ' and changes no preferences in this method. A coach
                                                ' whose TeamID is 0 or below records nothing.
                                                CreateMPSuggestion(iChoice(3) * 7, iCallerList, 3, 3, iChoice(1) * 10 + iChoice(2), hf, 0, iChoice(2), iChoice(1))
                                            End If
                                        Else
                                            s = New clsSuggestion
                                            With s
                                                ' Length is counted in days against TimeExpired,
                                                ' which starts at 0. The suggestion counts as
                                                ' running while Length stays above TimeExpired,
                                                ' which is what the scan above tests; a 3-week pick
                                                ' gives Length 21.
                                                .Length = iChoice(3) * 7
                                                .Player = iCallerList
                                                .SuggestedBy = 3
                                                .SuggestedTo = 3
                                                ' The ID packs both picks, tens for "more" and units
                                                ' for "less": more threes (1) and less driving (4)
                                                ' gives 1 * 10 + 4 = 14.
                                                .SuggestionID = iChoice(1) * 10 + iChoice(2)
                                                .TeamID = hf
                                                .TimeExpired = 0

                                                With PlayerList.Item(iCallerList)
                                                    ' Change the relevant preference up by 5, down by 5 (provided there is room etc)
                                                    i = 5
                                                    ' The step starts at 5 but is cut to the current
                                                    ' value of the preference being lowered when that
                                                    ' value is below 5, so the lowered preference can
                                                    ' reach 0 and no lower. For example, PrefJumper 3
                                                    ' with "less midrange" gives a step of 3: PrefJumper
                                                    ' goes to 0 and the raised preference goes up by 3.
                                                    If iChoice(2) = 1 Then
                                                        If .PrefPerim < 5 Then i = .PrefPerim
                                                    ElseIf iChoice(2) = 2 Then
                                                        If .PrefJumper < 5 Then i = .PrefJumper
                                                    ElseIf iChoice(2) = 3 Then
                                                        If .PrefPost < 5 Then i = .PrefPost
                                                    ElseIf iChoice(2) = 4 Then
                                                        If .PrefDrive < 5 Then i = .PrefDrive
                                                    End If


                                                    ' OldRating keeps the raised preference's value
                                                    ' before it moves, and OldRating2 below keeps the
                                                    ' lowered one, so the suggestion carries both
                                                    ' starting values along with its ID.
                                                    If iChoice(1) = 1 Then
                                                        s.OldRating = .PrefPerim
                                                        .PrefPerim += i
                                                    ElseIf iChoice(1) = 2 Then
                                                        s.OldRating = .PrefJumper
                                                        .PrefJumper += i
                                                    ElseIf iChoice(1) = 3 Then
                                                        s.OldRating = .PrefPost
                                                        .PrefPost += i
                                                    ElseIf iChoice(1) = 4 Then
                                                        s.OldRating = .PrefDrive
                                                        .PrefDrive += i
                                                    End If

                                                    ' This runs after the raise. When both picks name
                                                    ' the same preference, the two changes cancel and
                                                    ' OldRating2 holds the value after the raise, not
                                                    ' the starting one.
                                                    If iChoice(2) = 1 Then
                                                        s.OldRating2 = .PrefPerim
                                                        .PrefPerim -= i
                                                    ElseIf iChoice(2) = 2 Then
                                                        s.OldRating2 = .PrefJumper
                                                        .PrefJumper -= i
                                                    ElseIf iChoice(2) = 3 Then
                                                        s.OldRating2 = .PrefPost
                                                        .PrefPost -= i
                                                    ElseIf iChoice(2) = 4 Then
                                                        s.OldRating2 = .PrefDrive
                                                        .PrefDrive -= i
                                                    End If
                                                End With

                                            End With

                                            ' Only the single-player path adds to SuggestionList
                                            ' here. The running-suggestion scan reads this list,
                                            ' so a second same-area request for this player is
                                            ' refused until this one runs out.
                                            SuggestionList.Add(s)
                                        End If
                                    End If

                                    ' Back to the topic menu. iSubjectList keeps its value and is
                                    ' overwritten when the next topic is picked.
                                    sType = "playerinstruct1"

                                    ' The menu has three buttons, matching iRItem 0, 1 and 2 in
                                    ' the first step.
                                    buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                                    buttonHTML += "<i class='quote left icon'></i>"
                                    buttonHTML += "Your playing style"
                                    buttonHTML += "</button><br /><br /><br />"
                                    buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                                    buttonHTML += "<i class='quote left icon'></i>"
                                    buttonHTML += "Your attitude"
                                    buttonHTML += "</button><br /><br /><br />"
                                    buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
                                    buttonHTML += "<i class='quote left icon'></i>"
                                    buttonHTML += "Your grades"
                                    buttonHTML += "</button>"
                                    g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)

                                    Exit Sub


                                End If

                                ' Reached on the call after a rejection, whichever of the two
                                ' replies was chosen. The overrule succeeds on a fresh roll at or
                                ' below Personality, a different rating from the WorkEthic that
                                ' caused the refusal.
                                If sType = "player_rejected" Then

                                    j = RandomRange(1, 100)
                                    If j <= PlayerList.Item(iCallerList).Personality Then
                                        bOK = True
                                    Else
                                        bOK = False
                                    End If


                                    If bOK = False Then
                                        'in which case coach cant force this
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Forget it Coach. I'm not doing it!</div>", False)
                                        ' A failed overrule costs 1 to 5 points of AttitudeC,
                                        ' floored at 1, so after this line the rating is never 0
                                        ' or negative.
                                        PlayerList.Item(iCallerList).AttitudeC -= RandomRange(1, 5)
                                        If PlayerList.Item(iCallerList).AttitudeC <= 0 Then PlayerList.Item(iCallerList).AttitudeC = 1
                                        ' The response area is cleared and sType emptied, but the
                                        ' lines after this If set sType back to playerinstruct1
                                        ' and redraw the topic menu, so the talk continues in both
                                        ' outcomes.
                                        g_webUI.html("#pcresponsearea", "", False)

                                        sType = ""
                                    Else

                                        'head coach overrules player
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Fine, Coach. I will do it your way. Is there anything else?</div>", False)
                                        'check for an existing suggestion
                                        For i = 1 To SuggestionList.Count
                                            ' Same running-suggestion scan as the accepted path.
                                            ' bOK is True on entry from the Personality roll, and
                                            ' any active suggestion for this player with the same
                                            ' "do more" tens digit turns it off.
                                            With SuggestionList.Item(i)
                                                If .Player = iCallerList And .Length > .TimeExpired And Int(.SuggestionID / 10) = iChoice(1) Then
                                                    bOK = False
                                                End If
                                            End With
                                        Next i

                                        If bOK Then

                                            'set up a match suggestion that runs this week
                                            If League.IsMPLeague And League.GameType = SchoolType.iAssoc Then
                                                'multiplayer game
                                                If CoachList.Item(UserLoaded).TeamID > 0 Then
                                                    ' From here the overrule records exactly what an
                                                    ' accepted instruction records: the same Length, ID
                                                    ' and preference steps, built from the stored
                                                    ' iChoice values.
                                                    CreateMPSuggestion(iChoice(3) * 7, iCallerList, 3, 3, iChoice(1) * 10 + iChoice(2), hf, 0, iChoice(2), iChoice(1))
                                                End If
                                            Else
                                                s = New clsSuggestion
                                                With s
                                                    .Length = iChoice(3) * 7
                                                    .Player = iCallerList
                                                    .SuggestedBy = 3
                                                    .SuggestedTo = 3
                                                    .SuggestionID = iChoice(1) * 10 + iChoice(2)
                                                    .TeamID = hf
                                                    .TimeExpired = 0

                                                    With PlayerList.Item(iCallerList)
                                                        ' Change the relevant preference up by 5, down by 5
                                                        i = 5
                                                        ' As in the accepted path, the step is cut to the
                                                        ' lowered preference's value when that is below 5,
                                                        ' so the lowered preference stops at 0.
                                                        If iChoice(2) = 1 Then
                                                            If .PrefPerim < 5 Then i = .PrefPerim
                                                        ElseIf iChoice(2) = 2 Then
                                                            If .PrefJumper < 5 Then i = .PrefJumper
                                                        ElseIf iChoice(2) = 3 Then
                                                            If .PrefPost < 5 Then i = .PrefPost
                                                        ElseIf iChoice(2) = 4 Then
                                                            If .PrefDrive < 5 Then i = .PrefDrive
                                                        End If

                                                        If iChoice(1) = 1 Then
                                                            s.OldRating = .PrefPerim
                                                            .PrefPerim += i
                                                        ElseIf iChoice(1) = 2 Then
                                                            s.OldRating = .PrefJumper
                                                            .PrefJumper += i
                                                        ElseIf iChoice(1) = 3 Then
                                                            s.OldRating = .PrefPost
                                                            .PrefPost += i
                                                        ElseIf iChoice(1) = 4 Then
                                                            s.OldRating = .PrefDrive
                                                            .PrefDrive += i
                                                        End If

                                                        If iChoice(2) = 1 Then
                                                            s.OldRating2 = .PrefPerim
                                                            .PrefPerim -= i
                                                        ElseIf iChoice(2) = 2 Then
                                                            s.OldRating2 = .PrefJumper
                                                            .PrefJumper -= i
                                                        ElseIf iChoice(2) = 3 Then
                                                            s.OldRating2 = .PrefPost
                                                            .PrefPost -= i
                                                        ElseIf iChoice(2) = 4 Then
                                                            s.OldRating2 = .PrefDrive
                                                            .PrefDrive -= i
                                                        End If
                                                    End With

                                                End With

                                                ' Added only on the single-player path; the
                                                ' multiplayer association path called
                                                ' CreateMPSuggestion instead.
                                                SuggestionList.Add(s)
                                            End If
                                        End If
                                    End If

                                    ' Runs after both outcomes of the overrule, so a failed
                                    ' overrule does not end the conversation.
                                    sType = "playerinstruct1"

                                    buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                                    buttonHTML += "<i class='quote left icon'></i>"
                                    buttonHTML += "Your playing style"
                                    buttonHTML += "</button><br /><br /><br />"
                                    buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                                    buttonHTML += "<i class='quote left icon'></i>"
                                    buttonHTML += "Your attitude"
                                    buttonHTML += "</button><br /><br /><br />"
                                    buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
                                    buttonHTML += "<i class='quote left icon'></i>"
                                    buttonHTML += "Your grades"
                                    buttonHTML += "</button>"
                                    g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)

                                    Exit Sub
                                End If
                            End If
                        End If


                    Case Is = 2 'attitude

                        If sType = "player_ok" Then

                            ' Attitude picks map straight to iChoice(1): 1 difficulties with
                            ' teammates, 2 lousy attitude, 3 one-week suspension, 4 two-week
                            ' suspension, 5 praise. This topic has a single step, so the reply,
                            ' the relationship change and any recording all happen in this one
                            ' call.
                            iChoice(1) = iRItem + 1
                            ' One roll serves every pick below and is compared with Personality; a
                            ' player with Personality 40 responds well on rolls 1 to 40.
                            j = RandomRange(1, 100)

                            If iChoice(1) = 1 Then 'gets a little better
                                ' iChoice(3) is the length in weeks of the attitude suggestion
                                ' recorded later: 2 for both talks and for praise, 1 and 2 for the
                                ' two suspensions.
                                iChoice(3) = 2
                                If j <= PlayerList.Item(iCallerList).Personality Then
                                    bOK = True
                                    ' On a good response a second percentile roll picks the reply.
                                    ' Rolls 1 to 70 leave AttitudeC unchanged; 71 and above add 1,
                                    ' capped at 100.
                                    k = RandomRange(1, 100)
                                    If k <= 70 Then
                                        'attitude improves no relationship change
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>OK Coach, I'll try harder. Is there anything else you wanted? (No relationship change)</div>", False)
                                        k = 0
                                    Else
                                        'attitude improves minor relationship improvement
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>I'm sorry coach, I appreciate you talking to me. (Minor improvement in your relationship)</div>", False)
                                        k = 1
                                    End If
                                    PlayerList.Item(iCallerList).AttitudeC += k
                                    If PlayerList.Item(iCallerList).AttitudeC >= 100 Then PlayerList.Item(iCallerList).AttitudeC = 100
                                Else
                                    bOK = False
                                    ' On a poor response a fresh roll decides: 1 to 30 no change,
                                    ' 31 to 80 minus 1, above 80 minus 2, floored at 1. bOK is
                                    ' False, so no suggestion is recorded.
                                    k = RandomRange(1, 100)
                                    If k <= 30 Then
                                        'player will continue to be an ass :  no change to relationship
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Look Coach, I really don't think there's anything to worry about. Is there anything else you wanted? (No relationship change)</div>", False)
                                        k = 0
                                    ElseIf k <= 80 Then
                                        'he blames the others : minor relationship drop
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Hey Coach, maybe I'm not the one with the problem here. Maybe you should talk to the other guys. Anything else? (Minor drop in relationship)</div>", False)
                                        k = 1
                                    Else
                                        'he tells you to shove it: slight drop in relationship
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Coach, this isn't my problem so let's just drop it, ok? Can I go now? (Slight drop in your relationship)</div>", False)
                                        k = 2
                                    End If
                                    PlayerList.Item(iCallerList).AttitudeC -= k
                                    If PlayerList.Item(iCallerList).AttitudeC <= 0 Then PlayerList.Item(iCallerList).AttitudeC = 1
                                End If


                            ElseIf iChoice(1) = 2 Then 'gets a lot better
                                iChoice(3) = 2
                                If j <= PlayerList.Item(iCallerList).Personality Then
                                    bOK = True
                                    ' The stronger talk rarely helps the relationship when it
                                    ' works: rolls 1 to 90 keep AttitudeC as it is, and above 90
                                    ' add 1, capped at 100.
                                    k = RandomRange(1, 100)
                                    If k <= 90 Then
                                        'attitude improves no relationship change
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>I'll do my best to change but give me some time to work on it. Is there anything else you wanted? (No relationship change)</div>", False)
                                        k = 0
                                    Else
                                        'attitude improves minor relationship improvement
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>I'm sorry Coach and I appreciate you talking to me. Is there anything else you wanted? (Minor improvement in your relationship)</div>", False)
                                        k = 1
                                    End If
                                    PlayerList.Item(iCallerList).AttitudeC += k
                                    If PlayerList.Item(iCallerList).AttitudeC >= 100 Then PlayerList.Item(iCallerList).AttitudeC = 100
                                Else
                                    bOK = False
                                    ' The stronger talk costs more when it fails: 1 to 20 nothing,
                                    ' 21 to 70 minus 2, above 70 a random 2 to 4. It is floored at
                                    ' 1 and records no suggestion.
                                    k = RandomRange(1, 100)
                                    If k <= 20 Then
                                        'player will continue to be an ass :  no change to relationship
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Look Coach, I really don't think there's anything to worry about. Is there anything else you wanted? (No relationship change)</div>", False)
                                        k = 0
                                    ElseIf k <= 70 Then
                                        'he tells you to shove it: slight drop in relationship
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Coach, I'm not the problem so let's drop this before I get mad. Can I go now? (Slight drop in your relationship)</div>", False)
                                        k = 2
                                    Else
                                        'he gets angry: bigger drop in relationship
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Hell with that, Coach. I don't have to listen to this. Any other great ideas? (Significant drop in your relationship)</div>", False)
                                        ' This draw can be as low as 2, the same as the outcome
                                        ' before it.
                                        k = RandomRange(2, 4) 'significant drop in relationship
                                    End If
                                    PlayerList.Item(iCallerList).AttitudeC -= k
                                    If PlayerList.Item(iCallerList).AttitudeC <= 0 Then PlayerList.Item(iCallerList).AttitudeC = 1
                                End If

                            ElseIf iChoice(1) = 3 Then 'suspend for a week
                                iChoice(3) = 1

                                ' A one-week suspension is recorded whatever the roll. The roll
                                ' only decides whether AttitudeC also drops, here by 5 to 10,
                                ' floored at 1.
                                bOK = True
                                If j <= PlayerList.Item(iCallerList).Personality Then
                                    g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Fine. Some time away from these guys might be good. Anything else? (No relationship change)</div>", False)
                                Else
                                    g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Suspend me? You're going to see some attitude now. (Major drop in your relationship)</div>", False)
                                    PlayerList.Item(iCallerList).AttitudeC -= RandomRange(5, 10)
                                    If PlayerList.Item(iCallerList).AttitudeC <= 0 Then PlayerList.Item(iCallerList).AttitudeC = 1 ' relationship drops significantly
                                End If

                            ElseIf iChoice(1) = 4 Then 'suspend for two weeks
                                iChoice(3) = 2

                                ' Same as the one-week suspension, but with a 14-day length and a
                                ' drop of 5 to 15 when the player takes it badly.
                                bOK = True
                                If j <= PlayerList.Item(iCallerList).Personality Then
                                    g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Fine. Some time away from these guys might be good. Anything else? (No relationship change)</div>", False)
                                Else
                                    g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Suspend me? Great. We'll see who everyone thinks the problem is when we lose without me. (Major drop in your relationship)</div>", False)
                                    PlayerList.Item(iCallerList).AttitudeC -= RandomRange(5, 15)
                                    If PlayerList.Item(iCallerList).AttitudeC <= 0 Then PlayerList.Item(iCallerList).AttitudeC = 1   'relationship drop in relationship
                                End If

                            ElseIf iChoice(1) = 5 Then 'powers of praise
                                iChoice(3) = 2

                                ' PraiseUsed is a class field that counts praise and is checked
                                ' against PraiseMax after the increment. With PraiseMax 3, the
                                ' first three uses can help and every later use costs 3 to 5
                                ' points. This method never resets the counter.
                                PraiseUsed += 1
                                bOK = True
                                If PraiseUsed <= PraiseMax Then
                                    'improve chance of listening
                                    If j <= PlayerList.Item(iCallerList).Personality Then
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Thanks, I appreciate that. (Minor improvement in your relationship)</div>", False)
                                        PlayerList.Item(iCallerList).AttitudeC += RandomRange(1, 2) 'increase in relationship
                                        If PlayerList.Item(iCallerList).AttitudeC > 100 Then PlayerList.Item(iCallerList).AttitudeC = 100
                                    Else
                                        ' Praise the player shrugs off changes nothing and records
                                        ' no suggestion.
                                        bOK = False
                                        g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK  (No relationship change)</div>", False)
                                    End If
                                Else
                                    'attitude gets worse due to lack of meaning
                                    g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>You say that so much it does not mean anything.  (Minor drop in your relationship)</div>", False)
                                    ' Over-used praise leaves bOK True, so a praise suggestion (ID
                                    ' 65) is still recorded below unless one is already running.
                                    PlayerList.Item(iCallerList).AttitudeC -= RandomRange(3, 5) 'small drop in relationship
                                    If PlayerList.Item(iCallerList).AttitudeC <= 0 Then PlayerList.Item(iCallerList).AttitudeC = 1
                                End If

                            End If

                            'check for an existing suggestion
                            For i = 1 To SuggestionList.Count
                                With SuggestionList.Item(i)
                                    ' Attitude suggestions use IDs 61 to 65 (pick + 60). A running
                                    ' one with the exact same ID for this player blocks recording
                                    ' another, but different attitude picks do not block each
                                    ' other.
                                    If .Player = iCallerList And .Length > .TimeExpired And .SuggestionID = iChoice(1) + 60 Then
                                        bOK = False
                                    End If
                                End With
                            Next i

                            'suspensions are automatically accepted
                            If (iChoice(1) = 3 Or iChoice(1) = 4) And (PlayerList.Item(iCallerList).InjuryID >= 55 Or PlayerList.Item(iCallerList).TimeInjured > iChoice(3) * 7) Then
                                ' A suspension is skipped when the player already has InjuryID 55
                                ' or above, or is already out for longer than the suspension's
                                ' days. For example, a one-week suspension (7 days) against
                                ' TimeInjured 10 records nothing, so a longer existing absence is
                                ' never shortened.
                                bOK = False
                            End If

                            ' On the multiplayer association path only CreateMPSuggestion runs.
                            ' The suspension marking and lineup edits below run only on the
                            ' single-player path.
                            If bOK Then

                                'set up a match suggestion that runs this week
                                If League.IsMPLeague And League.GameType = SchoolType.iAssoc Then
                                    'multiplayer game
                                    If CoachList.Item(UserLoaded).TeamID > 0 Then
                                        ' For attitude, the last two arguments are 60 and the
                                        ' pick, where the style topic passes its "less" and "more"
                                        ' picks.
                                        CreateMPSuggestion(iChoice(3) * 7, iCallerList, 3, 3, iChoice(1) + 60, hf, 0, 60, iChoice(1))
                                    End If
                                Else
                                    s = New clsSuggestion
                                    With s
                                        .Length = iChoice(3) * 7
                                        .Player = iCallerList
                                        .SuggestedBy = 3
                                        .SuggestedTo = 3
                                        .SuggestionID = iChoice(1) + 60
                                        .TeamID = hf
                                        .TimeExpired = 0
                                    End With

                                    SuggestionList.Add(s)

                                    'also handle a suspension
                                    If iChoice(1) = 3 Or iChoice(1) = 4 Then
                                        With PlayerList.Item(iCallerList)
                                            ' InjuryID 55 with TimeInjured in days marks the
                                            ' player as out from League.GameDate. The "InjuryID >=
                                            ' 55" checks above read this same marker on later
                                            ' calls.
                                            .InjuryID = 55
                                            ' One week becomes 7 days and two weeks 14, the same
                                            ' as the suggestion's Length.
                                            .TimeInjured = iChoice(3) * 7
                                            .DayInjured = League.GameDate
                                            ' Writes 0 into every cell of the team's 5 by 22
                                            ' substitution matrix that holds this player's ID.
                                            ' SetSubMatrix takes the value first and the two
                                            ' indices after.
                                            For i = 1 To 5
                                                For j = 1 To 22
                                                    If TeamList.Item(hf).GetSubMatrix(i, j) = .PlayerID Then TeamList.Item(hf).SetSubMatrix(0, i, j)
                                                Next j
                                            Next i

                                            'remove from depth chart and rearrange
                                            For i = 1 To TeamList.Item(hf).NumPlayers
                                                ' Finds the player's depth chart slot, shifts every
                                                ' later entry up one and puts the player in the last
                                                ' slot, then sets i to NumPlayers to stop the
                                                ' search. With NumPlayers 4 and chart A,B,C,D,
                                                ' removing B gives A,C,D,B.
                                                If TeamList.Item(hf).GetDepthChart(i) = .PlayerID Then
                                                    For j = i To TeamList.Item(hf).NumPlayers - 1
                                                        TeamList.Item(hf).SetDepthChart(TeamList.Item(hf).GetDepthChart(j + 1), j)
                                                    Next j
                                                    TeamList.Item(hf).SetDepthChart(.PlayerID, TeamList.Item(hf).NumPlayers)
                                                    i = TeamList.Item(hf).NumPlayers
                                                End If
                                            Next i

                                        End With
                                    End If
                                End If
                            End If

                            ' Every attitude pick, whatever its outcome, returns to the topic menu
                            ' in the same call.
                            sType = "playerinstruct1"

                            buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                            buttonHTML += "<i class='quote left icon'></i>"
                            buttonHTML += "Your playing style"
                            buttonHTML += "</button><br /><br /><br />"
                            buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                            buttonHTML += "<i class='quote left icon'></i>"
                            buttonHTML += "Your attitude"
                            buttonHTML += "</button><br /><br /><br />"
                            buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
                            buttonHTML += "<i class='quote left icon'></i>"
                            buttonHTML += "Your grades"
                            buttonHTML += "</button>"
                            g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)

                            Exit Sub
                        End If

                    Case Is = 3 ' Grades

                        ' Grades talks are refused while League.GameDate is below 124. The refusal
                        ' reply and the topic menu are shown, and nothing is recorded.
                        If sType = "player_ok" Then
                            'if we are too early in september then nothing happens
                            If League.GameDate >= 124 Then
                                sType = "academics_a2"
                                ' Stores the grades pick (1 study, 2 tutor, 3 time away). The next
                                ' call reads the length from the same four duration buttons the
                                ' style topic uses.
                                iChoice(1) = iRItem + 1
                                g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>How long do I have to do this?</div>", False)

                                buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                                buttonHTML += "<i class='quote left icon'></i>"
                                buttonHTML += "1 week"
                                buttonHTML += "</button><br /><br /><br />"
                                buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                                buttonHTML += "<i class='quote left icon'></i>"
                                buttonHTML += "2 weeks"
                                buttonHTML += "</button><br /><br /><br />"
                                buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
                                buttonHTML += "<i class='quote left icon'></i>"
                                buttonHTML += "3 weeks"
                                buttonHTML += "</button><br /><br /><br />"
                                buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response4pc'>"
                                buttonHTML += "<i class='quote left icon'></i>"
                                buttonHTML += "1 month"
                                buttonHTML += "</button><br /><br /><br />"
                                g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)
                            Else
                                g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>Sorry Coach, I will think about studying in September. Talk to me then. Anything else?</div>", False)
                                sType = "playerinstruct1"

                                buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                                buttonHTML += "<i class='quote left icon'></i>"
                                buttonHTML += "Your playing style"
                                buttonHTML += "</button><br /><br /><br />"
                                buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                                buttonHTML += "<i class='quote left icon'></i>"
                                buttonHTML += "Your attitude"
                                buttonHTML += "</button><br /><br /><br />"
                                buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
                                buttonHTML += "<i class='quote left icon'></i>"
                                buttonHTML += "Your grades"
                                buttonHTML += "</button>"
                                g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)
                            End If
                            ' Ends the call in both date branches. Without it, the academics_a2
                            ' block below would run on this same call with the grades pick read as
                            ' a duration.
                            Exit Sub
                        End If
                        If sType = "academics_a2" Then

                            ' The duration index 1 to 4 becomes days as iChoice(3) * 7, so "1
                            ' month" is again 28 days.
                            iChoice(3) = iRItem + 1

                            If iChoice(1) = 1 Then
                                ' Studying and tutoring are always accepted, with no relationship
                                ' change.
                                bOK = True
                                g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>OK Coach, I will hit the books. Is there anything else you want?</div>", False)
                            ElseIf iChoice(1) = 2 Then
                                bOK = True
                                g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>OK Coach, I'll find a tutor but I might miss some practice. Anything else?</div>", False)

                            ElseIf iChoice(1) = 3 Then
                                bOK = True
                                ' This roll uses Rnd directly rather than RandomRange. Int(Rnd() *
                                ' 100) + 1 gives 1 to 100, compared with Personality as elsewhere.
                                j = Int(Rnd() * 100) + 1
                                If j <= PlayerList.Item(iCallerList).Personality Then
                                    g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>I know my grades need to come up. Wish I could keep playing though. Anything else?</div>", False) 'no relationship
                                Else
                                    g_webUI.html("#pccallerresponse", "<div class='ui big black inverted basic label'>I came here to play basketball and I am not happy you're taking that away from me.</div>", False) 'relationship drops
                                    ' The cost grows with the length, up to 5 points per week
                                    ' picked. A 1-month pick (index 4) takes 1 to 20 points,
                                    ' floored at 1.
                                    j = iChoice(3) * 5
                                    PlayerList.Item(iCallerList).AttitudeC -= RandomRange(1, j)
                                    If PlayerList.Item(iCallerList).AttitudeC <= 0 Then PlayerList.Item(iCallerList).AttitudeC = 1
                                End If
                            End If

                            'check for an existing suggestion
                            For i = 1 To SuggestionList.Count
                                With SuggestionList.Item(i)
                                    ' Grades suggestions use IDs 51 to 53 (pick + 50); a running
                                    ' one with the same ID for this player blocks another.
                                    If .Player = iCallerList And .Length > .TimeExpired And .SuggestionID = iChoice(1) + 50 Then
                                        bOK = False
                                    End If
                                End With
                            Next i

                            'time away from the team is automatically accepted
                            If iChoice(1) = 3 And (PlayerList.Item(iCallerList).InjuryID >= 55 Or PlayerList.Item(iCallerList).TimeInjured > iChoice(3) * 7) Then
                                ' Like a suspension, time away is skipped when the player is
                                ' already marked 55 or above, or already out for longer than the
                                ' days picked.
                                bOK = False
                            End If

                            If bOK Then

                                'set up a match suggestion that runs this week
                                If League.IsMPLeague And League.GameType = SchoolType.iAssoc Then
                                    'multiplayer game
                                    If CoachList.Item(UserLoaded).TeamID > 0 Then
                                        ' The last two arguments are 50 and the pick. As with
                                        ' attitude, no lineup change is made on this path.
                                        CreateMPSuggestion(iChoice(3) * 7, iCallerList, 3, 3, iChoice(1) + 50, hf, 0, 50, iChoice(1))
                                    End If
                                Else
                                    s = New clsSuggestion
                                    With s
                                        .Length = iChoice(3) * 7
                                        .Player = iCallerList
                                        .SuggestedBy = 3
                                        .SuggestedTo = 3
                                        .SuggestionID = iChoice(1) + 50
                                        .TeamID = hf
                                        .TimeExpired = 0
                                    End With

                                    SuggestionList.Add(s)

                                    'also handle time away from the team
                                    If iChoice(1) = 3 Then
                                        With PlayerList.Item(iCallerList)
                                            ' Time away reuses the suspension marker InjuryID 55,
                                            ' so later suspension and time-away checks also see
                                            ' it.
                                            .InjuryID = 55
                                            .TimeInjured = iChoice(3) * 7
                                            .DayInjured = League.GameDate
                                            For i = 1 To 5
                                                For j = 1 To 22
                                                    If TeamList.Item(hf).GetSubMatrix(i, j) = .PlayerID Then TeamList.Item(hf).SetSubMatrix(0, i, j)
                                                Next j
                                            Next i

                                            'remove from depth chart and rearrange
                                            For i = 1 To TeamList.Item(hf).NumPlayers
                                                ' Same depth chart rotation as for suspensions: the
                                                ' player moves to the last slot and the others close
                                                ' the gap.
                                                If TeamList.Item(hf).GetDepthChart(i) = .PlayerID Then
                                                    For j = i To TeamList.Item(hf).NumPlayers - 1
                                                        TeamList.Item(hf).SetDepthChart(TeamList.Item(hf).GetDepthChart(j + 1), j)
                                                    Next j
                                                    TeamList.Item(hf).SetDepthChart(.PlayerID, TeamList.Item(hf).NumPlayers)
                                                    i = TeamList.Item(hf).NumPlayers
                                                End If
                                            Next i

                                        End With
                                    End If
                                End If
                            End If

                            ' Grades talks end here after their second step. In this topic, an
                            ' sType other than player_ok or academics_a2 leaves the page
                            ' unchanged.
                            sType = "playerinstruct1"

                            buttonHTML = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1pc'>"
                            buttonHTML += "<i class='quote left icon'></i>"
                            buttonHTML += "Your playing style"
                            buttonHTML += "</button><br /><br /><br />"
                            buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response2pc'>"
                            buttonHTML += "<i class='quote left icon'></i>"
                            buttonHTML += "Your attitude"
                            buttonHTML += "</button><br /><br /><br />"
                            buttonHTML += "<button class='ui large labeled ddscb-blue icon button' id='btn-response3pc'>"
                            buttonHTML += "<i class='quote left icon'></i>"
                            buttonHTML += "Your grades"
                            buttonHTML += "</button>"
                            g_webUI.html("#pcresponsearea", If(buttonHTML, ""), False)

                        End If
                End Select

        End Select

    End Sub

End Class
