' Maps the league's current day number (League.GameDate) to screen decisions: whether the advance
' button is offered, whether play/sim is offered, how many alerts are shown and the HTML text of
' those alerts. It also turns tournament codes into names and HTML img tags at four sizes, turns
' goal codes into text, draws jersey numbers and picks a random state from a team's region. All
' functions read shared globals (League, ScheduleList, ConferenceList, TeamList, PlayerList,
' CoachList) and change none of them. GetAlertCount and GetAlerts test days in the same order, so
' each count equals the number of bell icons in the matching text.
Imports Steamworks

Partial Module ModGlobals
    Public Function GetAdvance() As Boolean
        ' A multiplayer league with a coach loaded gets a shorter list of advance days than other
        ' games. Any other case, including a CoachLoaded of 0 or below, uses the long list in the
        ' Else branch.
        If League.IsMPLeague = True And League.CoachLoaded > 0 Then
            If League.GameDate = 1 Or League.GameDate = 22 Or League.GameDate = 26 Or League.GameDate = 29 _
               Or League.GameDate = 33 Or League.GameDate = 36 Or League.GameDate = 40 Or League.GameDate = 43 _
               Or League.GameDate = 47 Or League.GameDate = 50 Or League.GameDate = 53 Or League.GameDate = 56 _
               Or League.GameDate = 141 _
               Or League.GameDate = 339 Or League.GameDate = 344 Or League.GameDate = 351 Or League.GameDate = 358 Then
                GetAdvance = True
            Else
                GetAdvance = False
            End If
            ' A loaded coach with no team (TeamID 0) gets no advance button on day 358, even
            ' though 358 is in the list above.
            If League.GameDate = 358 And CoachList.Item(League.CoachLoaded).TeamID = 0 Then
                GetAdvance = False
            End If
        Else
            ' Covers single-player games and multiplayer games with no coach loaded; day 316 is in
            ' this list but may be turned off again by the tournament check below.
            If League.GameDate = 1 Or League.GameDate = 22 Or League.GameDate = 26 Or League.GameDate = 29 _
            Or League.GameDate = 33 Or League.GameDate = 36 Or League.GameDate = 40 Or League.GameDate = 43 _
            Or League.GameDate = 47 Or League.GameDate = 50 Or League.GameDate = 53 Or League.GameDate = 56 Or League.GameDate = 57 _
            Or League.GameDate = 65 Or League.GameDate = 68 Or League.GameDate = 70 Or League.GameDate = 72 _
            Or League.GameDate = 75 Or League.GameDate = 77 Or League.GameDate = 78 Or League.GameDate = 86 Or League.GameDate = 89 _
            Or League.GameDate = 91 Or League.GameDate = 92 _
            Or League.GameDate = 99 Or League.GameDate = 106 Or League.GameDate = 113 Or League.GameDate = 120 Or League.GameDate = 127 _
            Or League.GameDate = 134 Or League.GameDate = 141 Or League.GameDate = 148 Or League.GameDate = 155 Or League.GameDate = 162 _
            Or League.GameDate = 169 Or League.GameDate = 176 Or League.GameDate = 183 Or League.GameDate = 190 Or League.GameDate = 316 _
            Or League.GameDate = 339 Or League.GameDate = 344 Or League.GameDate = 351 Or League.GameDate = 358 Or League.GameDate = 365 Then
                GetAdvance = True
            Else
                GetAdvance = False
            End If
            ' For a multiplayer league with CoachLoaded 0, day 358 is forced to True here
            ' regardless of the list above.
            If League.IsMPLeague = True And League.CoachLoaded = 0 And League.GameDate = 358 Then GetAdvance = True
        End If
        'do not advance if ncaa tournament has not been played
        If League.GameDate = 316 Then
            ' Starts as True, so an empty ScheduleList(120) counts as played and does not block
            ' the advance.
            Dim bPlayed As Boolean = True
            For i As Integer = 1 To ScheduleList(120).Count
                ' A game counts as unplayed while its VisitorScore is still 0, so a single game
                ' not yet scored is enough to hold the day.
                If ScheduleList(120).Item(i).VisitorScore = 0 Then bPlayed = False
            Next i

            If bPlayed = False Then GetAdvance = False
        End If
    End Function

    ''' <summary>
    ''' Offers play/sim on days 191 through 339. For example, day 200 gives True and days 190 and
    ''' 340 give False.
    ''' </summary>
    Public Function GetPlaySim() As Boolean
        If League.GameDate > 190 And League.GameDate < 340 Then
            GetPlaySim = True
        Else
            GetPlaySim = False
        End If
        'do not show play sim button if ncaa tournament has been played
        If League.GameDate = 316 Then
            Dim bPlayed As Boolean = True
            For i As Integer = 1 To ScheduleList(120).Count
                If ScheduleList(120).Item(i).VisitorScore = 0 Then bPlayed = False
            Next i

            If bPlayed = True Then GetPlaySim = False
        End If
    End Function

    ''' <summary>
    ''' The ElseIf order matters: the single-alert recruiting and camp days are tested before the
    ''' catch-all "&lt;= 190" branch. Day 99 therefore gives 1, while an unlisted day such as 100
    ''' falls through to 2. Days after 190 that are not listed keep the starting value of 0.
    ''' </summary>
    Public Function GetAlertCount() As Integer
        GetAlertCount = 0
        If League.GameDate = 1 Then
            ' Each count here must match the number of bell-icon sections that GetAlerts builds
            ' for the same day; keep the two functions in step when adding days.
            GetAlertCount = 1
        ElseIf League.GameDate = 56 Then
            GetAlertCount = 2
        ElseIf League.GameDate = 57 Then
            GetAlertCount = 2
        ElseIf League.GameDate = 70 Or League.GameDate = 77 Or League.GameDate = 78 _
               Or League.GameDate = 91 Or League.GameDate = 92 _
               Or League.GameDate = 99 Or League.GameDate = 106 Or League.GameDate = 113 Or League.GameDate = 120 _
               Or League.GameDate = 127 Or League.GameDate = 134 Or League.GameDate = 148 Then
            GetAlertCount = 1
        ElseIf League.GameDate = 65 Or League.GameDate = 68 Or League.GameDate = 72 _
               Or League.GameDate = 75 Or League.GameDate = 86 Or League.GameDate = 89 Then
            GetAlertCount = 1
        ElseIf League.GameDate = 141 Then
            GetAlertCount = 1
        ElseIf League.GameDate <= 190 Then
            ' Catches every day up to 190 not matched above, including 0 and negative values, and
            ' matches the two-section practice alert.
            GetAlertCount = 2
        ElseIf League.GameDate = 316 Then
            ' A multiplayer league gets 0 here, which matches GetAlerts leaving its default text
            ' on day 316.
            If League.IsMPLeague = False Then GetAlertCount = 1
        ElseIf League.GameDate = 339 Then
            GetAlertCount = 1
        ElseIf League.GameDate = 344 Then
            GetAlertCount = 1
        ElseIf League.GameDate = 351 Then
            GetAlertCount = 1
        ElseIf League.GameDate = 358 Then
            GetAlertCount = 2
        ElseIf League.GameDate = 365 Then
            GetAlertCount = 1
        End If
    End Function
    ''' <summary>
    ''' Returns an HTML fragment (bell icon tags, &lt;br&gt;, &lt;b&gt; and a link) rather than
    ''' plain text, so the caller must render it as markup. Days with no branch keep the default
    ''' sentence.
    ''' </summary>
    Public Function GetAlerts() As String
        GetAlerts = "No alerts at this time."
        If League.GameDate = 1 Then
            ' first back to school day
            GetAlerts = "<i class='bell red icon'></i>If you are employed as a head coach you will allocate your annual budget today." _
                & "<br><br>Click the button to make your choices and advance the game or the game will automatically advance" _
                & " if you are not a head coach or have turned on AI control for the offseason tasks."
        ElseIf League.GameDate = 56 Then
            ' first summer camp day
            GetAlerts = "<i class='bell red icon'></i>If you are employed as a head coach today you will make your travel plans to" _
                & " attend any summer camps you wish.<br><br>Click the button to schedule your plans and advance the game or the " _
                & "game will automatically advance if you are not a head coach or have turned on AI control for the offseason tasks."
            ' The second paragraph is appended after two <br> tags, which gives day 56 the two
            ' alerts counted by GetAlertCount.
            GetAlerts = GetAlerts & "<br><br><i class='bell red icon'></i>Did you know you can skip ahead right to the scheduling phase, " _
                & "the start of practice or even the start of the season? Check your email box for the option to do so but note this ability" _
                & " is only available today. If you proceed past this stage you will proceed through the summer as usual."
        ElseIf League.GameDate = 57 Then
            ' 2nd summer camp
            GetAlerts = "<i class='bell red icon'></i>Recruiting opens today! To recruit players click the RECRUIT PLAYERS" _
                & " link in the left side menu. When you are finished with your recruiting tasks for the week click" _
                & " the advance button to advance the game."
            ' Appending a second bell section keeps day 57 at the count of 2 that GetAlertCount
            ' returns.
            GetAlerts = GetAlerts & "<br><br><i class='bell red icon'></i>Whether you are new to the game or a long time player " _
                & "recruiting has beeen given quite a change now. Nearly all of your recruiting options can be done on the " _
                & "recruiting screen. See the help button on the recruiting screen for some helpful tips and shortcuts."
        ElseIf League.GameDate = 70 Or League.GameDate = 77 Or League.GameDate = 78 _
               Or League.GameDate = 91 Or League.GameDate = 92 _
               Or League.GameDate = 99 Or League.GameDate = 106 Or League.GameDate = 113 Or League.GameDate = 120 _
               Or League.GameDate = 127 Or League.GameDate = 134 Or League.GameDate = 148 Then
            ' This day list must stay identical to the matching branch in GetAlertCount, or the
            ' count and the text will disagree.
            GetAlerts = "<i class='bell red icon'></i>Recruiting is taking place today. To recruit players click the RECRUIT PLAYERS" _
                & " link in the left side menu. When you are finished with your recruiting tasks for the week click" _
                & " the advance button to advance the game."
        ElseIf League.GameDate = 65 Or League.GameDate = 68 Or League.GameDate = 72 _
               Or League.GameDate = 75 Or League.GameDate = 86 Or League.GameDate = 89 Then
            ' Same six camp days as the matching branch in GetAlertCount, so those days are
            ' counted as one alert.
            GetAlerts = "<i class='bell red icon'></i>Today a summer camp is taking place. Be sure to check your email after " _
                & "the camp for results and notes if you attended the camp. Click the advance button to advance the game."
        ElseIf League.GameDate = 141 Then
            GetAlerts = "<i class='bell red icon'></i>Your schedule has been created for this upcoming season. You cannot change the conference " _
                & "schedule or any pre-season tournaments but you can change your non-conference schedule. Click the button to go to the " _
                & "scheduling page. You will advance to the next stage of the season from that page."
        ElseIf League.GameDate <= 190 Then
            ' Reached for any day up to 190 not matched earlier, so practice days such as 150 get
            ' this text plus the recruiting reminder below.
            GetAlerts = "<i class='bell red icon'></i>Practice is now underway for your team. Click the PRACTICE PLAN link in the " _
                & "left side menu to set your practice plans. It is important your team is spending time on the sets you want to run" _
                & " so they will gain proficiency with them and will be more successful using them."
            GetAlerts = GetAlerts & "<br><br><i class='bell red icon'></i>Do not forget recruiting is also still going on during this " _
                & "time so make your recruiting decisions and practice plan choices <b>before</b> clicking the advance button."
        ElseIf League.GameDate = 316 Then
            ' In a multiplayer league this leaves the default "No alerts" text, in step with the 0
            ' count from GetAlertCount.
            If League.IsMPLeague = False Then GetAlerts = "<i class='bell red icon'></i>The brackets are set! Click the button to go to the selection show. You can watch the show for a " _
                & "game by game breakdown or skip the show and continue with the season."
        ElseIf League.GameDate = 339 Then
            ' The only alert with a link; it points to dayschedule.html, so that page must exist
            ' beside the one showing this text.
            GetAlerts = "<i class='bell red icon'></i>The award winners for this season have been selected. Click the button to view the winners." _
                & " You can also <a href='dayschedule.html'> click here </a> to go to the schedule and find a recap of the tournament scores and stat " _
                & "leaders if you wish to do so."
        ElseIf League.GameDate = 344 Then
            GetAlerts = "<i class='bell red icon'></i>Today schools are looking to hire their head coaches. Click the button to go to the job opening screen."
            ' GameType 1 selects the wording that describes sandbox mode; every other game type
            ' gets the wording about applying for jobs.
            If League.GameType <> 1 Then
                GetAlerts = GetAlerts & "You can attempt to get a new coaching job by selecting a school and clicking the apply button. When you are finished " _
                    & "applying for jobs or satisfied with the one you have click the advance button on that screen to move to the next stage of the season."
            Else
                GetAlerts = GetAlerts & "Because you are playing in sandbox mode you can change to any coaching job you want by selecting a school and clicking the apply button. When you are finished " _
                    & "applying for a job or satisfied with the one you have click the advance button on that screen to move to the next stage of the season."
            End If
        ElseIf League.GameDate = 351 Then
            GetAlerts = "<i class='bell red icon'></i>Today schools are looking to hire their assistant coaches. Click the button to go to the staff hiring screen." _
                & " After you have made your offers click the run day button to process a day of offers. When your staff is full click the advance button on that screen" _
                & " to move to the next stage of the season."
        ElseIf League.GameDate = 358 Then
            GetAlerts = "<i class='bell red icon'></i>Today is your opportunity to petition the board members for an improvement in facilities, a larger budget or for more time" _
                & " if you are in danger of losing your job as well as offer some final comments or instructions to the players."
            ' The second section brings day 358 to the two alerts counted by GetAlertCount.
            GetAlerts = GetAlerts & "<br><br><i class='bell red icon'></i>Click the button to proceed to these tasks. You will receive an email with the board's decision after the day is over."
        ElseIf League.GameDate = 365 Then
            GetAlerts = "<i class='bell red icon'></i>Today is the final day of the game year. Click the advance button to continue to next season."
        End If
    End Function
    ''' <summary>
    ''' Tournament codes are split into ranges. Codes 19 and below (0 and negatives included) come
    ''' from League.GetTournName, 90 to 93 are the four named league tournaments, other codes below
    ''' 100 are conference tournaments, 100 has a fixed name, and any higher code gives a single
    ''' space.
    ''' </summary>
    Public Function ShowTournamentName(ByVal iTourn As Integer) As String
        If iTourn <= 19 Then
            ShowTournamentName = League.GetTournName(iTourn)
        ElseIf iTourn = 90 Then
            ShowTournamentName = League.GetMainTourn & " Tournament"
        ElseIf iTourn = 91 Then
            ShowTournamentName = League.GetSecondTourn & " Tournament"
        ElseIf iTourn = 92 Then
            ShowTournamentName = League.GetThirdTourn & " Tournament"
        ElseIf iTourn = 93 Then
            ShowTournamentName = League.GetFourthTourn & " Tournament"
        ElseIf iTourn < 100 Then
            ' Conference tournaments are offset by 19, so code 25 reads ConferenceList item 6.
            ' Codes 94 to 99 also land here and map to items 75 to 80.
            ShowTournamentName = ConferenceList.Item(iTourn - 19).GetConfAbbrev & " Tournament"
        ElseIf iTourn = 100 Then
            ShowTournamentName = "Bracket Breaker Sunday"
        Else
            ShowTournamentName = " "
        End If
    End Function

    Public Function GetTournamentTinyLogo(ByVal iTourn As Integer) As String
        If iTourn <= 19 Then
            GetTournamentTinyLogo = "<img height=15 width=15 src=disk://graphics/logos/assn/" & League.GetTournLogo(iTourn) & ">"
        ElseIf iTourn = 90 Then
            GetTournamentTinyLogo = "<img height=15 width=15 src=disk://graphics/logos/assn/main.png>"
        ElseIf iTourn = 91 Then
            GetTournamentTinyLogo = "<img height=15 width=15 src=disk://graphics/logos/assn/second.png>"
        ElseIf iTourn = 92 Then
            GetTournamentTinyLogo = "<img height=15 width=15 src=disk://graphics/logos/assn/third.png>"
        ElseIf iTourn = 93 Then
            GetTournamentTinyLogo = "<img height=15 width=15 src=disk://graphics/logos/assn/fourth.png>"
        ElseIf iTourn < 100 Then
            ' The logo file comes from the conference's GetLogoPath, using the same minus 19
            ' offset as ShowTournamentName.
            GetTournamentTinyLogo = "<img height=15 width=15 src=disk://graphics/logos/assn/" & ConferenceList.Item(iTourn - 19).GetLogoPath & ">"
        Else
            GetTournamentTinyLogo = " "
        End If
    End Function
    ''' <summary>
    ''' Same code scheme as GetTournamentTinyLogo, but the image is sized 20 by 20. Codes 100 and
    ''' above give a single space.
    ''' </summary>
    Public Function GetTournamentSmallLogo(ByVal iTourn As Integer) As String
        If iTourn <= 19 Then
            GetTournamentSmallLogo = "<img height=20 width=20 src=disk://graphics/logos/assn/" & League.GetTournLogo(iTourn) & ">"
        ElseIf iTourn = 90 Then
            GetTournamentSmallLogo = "<img height=20 width=20 src=disk://graphics/logos/assn/main.png>"
        ElseIf iTourn = 91 Then
            GetTournamentSmallLogo = "<img height=20 width=20 src=disk://graphics/logos/assn/second.png>"
        ElseIf iTourn = 92 Then
            GetTournamentSmallLogo = "<img height=20 width=20 src=disk://graphics/logos/assn/third.png>"
        ElseIf iTourn = 93 Then
            GetTournamentSmallLogo = "<img height=20 width=20 src=disk://graphics/logos/assn/fourth.png>"
        ElseIf iTourn < 100 Then
            GetTournamentSmallLogo = "<img height=20 width=20 src=disk://graphics/logos/assn/" & ConferenceList.Item(iTourn - 19).GetLogoPath & ">"
        Else
            GetTournamentSmallLogo = " "
        End If
    End Function
    ''' <summary>
    ''' Same code scheme as GetTournamentTinyLogo, but the image is sized 40 by 40. Codes 100 and
    ''' above give a single space.
    ''' </summary>
    Public Function GetTournamentMedLogo(ByVal iTourn As Integer) As String
        If iTourn <= 19 Then
            GetTournamentMedLogo = "<img height=40 width=40 src=disk://graphics/logos/assn/" & League.GetTournLogo(iTourn) & ">"
        ElseIf iTourn = 90 Then
            GetTournamentMedLogo = "<img height=40 width=40 src=disk://graphics/logos/assn/main.png>"
        ElseIf iTourn = 91 Then
            GetTournamentMedLogo = "<img height=40 width=40 src=disk://graphics/logos/assn/second.png>"
        ElseIf iTourn = 92 Then
            GetTournamentMedLogo = "<img height=40 width=40 src=disk://graphics/logos/assn/third.png>"
        ElseIf iTourn = 93 Then
            GetTournamentMedLogo = "<img height=40 width=40 src=disk://graphics/logos/assn/fourth.png>"
        ElseIf iTourn < 100 Then
            GetTournamentMedLogo = "<img height=40 width=40 src=disk://graphics/logos/assn/" & ConferenceList.Item(iTourn - 19).GetLogoPath & ">"
        Else
            GetTournamentMedLogo = " "
        End If
    End Function
    ''' <summary>
    ''' Same code scheme as GetTournamentTinyLogo, but the image is sized 200 by 200. Codes 100 and
    ''' above give a single space.
    ''' </summary>
    Public Function GetTournamentLgLogo(ByVal iTourn As Integer) As String
        If iTourn <= 19 Then
            GetTournamentLgLogo = "<img height=200 width=200 src=disk://graphics/logos/assn/" & League.GetTournLogo(iTourn) & ">"
        ElseIf iTourn = 90 Then
            GetTournamentLgLogo = "<img height=200 width=200 src=disk://graphics/logos/assn/main.png>"
        ElseIf iTourn = 91 Then
            GetTournamentLgLogo = "<img height=200 width=200 src=disk://graphics/logos/assn/second.png>"
        ElseIf iTourn = 92 Then
            GetTournamentLgLogo = "<img height=200 width=200 src=disk://graphics/logos/assn/third.png>"
        ElseIf iTourn = 93 Then
            GetTournamentLgLogo = "<img height=200 width=200 src=disk://graphics/logos/assn/fourth.png>"
        ElseIf iTourn < 100 Then
            GetTournamentLgLogo = "<img height=200 width=200 src=disk://graphics/logos/assn/" & ConferenceList.Item(iTourn - 19).GetLogoPath & ">"
        Else
            GetTournamentLgLogo = " "
        End If
    End Function
    ''' <summary>
    ''' Turns goal codes 1 through 22 into display text. Codes 2 to 5 insert the league's own
    ''' tournament names and round labels, and any code outside 1 to 22 returns a single space.
    ''' </summary>
    Public Function ShowGoal(ByVal intGoal As Integer) As String
        If intGoal = 1 Then
            ShowGoal = "Win National Championship"
        ElseIf intGoal = 2 Then
            ShowGoal = "Reach " & League.GetMainTourn & " " & League.GetMainTourn4
        ElseIf intGoal = 3 Then
            ShowGoal = "Reach " & League.GetMainTourn & " " & League.GetMainTourn16
        ElseIf intGoal = 4 Then
            ShowGoal = "Qualify for " & League.GetMainTourn & " Tournament"
        ElseIf intGoal = 5 Then
            ShowGoal = "Qualify for " & League.GetSecondTourn & " Tournament"
        ElseIf intGoal = 6 Then
            ShowGoal = "Win Conference Tournament"
        ElseIf intGoal = 7 Then
            ShowGoal = "Finish 1st in Conference"
        ElseIf intGoal = 8 Then
            ShowGoal = "Finish in Top 3 of Conference"
        ElseIf intGoal = 9 Then
            ShowGoal = "Finish in Top Half of Conference"
        ElseIf intGoal = 10 Then
            ShowGoal = "Don't Finish Last in Conference"
        ElseIf intGoal = 11 Then
            ShowGoal = "Win 20+ Games"
        ElseIf intGoal = 12 Then
            ShowGoal = "Win 15+ Games"
        ElseIf intGoal = 13 Then
            ShowGoal = "Finish Above .500"
        ElseIf intGoal = 14 Then
            ShowGoal = "Win 10+ Games"
        ElseIf intGoal = 15 Then
            ShowGoal = "No Academic Ineligibility"
        ElseIf intGoal = 16 Then
            ShowGoal = "Improve School Prestige"
        ElseIf intGoal = 17 Then
            ShowGoal = "Maintain School Prestige"
        ElseIf intGoal = 18 Then
            ShowGoal = "Sign 5 Star Recruit"
        ElseIf intGoal = 19 Then
            ShowGoal = "Sign 4 Star Recruit"
        ElseIf intGoal = 20 Then
            ShowGoal = "Finish Ranked in Top 10"
        ElseIf intGoal = 21 Then
            ShowGoal = "Finish Ranked in Top 25"
        ElseIf intGoal = 22 Then
            ShowGoal = "Enforce Discipline"
        Else
            ShowGoal = " "
        End If
    End Function
    ''' <summary>
    ''' Draws candidate numbers until one is not worn by any player in the team's 15 current roster
    ''' slots. The loop has no other exit, so the team must leave at least one reachable number
    ''' free.
    ''' </summary>
    Public Function MakeJerseyNumber(ByVal iTeam As Integer, ByVal iPos As Integer) As Integer
        Dim iNum As Integer = 0
        Dim bOkNum As Boolean = False
        While bOkNum = False
            ' About three draws in four use a tens digit chosen by position group, and the rest
            ' take any tens digit from RandomRange(0, 5).
            If RandomRange(1, 100) <= 75 Then
                If iPos <= 2 Then
                    ' The number is a tens digit times 10 plus a units digit from RandomRange(0,
                    ' 5). For example, a tens draw of 1 and a units draw of 3 gives 13.
                    iNum = RandomRange(0, 2) * 10 + RandomRange(0, 5)
                ElseIf iPos <= 4 Then
                    iNum = RandomRange(2, 4) * 10 + RandomRange(0, 5)
                Else
                    iNum = RandomRange(4, 5) * 10 + RandomRange(0, 5)
                End If
            Else
                iNum = RandomRange(0, 5) * 10 + RandomRange(0, 5)
            End If
            ' 0 is turned into 1, so 0 is never returned and a draw of 0 adds weight to 1.
            If iNum = 0 Then iNum = 1
            ' Assumes the number is free, then clears the flag if a filled slot already uses it,
            ' which sends the loop round for another draw.
            bOkNum = True
            For i As Integer = 1 To 15
                ' A slot value of 0 marks an empty roster place and is skipped; any other value is
                ' used as a PlayerList index.
                If TeamList.Item(iTeam).GetCurrentPlayers(i) > 0 Then
                    If PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(i)).JerseyNum = iNum Then bOkNum = False
                End If
            Next i
        End While
        MakeJerseyNumber = iNum
    End Function
    ''' <summary>
    ''' Picks a random state code from the region that GetRegionByGroup returns for the team's own
    ''' state, so the result is often not the team's home state. Each region draws one index with
    ''' RandomRange over its list size.
    ''' </summary>
    Public Function GetRegionState(ByVal iTeam As Integer) As String
        Dim iReg As Integer = GetRegionByGroup(TeamList.Item(iTeam).GetState)
        Dim iNum As Integer
        ' Regions 1 to 4 have their own lists; any other value from GetRegionByGroup falls through
        ' to the Pacific list at the end.
        If iReg = 1 Then
            ' Northeast
            iNum = RandomRange(1, 14)
            If iNum = 1 Then
                GetRegionState = "CT"
            ElseIf iNum = 2 Then
                GetRegionState = "DE"
            ElseIf iNum = 3 Then
                GetRegionState = "MA"
            ElseIf iNum = 4 Then
                GetRegionState = "MD"
            ElseIf iNum = 5 Then
                GetRegionState = "ME"
            ElseIf iNum = 6 Then
                GetRegionState = "NC"
            ElseIf iNum = 7 Then
                GetRegionState = "NH"
            ElseIf iNum = 8 Then
                GetRegionState = "NJ"
            ElseIf iNum = 9 Then
                GetRegionState = "NY"
            ElseIf iNum = 10 Then
                GetRegionState = "PA"
            ElseIf iNum = 11 Then
                GetRegionState = "RI"
            ElseIf iNum = 12 Then
                GetRegionState = "VA"
            ElseIf iNum = 13 Then
                GetRegionState = "VT"
            ElseIf iNum = 14 Then
                GetRegionState = "WV"
            Else
                ' A single space is returned only if RandomRange gives a value outside 1 to 14;
                ' the same fallback closes each region's list.
                GetRegionState = " "
            End If
        ElseIf iReg = 2 Then
            ' Southeast
            iNum = RandomRange(1, 9)
            If iNum = 1 Then
                GetRegionState = "AL"
            ElseIf iNum = 2 Then
                GetRegionState = "AR"
            ElseIf iNum = 3 Then
                GetRegionState = "GA"
            ElseIf iNum = 4 Then
                GetRegionState = "FL"
            ElseIf iNum = 5 Then
                GetRegionState = "KY"
            ElseIf iNum = 6 Then
                GetRegionState = "LA"
            ElseIf iNum = 7 Then
                GetRegionState = "MS"
            ElseIf iNum = 8 Then
                GetRegionState = "SC"
            ElseIf iNum = 9 Then
                GetRegionState = "TN"
            Else
                GetRegionState = " "
            End If
        ElseIf iReg = 3 Then
            ' Midwest
            iNum = RandomRange(1, 6)
            If iNum = 1 Then
                GetRegionState = "IL"
            ElseIf iNum = 2 Then
                GetRegionState = "IN"
            ElseIf iNum = 3 Then
                GetRegionState = "MI"
            ElseIf iNum = 4 Then
                GetRegionState = "MN"
            ElseIf iNum = 5 Then
                GetRegionState = "OH"
            ElseIf iNum = 6 Then
                GetRegionState = "WI"
            Else
                GetRegionState = " "
            End If
        ElseIf iReg = 4 Then
            ' Plains and Rockies
            iNum = RandomRange(1, 9)
            If iNum = 1 Then
                GetRegionState = "CO"
            ElseIf iNum = 2 Then
                GetRegionState = "IA"
            ElseIf iNum = 3 Then
                GetRegionState = "KS"
            ElseIf iNum = 4 Then
                GetRegionState = "MO"
            ElseIf iNum = 5 Then
                GetRegionState = "ND"
            ElseIf iNum = 6 Then
                GetRegionState = "NE"
            ElseIf iNum = 7 Then
                GetRegionState = "OK"
            ElseIf iNum = 8 Then
                GetRegionState = "SD"
            ElseIf iNum = 9 Then
                GetRegionState = "TX"
            Else
                GetRegionState = " "
            End If
        Else
            'Pacific
            iNum = RandomRange(1, 12)
            If iNum = 1 Then
                GetRegionState = "AK"
            ElseIf iNum = 2 Then
                GetRegionState = "AZ"
            ElseIf iNum = 3 Then
                GetRegionState = "CA"
            ElseIf iNum = 4 Then
                GetRegionState = "ID"
            ElseIf iNum = 5 Then
                GetRegionState = "HI"
            ElseIf iNum = 6 Then
                GetRegionState = "MT"
            ElseIf iNum = 7 Then
                GetRegionState = "NM"
            ElseIf iNum = 8 Then
                GetRegionState = "NV"
            ElseIf iNum = 9 Then
                GetRegionState = "OR"
            ElseIf iNum = 10 Then
                GetRegionState = "UT"
            ElseIf iNum = 11 Then
                GetRegionState = "WA"
            ElseIf iNum = 12 Then
                GetRegionState = "WY"
            Else
                GetRegionState = " "
            End If
        End If
    End Function
End Module
