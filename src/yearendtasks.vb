''' <summary>
''' Runs the year-end tasks page, where the coach picks one talk for each listed player and one
''' board request, and advancing applies them. returnItems builds the player grid through
''' SetupPlayers, which fills the shared TaskPlayer slots and the iBestCR per-position maxima.
''' Dropdown changes come back through loadUpdatePitch into TaskID, and the board buttons set
''' BoardChoice through loadBoard1 to loadBoard3. In single player, loadAdvance runs EvaluatePitches
''' and then BoardActions. In multiplayer it writes the end-tasks file before BoardActions instead.
''' SetupPlayers has to run before EvaluatePitches so that iBestCR holds this roster's values rather
''' than zeros.
''' </summary>
Public Class yearendtasks
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Team primary colour as an HTML hex string, used as the background of player and recruit name
    ''' labels. It is filled lazily by returnItems and then reused for the life of this page object.
    ''' </summary>
    Dim sColor As String
    ''' <summary>
    ''' Highest Credits among roster players who are not declaring, indexed by Position 1 to 5, with
    ''' index 0 unused. SetupPlayers fills it and EvaluatePitches reads it. If SetupPlayers has not
    ''' run on this instance, every entry is 0, so any player with non-negative Credits clears the
    ''' position-change bar.
    ''' </summary>
    Dim iBestCR(5) As Integer

    ''' <summary>
    ''' Remembers which page was active before and marks this page as active. Single-player
    ''' loadAdvance later overwrites both markers.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "YearEndTasks"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    ''' <summary>
    ''' Sets the centre title and restores the board-choice highlight from BoardChoice, so a reload
    ''' shows the earlier pick. It also writes the advance button, whose label depends on league
    ''' mode.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim newHTML As String
        Dim headerhtml As String
        Dim color As String
        Dim opacity As Integer
        Dim newList As New List(Of Dictionary(Of String, Object))
        Dim t As Integer

        '//center window title
        t = League.TeamLoaded
        ' With a loaded team, the title uses the team's logo. With TeamLoaded 0, it falls back to
        ' the league association logo.
        If t > 0 Then
            color = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(t).PrimeColor))
            headerhtml = "<image src='disk://graphics/logos/" & TeamList.Item(t).GetLogoPath & "' height='45px' width='45px'><font style='font-family: Oswald; color:" & color & "; font-size: 26pt'>" & UCase(TeamList.Item(t).GetSchoolName & " " & TeamList.Item(t).GetMascotName) & "</font>"
            Call webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & TeamList.Item(t).GetLogoPath & "> Year End Tasks")
        Else
            headerhtml = ""
            Call webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> Year End Tasks")
        End If

        ' Greys all three board options first, then repaints only the one matching BoardChoice in
        ' white. A BoardChoice of 0 leaves all three grey.
        Call ResetIcons()
        If BoardChoice = 1 Then
            newHTML = "<i class='school icon' style='color:white'></i>"
            newHTML = newHTML & "<div class='content' style='color:white'>"
            newHTML = newHTML & "Upgrade Facilities"
            newHTML = newHTML & "</div>"
            webui.html("#boardfacilities", newHTML)
        ElseIf BoardChoice = 2 Then
            newHTML = "<i class='money bill icon' style='color:white'></i>"
            newHTML = newHTML & "<div class='content' style='color:white'>"
            newHTML = newHTML & "Increase Budget"
            newHTML = newHTML & "</div>"
            webui.html("#boardbudget", newHTML)
        ElseIf BoardChoice = 3 Then
            newHTML = "<i class='clock icon' style='color:white'></i>"
            newHTML = newHTML & "<div class='content' style='color:white'>"
            newHTML = newHTML & "More Time"
            newHTML = newHTML & "</div>"
            webui.html("#boardtime", newHTML)
        End If

        ' Multiplayer leagues get an export label on the same button id, so any script bound to
        ' btnAdvance works the same in both modes.
        If League.IsMPLeague = True Then
            newHTML = "<button class='advancebutton' style='position: fixed; top: 57px; left: 1700px;' id='btnAdvance'>"
            newHTML = newHTML & "Export MP File&nbsp;&nbsp;<i class='arrow alternate circle right icon'></i>"
            newHTML = newHTML & "</button>"
        Else
            newHTML = "<button class='advancebutton' style='position: fixed; top: 57px; left: 1700px;' id='btnAdvance'>"
            newHTML = newHTML & "Advance&nbsp;&nbsp;<i class='arrow alternate circle right icon'></i>"
            newHTML = newHTML & "</button>"
        End If

        webui.html("#advbutton", newHTML)
    End Sub

    Public Overrides Sub CloseDown(webUI As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub

    'Implement ICustomPageBackground
    Public Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        ' Fixed background image for this page, supplied through ICustomPageBackground.
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Page data callback that returns a dictionary of Y/N flags for the script: active (a team is
    ''' known and the grid was built), isMP, and advance (whether advancing is allowed). As a side
    ''' effect it builds the player grid and shows the banner.
    ''' </summary>
    Public Function returnItems(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim t As Integer
        Dim newData As New Dictionary(Of String, Object)

        ' The colour is computed only once. Nothing, an empty string or a single space counts as
        ' unset. Black is used when no team is loaded.
        If sColor = "" Or sColor = " " Or sColor Is Nothing Then
            If League.TeamLoaded > 0 Then
                sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If

        ' Chooses the team: 0 when no user coach is loaded, otherwise the coach's TeamID. When the
        ' coach has no team (TeamID 0 or below), it falls back to League.TeamLoaded.
        If UserLoaded = 0 Then
            t = 0
        Else
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                t = CoachList.Item(UserLoaded).TeamID
            Else
                t = League.TeamLoaded
            End If
        End If

        ' The grid is built only for a real team. SetupPlayers itself reads League.TeamLoaded
        ' rather than t.
        If t > 0 Then
            Call SetupPlayers()
            newData.Add("active", "Y")
        Else
            newData.Add("active", "N")
        End If

        ' In multiplayer, advancing needs a loaded user coach. In single player it is always
        ' offered.
        If League.IsMPLeague = True Then
            newData.Add("isMP", "Y")
            If UserLoaded = 0 Then
                newData.Add("advance", "N")
            Else
                newData.Add("advance", "Y")
            End If
        Else
            newData.Add("isMP", "N")
            newData.Add("advance", "Y")
        End If

        ' With no team, the league banner is shown. Otherwise the team banner for t is shown.
        If t = 0 Then
            ShowLeagueBanner(0, "Year End Tasks")
        Else
            ShowTeamBanner(t, "Year End Tasks")
        End If

        Return newData
    End Function

    ''' <summary>
    ''' Applies the year-end choices and returns Nothing to the script. A default BoardChoice of 2
    ''' is written back to the shared BoardChoice, so it persists after this call.
    ''' </summary>
    Public Function loadAdvance(webUI As ElectricUI.WebUI, jsonObj As Object)
        Dim c As Integer
        Dim rptList As CRecruitReports
        rptList = New CRecruitReports

        ' With no board pick, BoardChoice 2 (Increase Budget) is used. Multiplayer writes the
        ' end-tasks file before the board action; the commissioner's MPBoardRun settles them. Single player
        ' settles pitches first, then runs the board action.
        If League.IsMPLeague = True Then
            If BoardChoice = 0 Then BoardChoice = 2
            CreateEndTasksBinary()
            Call BoardActions(BoardChoice)
        Else
            'temp set a random choice before they click anything
            If BoardChoice = 0 Then BoardChoice = 2
            Call EvaluatePitches()
            Call BoardActions(BoardChoice)

            ' Both form markers end up as "NO" after single-player advancing, which replaces the
            ' values OnLoadStart recorded.
            sActiveForm = "NO"
            sLastForm = sActiveForm
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Resolves each filled slot's chosen talk (TaskID 1 to 4) against the player in TaskPlayer. It
    ''' changes attitudes, draft status or position and writes one email per resolved talk into the
    ''' user coach's database. Rolls come from RandomRange, so results vary from run to run.
    ''' UserLoaded must point at a valid coach.
    ''' </summary>
    Friend Sub EvaluatePitches()
        Dim x As Integer
        Dim x2 As Integer
        Dim TeamID As Integer
        Dim sMsg As String = Nothing
        Dim bMsg As Integer
        Dim transferresults As Integer
        Dim roll As Integer
        Dim roll2 As Integer
        Dim maxattfalloff As Integer
        Dim attfalloff As Integer
        Dim tempPlayer As clsPlayer
        Dim toHealth As Integer
        Dim toCoach As Integer
        Dim sql As String
        Dim sqlparams As New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim NewPos As Integer
        Dim newPosFound As Boolean

        ' Needs a loaded user coach. His team's TeamID, or League.TeamLoaded when that is 0, tags
        ' every email sent below and is used for the scholarship check.
        TeamID = CoachList.Item(UserLoaded).TeamID
        If TeamID <= 0 Then TeamID = League.TeamLoaded

        ' Slots are the same 15 that SetupPlayers fills and that the dropdowns map to. A slot
        ' needs both a player and a non-zero choice to be processed.
        For x = 1 To 15
            If TaskPlayer(x) > 0 And TaskID(x) > 0 Then
                ' Each slot starts from a neutral result, so a value left over from a previous
                ' player never leaks into the attitude changes.
                transferresults = 0
                tempPlayer = PlayerList.Item(TaskPlayer(x))
                ' Talk 1 is resolved only for a declared player while the coach's team (TeamID)
                ' has a scholarship free. Otherwise no branch matches and the slot is skipped
                ' silently, with no email.
                If TaskID(x) = 1 And tempPlayer.Declaring = True And TeamList.Item(TeamID).ScholarshipsAvail > 0 Then
                    'Process for talking player out of declaring from draft
                    If tempPlayer.CreditsPot < 1600 Then
                        'decision is random with no positive reaction from coach
                        maxattfalloff = Int((CoachList.Item(UserLoaded).CurrentRep + CoachList.Item(UserLoaded).HistoricalRep) / 9)
                        ' The success chance is one ninth of the coach's combined reputation.
                        ' Example: CurrentRep 60 and HistoricalRep 30 give Int(90/9) = 10, so a
                        ' roll of 10 or less (about a 10% chance) brings the player back.
                        roll2 = RandomRange(1, 100)
                        If roll2 <= maxattfalloff Then
                            sMsg = "Coach - I do not know hou you did it but I was informed that " & tempPlayer.GetFirstName & " " & tempPlayer.GetLastName & " has withdrawn his name from the draft and will be coming back next season. Thankfully you did not offer his scholarship out yet and we can give it back to him.<br><br><br>Athletic Director<br>" & TeamList.Item(tempPlayer.TeamID).GetSchoolName
                            ' On success the player's scholarship is returned by decrementing the
                            ' free count on the player's own team. transferresults stays 0, so no
                            ' attitude penalty follows.
                            tempPlayer.Declaring = False
                            TeamList.Item(tempPlayer.TeamID).ScholarshipsAvail = TeamList.Item(tempPlayer.TeamID).ScholarshipsAvail - 1
                        Else
                            'decision is random with a possibility of negative reaction from coach
                            If tempPlayer.Destiny = CoachList.Item(UserLoaded).Destiny Then
                                ' When the player and coach have the same Destiny, a failed pitch
                                ' always costs attitude: 15% of rolls give 5 (the upset message),
                                ' and the rest give 2.
                                roll2 = RandomRange(1, 100)
                                If roll2 <= 15 Then
                                    transferresults = 5
                                Else
                                    transferresults = 2
                                End If
                            ElseIf Math.Abs(tempPlayer.Destiny - CoachList.Item(UserLoaded).Destiny) <= 5 Then
                                ' For a Destiny gap of 5 or less, 80% of the time a second roll is
                                ' checked against Discipline*8 minus Personality. Example:
                                ' Discipline 10 and Personality 50 give 30, so a roll of 30 or
                                ' less costs 1 to 3. A wider gap costs nothing.
                                roll2 = RandomRange(1, 100)
                                If roll2 <= 80 Then
                                    roll = RandomRange(1, 100)
                                    If tempPlayer.Personality <= CoachList.Item(UserLoaded).Discipline * 8 Then
                                        maxattfalloff = (CoachList.Item(UserLoaded).Discipline * 8) - tempPlayer.Personality
                                        If roll <= maxattfalloff Then
                                            'attitude moves further away from coach
                                            transferresults = RandomRange(1, 3)
                                        End If
                                    End If
                                End If
                            End If
                            'process the results of the decision
                            If transferresults >= 5 Then
                                ' The message follows the penalty: 5 or more gives the badmouthing
                                ' text, 1 to 4 the mild fallout text, and 0 the respectful text.
                                ' On the success path sMsg was already set, so this block is
                                ' skipped.
                                sMsg = "Coach - I know you tried to convince " & tempPlayer.GetFirstName & " " & tempPlayer.GetLastName & " to withdraw his name from the draft but he has informed us that he is going to stick with his plans. We also have gotten word that he was very upset you did that and was badmouthing you to the rest of the players. I think you're going to have some things to smooth over with the team.<br><br><br>Athletic Director<br>" & TeamList.Item(tempPlayer.TeamID).GetSchoolName
                            ElseIf transferresults > 0 Then
                                sMsg = "Coach - I know you tried to convince " & tempPlayer.GetFirstName & " " & tempPlayer.GetLastName & " to withdraw his name from the draft but he has informed us that he is going to stick with his plans. I also know that he was a little upset by the conversation and told the rest of the team and they might have some hard feelings with you now because of it.<br><br><br>Athletic Director<br>" & TeamList.Item(tempPlayer.TeamID).GetSchoolName
                            Else
                                sMsg = "Coach - I know you tried to convince " & tempPlayer.GetFirstName & " " & tempPlayer.GetLastName & " to withdraw his name from the draft but he has informed us that he is going to stick with his plans. The good news is that he felt it was a respectful conversation and that you were trying to help him so there is not any negative fallout from doing so.<br><br><br>Athletic Director<br>" & TeamList.Item(tempPlayer.TeamID).GetSchoolName
                            End If
                        End If

                        ' A fresh parameter list is built for each email, so parameters from an
                        ' earlier insert are never reused. The subject is the player's name, and
                        ' the type tag endpitchresult is shared by every email in this method.
                        sqlparams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(TaskPlayer(x)).GetFirstName & " " & PlayerList.Item(TaskPlayer(x)).GetLastName})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMsg})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(UserLoaded).CoachID})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = TeamID})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "endpitchresult"})
                        sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        ' The email goes into the database kept for the user coach's CoachID.
                        ' TeamID is the team resolved at the top of the method, not the player's
                        ' team.
                        Call g_ownerDB.Item(CoachList.Item(UserLoaded).CoachID).preparedInsert(sql, sqlparams)

                        ' The notification sound plays only when the user coach is the coach
                        ' currently loaded.
                        If CoachList.Item(UserLoaded).CoachID = League.CoachLoaded Then
                            Call PlayNonLoopSound("app\sound\email.wav")
                        End If
                    Else
                        ' A player with CreditsPot of 1600 or more is never talked back. The fixed
                        ' penalty of 10 is applied to every listed player below.
                        transferresults = 10
                        sMsg = "Coach - it was not a wise move to try and convince " & tempPlayer.GetFirstName & " " & tempPlayer.GetLastName & " to withdraw his name from the draft. Everyone thinks he has the talent to play at the next level and you look dumb for trying to tell him otherwise. I think all of the players are going to be upset with you and think you do not have their best interests in mind.<br><br><br>Athletic Director<br>" & TeamList.Item(tempPlayer.TeamID).GetSchoolName

                        sqlparams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(TaskPlayer(x)).GetFirstName & " " & PlayerList.Item(TaskPlayer(x)).GetLastName})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMsg})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(UserLoaded).CoachID})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = TeamID})
                        Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "endpitchresult"})
                        sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        Call g_ownerDB.Item(CoachList.Item(UserLoaded).CoachID).preparedInsert(sql, sqlparams)

                        If CoachList.Item(UserLoaded).CoachID = League.CoachLoaded Then
                            Call PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If

                    'Adjust other players attitude to the coach
                    If transferresults > 0 Then
                        ' The penalty reaches every filled slot, including the pitched player.
                        ' Attitude is floored at 1, so it never reaches 0 or goes negative.
                        For x2 = 1 To 15
                            If TaskPlayer(x2) > 0 Then
                                PlayerList.Item(TaskPlayer(x2)).AttitudeC = PlayerList.Item(TaskPlayer(x2)).AttitudeC - transferresults
                                If PlayerList.Item(TaskPlayer(x2)).AttitudeC <= 0 Then PlayerList.Item(TaskPlayer(x2)).AttitudeC = 1
                            End If
                        Next
                    End If
                ElseIf TaskID(x) = 2 Or TaskID(x) = 3 Then
                    ' Talks 2 and 3 share one roll. With equal Destiny the outcome is large either
                    ' way: 15% give -20, 35% give -10, 35% give +10 and 15% give +20.
                    If tempPlayer.Destiny = CoachList.Item(UserLoaded).Destiny Then
                        roll2 = RandomRange(1, 100)
                        If roll2 <= 15 Then
                            transferresults = -20
                        ElseIf roll2 <= 50 Then
                            transferresults = -10
                        ElseIf roll2 <= 85 Then
                            transferresults = 10
                        Else
                            transferresults = 20
                        End If
                    ElseIf Math.Abs(tempPlayer.Destiny - CoachList.Item(UserLoaded).Destiny) <= 5 Then
                        ' For a Destiny gap of 5 or less, 80% of talks compare a roll with
                        ' Discipline*8 minus Personality. A roll inside that margin gives -5,
                        ' otherwise +5. A player whose Personality exceeds Discipline*8 gets +10.
                        roll2 = RandomRange(1, 100)
                        If roll2 <= 80 Then
                            roll = RandomRange(1, 100)
                            If tempPlayer.Personality <= CoachList.Item(UserLoaded).Discipline * 8 Then
                                maxattfalloff = (CoachList.Item(UserLoaded).Discipline * 8) - tempPlayer.Personality
                                If roll <= maxattfalloff Then
                                    'attitude moves further away from coach
                                    transferresults = -5
                                Else
                                    'player moves closer to coach with authoritative coach
                                    transferresults = 5
                                End If
                            Else
                                'player moves moderately closer to coach perfect personality match
                                transferresults = 10
                            End If
                        Else
                            ' The remaining 20% of close-Destiny talks give a value from
                            ' RandomRange(-5, 5).
                            transferresults = RandomRange(-5, 5)
                        End If
                    Else
                        ' A Destiny gap over 5 gives the widest uncontrolled swing,
                        ' RandomRange(-10, 10).
                        transferresults = RandomRange(-10, 10)
                    End If
                    ' Talk 2 moves the coach attitude and talk 3 the team attitude. Both are then
                    ' clamped to 1 to 100, even the one left unchanged.
                    If transferresults <> 0 Then
                        If TaskID(x) = 2 Then tempPlayer.AttitudeC = tempPlayer.AttitudeC + transferresults
                        If TaskID(x) = 3 Then tempPlayer.AttitudeT = tempPlayer.AttitudeT + transferresults
                        If tempPlayer.AttitudeC <= 0 Then tempPlayer.AttitudeC = 1
                        If tempPlayer.AttitudeC > 100 Then tempPlayer.AttitudeC = 100
                        If tempPlayer.AttitudeT <= 0 Then tempPlayer.AttitudeT = 1
                        If tempPlayer.AttitudeT > 100 Then tempPlayer.AttitudeT = 100
                    End If
                    'send message based on results
                    If transferresults < -10 Then
                        ' The message buckets are checked in order. Example: -10 fails "< -10" but
                        ' passes "< -5", giving the second text. +5 lands in "< 10", and +10 or
                        ' +20 gives the last text.
                        sMsg = "Coach - I don't know why you wasted my time with that meeting just so we could have a big argument. I wish that meeting never happened."
                    ElseIf transferresults < -5 Then
                        sMsg = "Coach - our meeting wasn't very productive and now I feel worse about the situation than I did before so thanks for that I guess?"
                    ElseIf transferresults < 0 Then
                        sMsg = "Coach - I know you meant well in trying to meet with me but it just didn't do much for me. I really don't feel any better about things at this point."
                    ElseIf transferresults = 0 Then
                        sMsg = "Coach - I appreciate you trying to sit down with me and talk about things but I just wanted to let you know it didn't really change my mind on anything."
                    ElseIf transferresults < 5 Then
                        sMsg = "Coach - I appreciate you taking the time to talk with me. I still have some strong feelings about things but our talk did help me change my overall attitude a little bit for the better at least. We will see what happens next."
                    ElseIf transferresults < 10 Then
                        sMsg = "Coach - Thanks for meeting with me. I took the things you said and thought about them and I feel better about some things. Not sure what my future will hold and will keep you informed."
                    Else
                        sMsg = "Coach - I just wanted to let you know I really appreciated the meeting we had and it really changed my outlook on some things. I don't know what my final decision will be right now but I at least feel better about the situation."
                    End If

                    ' Meeting emails are sent as if from the player, with the fixed subject Our
                    ' Meeting.
                    sqlparams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = PlayerList.Item(TaskPlayer(x)).GetFirstName & " " & PlayerList.Item(TaskPlayer(x)).GetLastName})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Our Meeting"})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMsg})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(UserLoaded).CoachID})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = TeamID})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "endpitchresult"})
                    sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    Call g_ownerDB.Item(CoachList.Item(UserLoaded).CoachID).preparedInsert(sql, sqlparams)

                    If CoachList.Item(UserLoaded).CoachID = League.CoachLoaded Then
                        Call PlayNonLoopSound("app\sound\email.wav")
                    End If
                ElseIf TaskID(x) = 4 Then '##########################################################Change Primary Position
                    'evaluate the player to see what position he is willing to switch to if talked into it
                    maxattfalloff = Int((CoachList.Item(UserLoaded).CurrentRep + CoachList.Item(UserLoaded).HistoricalRep) / 3)
                    ' Agreement chance is a third of combined reputation. Example: reps 60 + 30
                    ' give Int(90/3) = 30, so a roll of 30 or less lets the player look for a
                    ' neighbouring position. NewPos 0 means no switch.
                    roll2 = RandomRange(1, 100)
                    NewPos = 0
                    If roll2 <= maxattfalloff Then
                        'decision is random with no positive reaction from coach
                        If tempPlayer.Position = 1 Then
                            ' A player only moves to a position where his Credits reach that
                            ' position's best returning Credits in iBestCR. Positions 1 and 5 each
                            ' have one neighbour to try.
                            If tempPlayer.Credits >= iBestCR(2) Then
                                NewPos = 2
                            End If
                        ElseIf tempPlayer.Position = 2 Then
                            ' Height decides which neighbour is tried first. Example: a position-2
                            ' player at 75 inches with Credits 500, iBestCR(1) = 600 and
                            ' iBestCR(3) = 400 fails at 1 and moves to 3.
                            If tempPlayer.Height <= 76 Then
                                If tempPlayer.Credits >= iBestCR(1) Then
                                    NewPos = 1
                                ElseIf tempPlayer.Credits >= iBestCR(3) Then
                                    NewPos = 3
                                End If
                            Else
                                If tempPlayer.Credits >= iBestCR(3) Then
                                    NewPos = 3
                                ElseIf tempPlayer.Credits >= iBestCR(1) Then
                                    NewPos = 1
                                End If
                            End If
                        ElseIf tempPlayer.Position = 3 Then
                            If tempPlayer.Height <= 78 Then
                                If tempPlayer.Credits >= iBestCR(2) Then
                                    NewPos = 2
                                ElseIf tempPlayer.Credits >= iBestCR(4) Then
                                    NewPos = 4
                                End If
                            Else
                                If tempPlayer.Credits >= iBestCR(4) Then
                                    NewPos = 4
                                ElseIf tempPlayer.Credits >= iBestCR(2) Then
                                    NewPos = 2
                                End If
                            End If
                        ElseIf tempPlayer.Position = 4 Then
                            If tempPlayer.Height <= 80 Then
                                If tempPlayer.Credits >= iBestCR(3) Then
                                    NewPos = 3
                                ElseIf tempPlayer.Credits >= iBestCR(5) Then
                                    NewPos = 5
                                End If
                            Else
                                If tempPlayer.Credits >= iBestCR(5) Then
                                    NewPos = 5
                                ElseIf tempPlayer.Credits >= iBestCR(3) Then
                                    NewPos = 3
                                End If
                            End If
                        ElseIf tempPlayer.Position = 5 Then                         'C
                            If tempPlayer.Credits >= iBestCR(4) Then
                                NewPos = 4
                            End If
                        End If

                        ' The new primary position is set and the matching depth flag is turned
                        ' on, so the player appears at that spot.
                        If NewPos > 0 Then
                            'process the change
                            tempPlayer.Position = NewPos
                            If NewPos = 1 Then
                                tempPlayer.DepthPG = True
                            ElseIf NewPos = 2 Then
                                tempPlayer.DepthSG = True
                            ElseIf NewPos = 3 Then
                                tempPlayer.DepthSF = True
                            ElseIf NewPos = 4 Then
                                tempPlayer.DepthPF = True
                            ElseIf NewPos = 5 Then
                                tempPlayer.DepthC = True
                            End If

                            ' This text is used only when a switch happened. A player who agreed
                            ' but qualified nowhere gets the next message instead.
                            sMsg = "Coach - I thought about what you had to say and I'm going to give it some consideration. I'm willing to try a new position and if I think that will give me more opportunity here to play then maybe it will be worth it. Hopefully the other players on the team at that position will not be too upset with more potential competition."
                        Else
                            sMsg = "Coach - Thank you for talking to me about the possibility of considering another position. I would be open to the idea if I thought it was going to change something for me but I don't think it will. I just need to think about whether I can find a better opportunity somewhere else."
                        End If
                    Else
                        'Reject the request because of either disinterest or negative reaction from coach
                        If tempPlayer.Destiny = CoachList.Item(UserLoaded).Destiny Then
                            ' A refusal with equal Destiny always hurts: 15% give 10 with the
                            ' harsh text, and the rest give 5.
                            roll2 = RandomRange(1, 100)
                            If roll2 <= 15 Then
                                transferresults = 10
                                sMsg = "Coach - You really don't get it do you? I've played this position my entire life and I'm not about to change now. I want to play for someone who wants me and not someone who wants to change me."
                            Else
                                transferresults = 5
                                sMsg = "Coach - I didn't appreciate you trying to get me to consider a different position. If this is how things are going to be I might have to reconsider where I am playing and who I am playing for."
                            End If
                        ElseIf Math.Abs(tempPlayer.Destiny - CoachList.Item(UserLoaded).Destiny) <= 5 Then
                            ' For a Destiny gap of 5 or less, a penalty of 2 to 5 comes only when
                            ' both the 80% roll and the Discipline*8 minus Personality check
                            ' succeed. Every other case leaves transferresults at 0.
                            roll2 = RandomRange(1, 100)
                            If roll2 <= 80 Then
                                roll = RandomRange(1, 100)
                                If tempPlayer.Personality <= CoachList.Item(UserLoaded).Discipline * 8 Then
                                    maxattfalloff = (CoachList.Item(UserLoaded).Discipline * 8) - tempPlayer.Personality
                                    If roll <= maxattfalloff Then
                                        'attitude falls away from coach with possible message
                                        transferresults = RandomRange(2, 5)
                                        sMsg = "Coach - I didn't appreciate you trying to get me to consider a different position. If this is how things are going to be I might have to reconsider where I am playing and who I am playing for."
                                    End If
                                End If
                            End If
                        End If

                        ' Only the coach attitude drops. It is clamped to 1 to 100.
                        If transferresults > 0 Then
                            tempPlayer.AttitudeC = tempPlayer.AttitudeC - transferresults
                            If tempPlayer.AttitudeC <= 0 Then tempPlayer.AttitudeC = 1
                            If tempPlayer.AttitudeC > 100 Then tempPlayer.AttitudeC = 100
                        Else
                            ' A refusal with no penalty gets the polite text, so sMsg is always
                            ' set before the email below.
                            sMsg = "Coach - Thank you for talking to me about the possibility of considering another position. I don't think that is a good idea for me but I'm not mad that you suggested it to try and get me on the floor more."
                        End If
                    End If

                    ' One email is written for every position talk, whether the player switched or
                    ' not.
                    sqlparams = New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@From", .value = PlayerList.Item(TaskPlayer(x)).GetFirstName & " " & PlayerList.Item(TaskPlayer(x)).GetLastName})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Subject", .value = "Our Meeting"})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Message", .value = sMsg})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(UserLoaded).CoachID})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Read", .value = 0})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Player", .value = 0})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@TeamID", .value = TeamID})
                    Call sqlparams.Add(New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@Type", .value = "endpitchresult"})
                    sql = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    Call g_ownerDB.Item(CoachList.Item(UserLoaded).CoachID).preparedInsert(sql, sqlparams)

                    If NewPos > 0 Then
                        'Adjust other players attitude to the coach who play the position they are switching to
                        For x2 = 1 To 15
                            ' Other listed players already at the new position lose 2 to 5 coach
                            ' attitude and 0 to 3 team attitude. The player who switched is
                            ' excluded by slot index.
                            If x2 <> x And TaskPlayer(x2) > 0 Then
                                If PlayerList.Item(TaskPlayer(x2)).Position = NewPos Then
                                    PlayerList.Item(TaskPlayer(x2)).AttitudeC = PlayerList.Item(TaskPlayer(x2)).AttitudeC - RandomRange(2, 5)
                                    PlayerList.Item(TaskPlayer(x2)).AttitudeT = PlayerList.Item(TaskPlayer(x2)).AttitudeT - RandomRange(0, 3)
                                End If
                            End If
                        Next
                    End If

                    ' The sound check matches the other talk types, so the user hears one sound
                    ' per resolved talk.
                    If CoachList.Item(UserLoaded).CoachID = League.CoachLoaded Then
                        Call PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
                tempPlayer = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the player grid HTML for League.TeamLoaded and computes iBestCR. It then restores
    ''' each slot's saved dropdown choice through script calls.
    ''' </summary>
    Private Sub SetupPlayers()
        Dim x As Integer
        Dim tempHTML As String
        Dim tempStr As String
        Dim tempStr2 As String
        Dim choicecode As String
        Dim sqlparams As List(Of ElectricUI.Au.DataAccess.insertParameterSQLite)
        Dim transfernum As Integer
        Dim retentionnum As Integer
        Dim selectnum As Integer
        Dim selectnum2 As Integer
        Dim tempplayer As clsPlayer
        Dim prospectiveval As Long
        Dim staticz As Integer
        Dim tempTeam As clsTeam
        Dim numplayers As Integer
        Dim counterx As Integer

        ' Slots are filled only while slot 1 is empty, so later page loads keep the earlier list
        ' and its TaskID choices. Filled slots are numbered 1, 2, 3 in roster order.
        If TaskPlayer(1) = 0 Then
            counterx = 0
            tempTeam = TeamList.Item(League.TeamLoaded)
            numplayers = tempTeam.NumPlayers
            For x = 1 To numplayers
                tempplayer = PlayerList.Item(tempTeam.GetCurrentPlayers(x))
                ' Players staying in school are listed, along with declared players whose
                ' Experience is below 4. Declared players with Experience 4 or more are left out.
                If tempplayer.Declaring = False Or (tempplayer.Declaring = True And tempplayer.Experience < 4) Then
                    counterx = counterx + 1
                    TaskPlayer(counterx) = tempTeam.GetCurrentPlayers(x)
                End If
            Next
            tempTeam = Nothing
        End If

        'get best CR of players expected to return
        For x = 1 To 5
            ' Cleared on every call, so values from an earlier roster never remain. Index 0 is not
            ' used.
            iBestCR(x) = 0
        Next

        ' Keeps the highest Credits at each Position among players who are not declaring. Example:
        ' returning players at position 3 with 300 and 450 Credits give iBestCR(3) = 450.
        Dim tempTeam2 As clsTeam = TeamList.Item(League.TeamLoaded)
        Dim numplayers2 = tempTeam2.NumPlayers
        For x = 1 To numplayers2
            tempplayer = PlayerList.Item(tempTeam2.GetCurrentPlayers(x))
            If tempplayer.Declaring = False Then
                ' Position is used directly as the array index, so it must be between 1 and 5.
                If tempplayer.Credits > iBestCR(tempplayer.Position) Then iBestCR(tempplayer.Position) = tempplayer.Credits
            End If
        Next
        tempTeam2 = Nothing

        ' Each slot adds four grid columns in order: name label, draft status, transfer estimate
        ' and choice dropdown.
        tempHTML = ""
        For x = 1 To 15
            If TaskPlayer(x) > 0 Then
                tempplayer = PlayerList.Item(TaskPlayer(x))

                tempStr = tempplayer.GetFirstName & " " & tempplayer.GetLastName
                ' A player currently redshirting gets a red shirt icon. One whose redshirt year
                ' was used earlier gets (R) after his year.
                If tempplayer.RedshirtUsed = True Then
                    If tempplayer.Redshirt = True Then
                        tempStr = tempStr & " [" & ConvertToYear(tempplayer.Experience) & "] <i class='tshirt red icon'></i>"
                    Else
                        tempStr = tempStr & " [" & ConvertToYear(tempplayer.Experience) & "  - (R)]"
                    End If
                Else
                    tempStr = tempStr & " [" & ConvertToYear(tempplayer.Experience) & "]"
                End If

                ' Non-scholarship players are marked with a walking icon.
                If tempplayer.Scholarship = False Then tempStr = tempStr & "<i class='walking icon'></i>"

                ' The star code comes from the player's rating via GetRating.
                tempStr2 = GetRatingTinyStarCode(GetRating(tempplayer.PlayerID))

                tempHTML = tempHTML & "<div class='ui column' style='margin-top:-10px'>"
                tempHTML = tempHTML & "<div class='ui fluid label' style='color:white; background-color:" & sColor & "'><a playerID=" & tempplayer.PlayerID & " class='player-link'>" & ConvertPosition(tempplayer.Position) & " " & tempStr & "&nbsp;&nbsp;&nbsp;" & tempStr2 & "</a></div>"
                tempHTML = tempHTML & "</div>"

                tempHTML = tempHTML & "<div class='ui column' style='margin-top:-10px'>"
                ' This column shows draft status. The next column shows the transfer estimate only
                ' for players staying in school.
                If tempplayer.Declaring = True Then
                    tempHTML = tempHTML & "<div class='ui red fluid label'>DECLARED FOR DRAFT</div>"
                Else
                    tempHTML = tempHTML & "<div class='ui green fluid label'>Remaining In School</div>"
                End If
                tempHTML = tempHTML & "</div>"

                'transfer prediction
                If tempplayer.InjuryID <> 56 And tempplayer.HasTransferred = False And tempplayer.Scholarship = True Then
                    ' transfernum is the estimated chance to transfer, as a percent. It is worked
                    ' out only for scholarship players who have not transferred and whose InjuryID
                    ' is not 56.
                    transfernum = 0
                    ' Low GPA counts only at teams with Academics of 4 or more: 1.9 gives 50, 1.8
                    ' gives 75 and 1.7 or lower gives 100.
                    If tempplayer.GPA < 2 Then
                        If TeamList.Item(tempplayer.TeamID).Academics >= 4 Then
                            If tempplayer.GPA = 1.9 Then
                                transfernum = 50
                            ElseIf tempplayer.GPA = 1.8 Then
                                transfernum = 75
                            ElseIf tempplayer.GPA <= 1.7 Then
                                transfernum = 100
                            End If
                        End If
                    End If
                    ' Attitude tiers raise transfernum to a floor and never lower it. Example:
                    ' AttitudeC 35 with AttitudeT 80 misses the first three tiers and meets
                    ' "AttitudeC <= 40", so the estimate becomes at least 60.
                    If tempplayer.AttitudeC <= 10 Or tempplayer.AttitudeT <= 10 Then
                        transfernum = 100
                    ElseIf tempplayer.AttitudeC <= 20 Or (tempplayer.AttitudeT <= 20 And tempplayer.AttitudeC <= 50) Then
                        If transfernum < 85 Then transfernum = 85
                    ElseIf tempplayer.AttitudeC <= 30 Or (tempplayer.AttitudeT <= 30 And tempplayer.AttitudeC <= 60) Then
                        If transfernum < 75 Then transfernum = 75
                    ElseIf tempplayer.AttitudeC <= 40 Or (tempplayer.AttitudeT <= 40 And tempplayer.AttitudeC <= 60) Then
                        If transfernum < 60 Then transfernum = 60
                    ElseIf tempplayer.AttitudeC <= 50 Or (tempplayer.AttitudeT < 50 And tempplayer.AttitudeC <= 60) Then
                        If League.UseTransferPortal = True Then
                            If transfernum < 50 Then transfernum = 50
                        End If
                    End If
                    ' With the transfer portal on, a player below his position's best returning
                    ' Credits is at least 30. The top player at a position never meets this check,
                    ' because his own Credits set that maximum.
                    If League.UseTransferPortal = True Then
                        If tempplayer.Credits < iBestCR(tempplayer.Position) Then
                            If transfernum < 30 Then transfernum = 30
                        End If
                        ' At teams whose current plus historical prestige is under 50, a
                        ' productive player (20 or more PPG, or 1000 or more Credits) is at least
                        ' 50.
                        If TeamList.Item(tempplayer.TeamID).CurrentPrestige + TeamList.Item(tempplayer.TeamID).HistoricalPrestige < 50 Then
                            prospectiveval = Int(((tempplayer.GetScoring(2) - 30) / 70) * 30 + ((tempplayer.GetPassing(2) - 30) / 70) * 11 + ((tempplayer.GetOReb(2) - 30) / 70) * 4.5 + ((tempplayer.GetDReb(2) - 30) / 70) * 11 + ((tempplayer.GetBlock(2) - 30) / 70) * 3.5 + ((tempplayer.GetSteal(2) - 30) / 70) * 2.5 - ((tempplayer.GetScoring(2) / 20) + 2.3))
                            prospectiveval = Int(prospectiveval * 82)
                            If tempplayer.GetDefender(2) >= 85 Then
                                prospectiveval = Int(prospectiveval + 200 + ((tempplayer.GetDefender(2) - 85) * 15))
                            End If

                            If CurrentStatsList.Item(TaskPlayer(x)).PPG >= 20 Or tempplayer.Credits >= 1000 Then
                                If transfernum < 50 Then transfernum = 50
                            End If
                        End If
                    End If
                Else
                    ' Players outside the estimate (walk-ons, transferred players, InjuryID 56)
                    ' are shown as unlikely to transfer.
                    transfernum = 0
                End If

                tempHTML = tempHTML & "<div class='ui column' style='margin-top:-10px'>"
                ' Labels group the value into bands. Example: 30 shows "50% Chance", 75 shows "75%
                ' Chance", and 100 shows Planning To Transfer. Declared players show Entering
                ' Draft whatever the estimate.
                If tempplayer.Declaring = True Then
                    tempHTML = tempHTML & "<div class='ui black inverted fluid label'>Entering Draft</div>"
                Else
                    If transfernum = 0 Then
                        tempHTML = tempHTML & "<div class='ui green inverted fluid label'>Unlikely To Transfer</div>"
                    ElseIf transfernum <= 25 Then
                        tempHTML = tempHTML & "<div class='ui olive inverted fluid label'>Less than 25% Chance To Transfer</div>"
                    ElseIf transfernum <= 50 Then
                        tempHTML = tempHTML & "<div class='ui yellow inverted fluid label'>50% Chance To Transfer</div>"
                    ElseIf transfernum < 100 Then
                        tempHTML = tempHTML & "<div class='ui orange inverted fluid label'>" & transfernum & "% Chance To Transfer</div>"
                    ElseIf transfernum >= 100 Then
                        tempHTML = tempHTML & "<div class='ui red inverted fluid label'>Planning To Transfer</div>"
                    End If
                End If
                tempHTML = tempHTML & "</div>"

                tempHTML = tempHTML & "<div class='ui column' style='margin-top:-15px'>"
                ' The element ids carry the slot number x. That matches the vbPitch functions
                ' called below and the iSpot value that loadUpdatePitch receives.
                tempHTML = tempHTML & "<div class='ui tiny selection inverted dropdown' id='instructselect" & x & "' style='background-color: #1F2125; width:300px'>"
                tempHTML = tempHTML & "<input type='hidden' name='selectedinstruct" & x & "'>"
                tempHTML = tempHTML & "<i class='dropdown icon'></i>"
                tempHTML = tempHTML & "<div class='default text'>Select Choice</div>"
                tempHTML = tempHTML & "<div id='ddselectinstruct" & x & "' class='menu'>"
                ' The data-value codes 0 to 4 are the TaskID values that EvaluatePitches branches
                ' on.
                tempHTML = tempHTML & "<div class='item' data-value='0'>No Selection</div>"
                tempHTML = tempHTML & "<div class='item' data-value='1'>Suggest Undeclaring For Draft</div>"
                tempHTML = tempHTML & "<div class='item' data-value='2'>Try To Improve Coach Relationship</div>"
                tempHTML = tempHTML & "<div class='item' data-value='3'>Try To Improve Team Relationship</div>"
                tempHTML = tempHTML & "<div class='item' data-value='4'>Ask To Change Primary Position</div>"
                tempHTML = tempHTML & "</div>"
                tempHTML = tempHTML & "</div>"
                tempHTML = tempHTML & "</div>"
            End If
            tempplayer = Nothing
        Next

        ' Recruits committed to the loaded team are listed under the players, with a star score
        ' but no tasks.
        Dim numofrecruits = RecruitList.Count
        Dim recruitscore As Integer
        For x = 1 To numofrecruits
            Dim temprec As clsRecruit = RecruitList.Item(x)
            If temprec.CommittedTeam = League.TeamLoaded Then
                ' The rank from GetWSSNRank(1) maps to a star score. Example: rank 100 falls in 26
                ' to 125, giving 8. A rank of 0 or above 1800 gives 0.
                If temprec.GetWSSNRank(1) > 0 And temprec.GetWSSNRank(1) <= 25 Then
                    recruitscore = 10
                ElseIf temprec.GetWSSNRank(1) > 25 And temprec.GetWSSNRank(1) <= 125 Then
                    recruitscore = 8
                ElseIf temprec.GetWSSNRank(1) > 125 And temprec.GetWSSNRank(1) <= 400 Then
                    recruitscore = 6
                ElseIf temprec.GetWSSNRank(1) > 400 And temprec.GetWSSNRank(1) <= 800 Then
                    recruitscore = 4
                ElseIf temprec.GetWSSNRank(1) > 800 And temprec.GetWSSNRank(1) <= 1800 Then
                    recruitscore = 2
                Else
                    recruitscore = 0
                End If

                tempHTML = tempHTML & "<div class='ui column' style='margin-top:-10px'>"
                tempHTML = tempHTML & "<div class='ui fluid label' style='color:white; background-color:" & sColor & "'><a recruitID=" & temprec.RecruitID & " class='recruit-link'>" & ConvertPosition(temprec.Position) & " " & temprec.GetFirstName & " " & temprec.GetLastName & " [RECRUIT]&nbsp;&nbsp;&nbsp;" & GetRatingTinyStarCode(recruitscore) & "</a></div>"
                tempHTML = tempHTML & "</div>"
                ' Three empty columns keep each recruit row four columns wide, matching the player
                ' rows.
                tempHTML = tempHTML & "<div class='ui column'>"
                tempHTML = tempHTML & "</div>"
                tempHTML = tempHTML & "<div class='ui column'>"
                tempHTML = tempHTML & "</div>"
                tempHTML = tempHTML & "<div class='ui column'>"
                tempHTML = tempHTML & "</div>"
            End If
            temprec = Nothing
        Next

        ' The whole grid is written in one call. Dropdowns exist only after this, so the script
        ' calls must come next.
        Call g_webUI.html("#playerarea", tempHTML)
        For x = 1 To 15
            If TaskPlayer(x) > 0 Then
                ' Each filled slot's dropdown is set back to its saved TaskID, so choices survive
                ' a page reload.
                Call g_webUI.executeJavaScript("vbPitch" & x & "('" & TaskID(x) & "')")
            End If
        Next
        ' Called once after all slots are restored, as the last step of building the grid.
        Call g_webUI.executeJavaScript("vbPitchReady()")
    End Sub

    ''' <summary>
    ''' Saves one dropdown choice. iSpot is the slot number and iVal the data-value 0 to 4 that
    ''' EvaluatePitches reads later.
    ''' </summary>
    Public Function loadUpdatePitch(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim choicespot As Integer
        Dim choiceval As Integer

        choicespot = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iSpot"))
        choiceval = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iVal"))

        ' The choice is only stored here. No effect happens until loadAdvance runs
        ' EvaluatePitches.
        TaskID(choicespot) = choiceval

        Return Nothing
    End Function

    ''' <summary>
    ''' Board option 1. loadBoard2 and loadBoard3 follow the same pattern with their own code and
    ''' element.
    ''' </summary>
    Public Function loadBoard1(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim newHTML As String

        ' Greying all three options first keeps only one option highlighted at a time.
        Call ResetIcons()
        BoardChoice = 1
        newHTML = "<i class='school icon' style='color:white'></i>"
        newHTML = newHTML & "<div class='content' style='color:white'>"
        newHTML = newHTML & "Upgrade Facilities"
        newHTML = newHTML & "</div>"
        webui.html("#boardfacilities", newHTML)

        Return Nothing
    End Function

    Public Function loadBoard2(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim newHTML As String

        Call ResetIcons()
        BoardChoice = 2
        newHTML = "<i class='money bill icon' style='color:white'></i>"
        newHTML = newHTML & "<div class='content' style='color:white'>"
        newHTML = newHTML & "Increase Budget"
        newHTML = newHTML & "</div>"
        webui.html("#boardbudget", newHTML)

        Return Nothing
    End Function

    Public Function loadBoard3(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim newHTML As String

        Call ResetIcons()
        BoardChoice = 3
        newHTML = "<i class='clock icon' style='color:white'></i>"
        newHTML = newHTML & "<div class='content' style='color:white'>"
        newHTML = newHTML & "More Time"
        newHTML = newHTML & "</div>"
        webui.html("#boardtime", newHTML)

        Return Nothing
    End Function

    ''' <summary>
    ''' Repaints all three board options in grey #444444. It uses g_webUI rather than a passed-in
    ''' WebUI, so it works from any caller.
    ''' </summary>
    Private Sub ResetIcons()
        Dim newHTML As String

        newHTML = "<i class='school icon' style='color:#444444'></i>"
        newHTML = newHTML & "<div class='content' style='color:#444444'>"
        newHTML = newHTML & "Upgrade Facilities"
        newHTML = newHTML & "</div>"
        g_webUI.html("#boardfacilities", newHTML)

        newHTML = "<i class='money bill icon' style='color:#444444'></i>"
        newHTML = newHTML & "<div class='content' style='color:#444444'>"
        newHTML = newHTML & "Increase Budget"
        newHTML = newHTML & "</div>"
        g_webUI.html("#boardbudget", newHTML)

        newHTML = "<i class='clock icon' style='color:#444444'></i>"
        newHTML = newHTML & "<div class='content' style='color:#444444'>"
        newHTML = newHTML & "More Time"
        newHTML = newHTML & "</div>"
        g_webUI.html("#boardtime", newHTML)
    End Sub
End Class
