Imports ElectricUI
Imports ElectricUI.Au.Util
Imports System.Text
Imports System.Threading

''' <summary>
''' Runs a scripted phone call between the user's coach and one of their players, a watched recruit,
''' or the athletic director, and draws each step into fixed elements of the host page. getGroups
''' and loadShowCallers fill the two dropdowns. loadMakeCall stores the chosen caller and group in
''' fields, rings, and hands off to AIAnswerCall, which shows both parties and the first menu of
''' numbered response buttons. Each button click reaches loadResponse, which treats sType,
''' iGroupList, iSubjectList and iChoice as a shared state machine: it chooses the next prompt,
''' changes player, recruit, team and suggestion data, and then either redraws the buttons or ends
''' the call through EndCall and CallTimerEnd. Recruit conversations spend the team's QuestionsLeft
''' budget through UpdateQuestionsLeft.
''' </summary>
Public Class phone
	Implements IPageModal


	''' <summary>
	''' Name of the current dialogue step, such as "playerinstruct1", "player_ok", "instruct_a2",
	''' "recruit_ok" or "schedule1". loadResponse branches on it. Every path that ends a call sets
	''' it back to "", and so does CallTimerEnd.
	''' </summary>
	Dim sType As String
	''' <summary>
	''' Index of the person on the call, set by loadMakeCall. AIAnswerCall and loadResponse use it
	''' directly to index PlayerList or RecruitList, depending on iGroupList. It also keys
	''' RecruitSkills rows and suggestion ownership.
	''' </summary>
	Dim iCallerList As Integer
	''' <summary>
	''' Group of the current call: 0 is a player and 1 is a recruit. Any other value takes the
	''' athletic director branches in AIAnswerCall and loadResponse.
	''' </summary>
	Dim iGroupList As Integer
	''' <summary>
	''' Topic submenu picked on the first answer (1, 2 or 3). It is kept across clicks so that later
	''' answers, once sType has left the opening state, are routed to the same topic's handler.
	''' </summary>
	Dim iSubjectList As Integer
	''' <summary>
	''' Declared with bounds 0 to 3, but only slots 1 to 3 are used, and they hold the answers of
	''' the current topic. For playing style: 1 is the area to do more of, 2 is the area to do less
	''' of, and 3 is the duration (1 to 4, times 7 days). For attitude and grades, 1 is the action
	''' and 3 is the duration. The array is never cleared, so a branch must write a slot before
	''' reading it.
	''' </summary>
	Dim iChoice(3) As Integer

	''' <summary>
	''' The page does nothing when opened from a link, when its host loads, or when the host closes
	''' down.
	''' </summary>
	Public Sub OnShowFromLink(ByVal webui As WebUI, ByVal activePageHandler As IPageHandler, ByVal queryStringParams As System.Collections.Generic.Dictionary(Of String, Object)) Implements IPageModal.OnShowFromLink
	End Sub
	Public Sub OnHostPageLoad(ByVal webui As WebUI, ByVal activePageHandler As IPageHandler) Implements IPageModal.OnHostPageLoad
	End Sub
	Public Sub OnHostPageCloseDown(ByVal webui As WebUI) Implements IPageModal.OnHostPageCloseDown
	End Sub
	''' <summary>
	''' Stops any playing audio when the page is shown. Only a coach whose Level is 1 gets the name
	''' header, the time refresh and the group dropdown; for any other level the page is left as it
	''' was.
	''' </summary>
	Public Sub OnShow(ByVal webui As WebUI, ByVal activePageHandler As IPageHandler, ByVal params As Object) Implements IPageModal.OnShow

		Dim sbScript As New StringBuilder
		Dim sbScript2 As New StringBuilder
		Dim iTeam As Integer
		Dim o As clsCoach

			iTeam = CoachList(UserLoaded).TeamID

			'Initialize Menu options...
			modAudio.StopAllSounds()
			If CoachList(League.CoachLoaded).Level = 1 Then
				g_webUI.html("#username", ("<h2>" & CoachList(League.CoachLoaded).GetFirstName() & " " & CoachList(League.CoachLoaded).GetLastName() & "</h2>"), False)

				' Runs the page's vbLoadTime script. UpdateQuestionsLeft runs the same script
				' after each recruit question is spent.
				webui.executeJavaScript("vbLoadTime()")
				webui.html("#ddselectcallgroup", getGroups(), False)
			End If
	End Sub
	Public Sub OnClose(ByVal webui As WebUI, ByVal activePageHandler As IPageHandler) Implements IPageModal.OnClose

	End Sub

	''' <summary>
	''' Builds the items for the group dropdown. Their data-value numbers (0 players, 1 recruits, 2
	''' athletic director) are the iCG values that loadShowCallers expects and the group numbers
	''' that loadMakeCall stores.
	''' </summary>
	Private Function getGroups()
		Dim sbScript As New System.Text.StringBuilder

		sbScript.Append("<div class='item' data-value='0'>Players</div>")
		sbScript.Append("<div class='item' data-value='1'>Recruits</div>")

		' The athletic director is offered only while the league's GameDate is 123 or less. Past
		' that date only players and recruits can be called.
		If League.GameDate <= 123 Then
			sbScript.Append("<div class='item' data-value='2'>Athletic Director</div>")
		End If


		Return sbScript.ToString()
	End Function

	''' <summary>
	''' Returns a one-entry dictionary whose "timeleft" value is QuestionsLeft as a percentage of
	''' 20, truncated by Int. For example, 15 questions gives Int(15 / 20 * 100) = 75 and 7 gives
	''' 35. It returns 0 when the user has no team or the count has gone negative. Counts above 20
	''' give values over 100.
	''' </summary>
	Function GetTimeLeft()
		Dim dictParams As New Dictionary(Of String, Object)
		Dim iTeam As Integer
		Dim iTime As Integer

		iTeam = CoachList(UserLoaded).TeamID

		If iTeam > 0 Then
			If TeamList(iTeam).QuestionsLeft >= 0 Then
				' The division runs in floating point before Int truncates. For example, 13
				' questions gives 65.0, which becomes 65, and 1 question gives 5.
				iTime = Int(TeamList(iTeam).QuestionsLeft / 20 * 100)
				dictParams.Add("timeleft", iTime)
			Else
				dictParams.Add("timeleft", 0)
			End If
		Else
			dictParams.Add("timeleft", 0)

		End If


		Return dictParams
	End Function

	''' <summary>
	''' Fills the #ddselectcalllist dropdown for the group chosen in getGroups' list. It then runs
	''' vbMakeCall to allow a call or vbNoCall to block one. Every list starts with a -1 "Make
	''' Selection" placeholder. The data-value of each entry is the identifier the page can send
	''' back as the caller.
	''' </summary>
	Public Sub loadShowCallers(iCG As Integer)

		Dim sbScript As New System.Text.StringBuilder
		Dim iSchool As Integer
		Dim iLen As Integer
		Dim iNum As Integer
		Dim bFound As Boolean
		Dim p As clsPlayer
		Dim sSQL As String

		' A TeamID of 0 means the user coach has no team. In that case no list is written, iLen
		' stays 0, and the player and athletic director branches run vbNoCall.
		iSchool = CoachList(UserLoaded).TeamID
		iLen = 0

		'0: Player List
		'1: Recruit list
		'2: Athletic director
		If iCG = 0 Then
			If iSchool > 0 Then
				sbScript.Append("<div Class='item' data-value='-1'><i>Make Selection</i></div>")

				' Player list: one entry for each current roster slot from 1 to NumPlayers,
				' showing "Last, First" with the PlayerID as its value. Calling is allowed when at
				' least one entry was written.
				iNum = TeamList(iSchool).NumPlayers
				Dim t As Integer
				For t = 1 To iNum
					sbScript.Append("<div Class='item' data-value='" & PlayerList(TeamList(iSchool).GetCurrentPlayers(t)).PlayerID & "'>" & PlayerList(TeamList(iSchool).GetCurrentPlayers(t)).GetLastName() & ", " & PlayerList(TeamList(iSchool).GetCurrentPlayers(t)).GetFirstName() & "</div>")
					iLen += 1
				Next t

				g_webUI.html("#ddselectcalllist", sbScript.ToString(), False)
			End If

			If iLen > 0 Then
				g_webUI.executeJavaScript("vbMakeCall()")
			Else
				g_webUI.executeJavaScript("vbNoCall()")
			End If
		ElseIf iCG = 1 Then
			If iSchool > 0 Then
				sbScript.Append("<div Class='item' data-value='-1'><i>Make Selection</i></div>")

				Dim t As Integer
				' Recruit list: it walks watch-list slots 1 to 50 and lists only the slots holding
				' a recruit index above 0. For example, 3 filled slots give 3 entries plus the
				' placeholder.
				For t = 1 To 50
					If TeamList(iSchool).GetWatchList(t) > 0 Then
						sbScript.Append("<div Class='item' data-value='" & RecruitList(TeamList(iSchool).GetWatchList(t)).RecruitID & "'>" & RecruitList(TeamList(iSchool).GetWatchList(t)).GetLastName() & ", " & RecruitList(TeamList(iSchool).GetWatchList(t)).GetFirstName() & "</div>")
						iLen += 1
					End If
				Next t

				g_webUI.html("#ddselectcalllist", sbScript.ToString(), False)
			End If

			' Recruits can be called only when the watch list produced at least one entry and the
			' team still has questions left. A team with 0 QuestionsLeft sees the list but gets
			' vbNoCall.
			If iLen > 0 And TeamList(iSchool).QuestionsLeft > 0 Then
				g_webUI.executeJavaScript("vbMakeCall()")
			Else
				g_webUI.executeJavaScript("vbNoCall()")
			End If

		Else
			If iSchool > 0 Then
				sbScript.Append("<div Class='item' data-value='-1'><i>Make Selection</i></div>")
				' The athletic director is a single fixed entry with value 0. It is offered
				' whenever the user has a team, with no budget check.
				sbScript.Append("<div Class='item' data-value='0'>A.D.</div>")
				g_webUI.html("#ddselectcalllist", sbScript.ToString(), False)

				g_webUI.executeJavaScript("vbMakeCall()")
			Else
				g_webUI.executeJavaScript("vbNoCall()")
			End If
		End If

	End Sub

	''' <summary>
	''' Marks the Calls row whose Id equals the shared CallLoaded value as taken, in the database
	''' for the user coach's CoachID. Taken is bound as a parameter, while the Id is concatenated
	''' into the SQL.
	''' </summary>
	Private Sub FinishCall()
		Dim sSQL As String
		Dim params As New List(Of Au.DataAccess.insertParameterSQLite)

		params.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Taken", .value = True})
		sSQL = "UPDATE Calls SET Taken = @Taken WHERE Id = " & CallLoaded
		g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, params)
	End Sub

	''' <summary>
	''' First half of every call teardown. It empties the response buttons and runs the page's
	''' vbEndCall script. Each ending path calls CallTimerEnd right after it.
	''' </summary>
	Private Sub EndCall(ByVal webui As WebUI)
		webui.html("#responsearea", "", False)
		webui.executeJavaScript("vbEndCall()")
	End Sub
	''' <summary>
	''' Second half of the teardown. It holds the final caller line on screen for about three
	''' seconds, then clears the shared call state and blanks every caller and user element so the
	''' next call starts empty.
	''' </summary>
	Private Sub CallTimerEnd(ByVal webui As WebUI)
		Dim t As Integer

		' 301 passes of a 10 ms sleep give about 3 seconds. Application.DoEvents in each pass
		' keeps the window processing messages, so the page stays live while this method blocks.
		For t = 0 To 300
			Thread.Sleep(10)
			Application.DoEvents()
		Next

		' Resetting CallLoaded and sType here means a later loadResponse click no longer matches
		' any opening state that depends on sType.
		CallLoaded = 0
		sType = ""
		webui.executeJavaScript("vbNextCall()")

		' Replaces the caller picture, jersey overlay, user picture and clothes overlay with empty
		' images, and the caller name with an empty header.
		webui.html("#imgcaller", "<img src="">", False)
		webui.html("#imgclothestop", "<img src="">", False)
		webui.html("#callername", "<h2></h2>", False)
		webui.html("#imguserpic_user", "<img src="">", False)
		webui.html("#imgclothespic_user", "<img src="">", False)


		webui.html("#callerresponse", "", False)
		webui.html("#responsearea", "", False)
	End Sub

	''' <summary>
	''' Entry point for starting a call. It stores the chosen caller index and group, plays the
	''' meeting sound for about a second, then answers the call.
	''' </summary>
	Public Sub loadMakeCall(iCL As Integer, iGL As Integer)
		Dim t As Integer

		' These two fields must be set before AIAnswerCall runs, because it and every later
		' loadResponse call read them to pick lists and branches.
		iCallerList = iCL
		iGroupList = iGL
		PlayNonLoopSound("app\sound\meeting.mp3")


		' 101 passes of 10 ms, about one second of ringing, with DoEvents keeping the UI
		' responsive. The sounds are then stopped before the answer is drawn.
		For t = 0 To 100
			Thread.Sleep(10)
			Application.DoEvents()
		Next


		StopAllSounds()
		AIAnswerCall(g_webUI)
	End Sub
	''' <summary>
	''' Draws the user coach and the caller, then the first menu, and sets sType to the opening step
	''' for the group. In order, it shows the user's name and photo, then the caller's photo,
	''' overlay, name, greeting and numbered buttons. Button btn-responseN later arrives in
	''' loadResponse as iResponse N.
	''' </summary>
	Private Sub AIAnswerCall(ByVal webui As WebUI)
		Dim iTeam As Integer
		Dim sPhoto As String
		Dim sResponse As String
		Dim o As clsCoach
		'fill in possible dialogue
		iTeam = CoachList(UserLoaded).TeamID


		' Holds a reference to the user coach only for building the name header. It is set to
		' Nothing once the photos are done.
		o = CoachList(UserLoaded)
		g_webUI.html("#username", "<h2>" & o.GetFirstName() & " " & o.GetLastName() & "</h2>", False)

		If fileExists(League.GetCoachPhotoPath() & CoachList(UserLoaded).GetCoachPhoto()) Then
			sPhoto = "disk://graphics/coaches/" & CoachList(UserLoaded).GetCoachPhoto()
			g_webUI.html("#imguserpic_user","<img src='" & sPhoto & "' style='max-width:190px; max-height:135px';>", False)

			' Photos whose names start with "fac/" get a clothes layer. A CoachStyle above 0 picks
			' clothes/<style>.png, for example style 3 gives 3.png, and a style of 0 or less uses
			' 1.png. Other photos get an empty overlay.
			If CoachList(UserLoaded).GetCoachPhoto().Substring(0, 4) = "fac/" Then
				If CoachList(UserLoaded).CoachStyle > 0 Then
					sPhoto = (CoachList(UserLoaded).CoachStyle) & ".png"

					g_webUI.html("#imgclothespic_user","<img src='disk://graphics/coaches/clothes/" & sPhoto & "' style='max-width:190px; max-height:135px'>", False)

				Else
					g_webUI.html("#imgclothespic_user","<img src='disk://graphics/coaches/clothes/1.png' style='max-width:190px; max-height:135px'>", False)
				End If
			Else
				g_webUI.html("#imgclothespic_user","<img src=''>", False)

			End If
		Else
			g_webUI.html("#imguserpic_user","<img src='disk://graphics/coaches/default.png' style='max-width:190px; max-height:135px'>", False)
			g_webUI.html("#imgclothespic_user","<img src=''>", False)
		End If
			o = Nothing

		'0: Player
		'1: Recruit
		'2: A.D.
		If iGroupList = 0 Then
			'We are calling a player
			sType = "playerinstruct1"

			' Player call: the opening step is "playerinstruct1". The photo comes from the
			' player's own file under graphics/players.
			sPhoto = "disk://graphics/players/" & PlayerList(iCallerList).GetPhoto()
			webui.html("#imgcaller", "<img src='" & sPhoto & "' style='max-width:185px; max-height:135px'>", False)

			' Photos under "fac/" or the default photo get a jersey overlay. The file name for the
			' overlay is the logo path of the player's team.
			If PlayerList(iCallerList).GetPhoto().Substring(0, 4) = "fac/" Or PlayerList(iCallerList).GetPhoto() = "default.png" Then
					sPhoto = TeamList(PlayerList(iCallerList).TeamID).GetLogoPath()
					webui.html("#imgclothestop", "<img src='disk://graphics/players/jerseys/" & sPhoto & "' style='max-width:185px; max-height:135px'>", False)
				Else
					webui.html("#imgclothestop", "<img src=''>", False)
				End If

			' The caller name is written as "First Last", while the call lists show "Last, First".
			webui.html("#callername", "<h2>" & PlayerList(iCallerList).GetFirstName() & " " & PlayerList(iCallerList).GetLastName() & "</h2>", False)


			webui.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Hello Coach " & CoachList(UserLoaded).GetLastName() & ". What did you want to discuss?</div>", False)

			' Four buttons. Responses 1 to 3 open the playing style, attitude and grades topics in
			' loadResponse, and response 4 ("Never mind") ends the call.
			sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
			sResponse = sResponse & "<i class='quote left icon'></i>"
			sResponse = sResponse & "Your playing style"
			sResponse = sResponse & "</button><br /><br /><br />"

			sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
			sResponse = sResponse & "<i class='quote left icon'></i>"
			sResponse = sResponse & "Your attitude"
			sResponse = sResponse & "</button><br /><br /><br />"

			sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
			sResponse = sResponse & "<i class='quote left icon'></i>"
			sResponse = sResponse & "Your grades"
			sResponse = sResponse & "</button><br /><br /><br />"

			sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
			sResponse = sResponse & "<i class='quote left icon'></i>"
			sResponse = sResponse & "Never mind"
			sResponse = sResponse & "</button>"

			webui.html("#responsearea", sResponse, False)

		ElseIf iGroupList = 1 Then
			'We are calling a recruit
			sType = "recruitinstruct1"

			' Recruit call: the opening step is "recruitinstruct1", unless the recruit has no
			' interest in the user's team. Recruit photos are read from the same players folder.
			sPhoto = "disk://graphics/players/" & RecruitList(iCallerList).GetPhoto()
			webui.html("#imgcaller", "<img src='" & sPhoto & "' style='max-width:185px; max-height:135px'>", False)

			' Recruits with a "fac/" or default photo always get the FA.png jersey, because they
			' have no team yet.
			If RecruitList(iCallerList).GetPhoto().Substring(0, 4) = "fac/" Or RecruitList(iCallerList).GetPhoto() = "default.png" Then
				webui.html("#imgclothestop", "<img src='disk://graphics/players/jerseys/FA.png' style='max-width:185px; max-height:135px'>", False)
			Else
				webui.html("#imgclothestop", "<img src=''>", False)
			End If

			webui.html("#callername", "<h2>" & RecruitList(iCallerList).GetFirstName() & " " & RecruitList(iCallerList).GetLastName() & "</h2>", False)

			' Interest of 0 or below in the user's team gives the refusal script. sType becomes
			' "recruit_noint" and only two buttons are offered, handled by loadResponse's
			' recruit_noint branch.
			If RecruitList(iCallerList).GetInterest(iTeam) > 0 Then
				webui.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Hello Coach " & CoachList(UserLoaded).GetLastName() & ". What did you want to discuss?</div>", False)

				sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "General Information"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "Pitch Areas"
				sResponse = sResponse & "</button><br /><br /><br />"


				' With illegal recruiting allowed, Bribes is response 3 and Never mind is response
				' 4. Otherwise Never mind moves to response 3. loadResponse opens bribes on
				' response 3 only when the league flag is on, so both layouts route correctly.
				If League.AllowIllegalRec = True Then
					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "Bribes"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "Never mind"
					sResponse = sResponse & "</button>"
				Else
					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "Never mind"
					sResponse = sResponse & "</button>"
				End If
				webui.html("#responsearea", sResponse, False)
			Else
					' Only two answers exist here. In loadResponse, response 1 is the polite
					' goodbye and any other response is the attempt to keep talking.
					sType = "recruit_noint"
				webui.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Hello Coach " & CoachList(UserLoaded).GetLastName() & ". Look, I don't want to waste either your time or mine. I'm really not interested in coming to your school.</div>", False)

				sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
				sResponse = sResponse & "<i class='quote left icon'></i>"
				sResponse = sResponse & "Ok, good luck and thanks anyways."
				sResponse = sResponse & "</button><br /><br /><br />"

				sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
				sResponse = sResponse & "<i class='quote left icon'></i>"
				sResponse = sResponse & "Just give me five minutes of your time"
				sResponse = sResponse & "</button>"

				webui.html("#responsearea", sResponse, False)

			End If

		Else
			'We are calling a the AD
			sType = "schedule1"

			' Athletic director call: the opening step is "schedule1". The default coach image and
			' a fixed title are used, because there is no director record.
			sPhoto = "disk://graphics/coaches/default.png"
			webui.html("#imgcaller", "<img src='" & sPhoto & "' style='max-width:185px; max-height:135px'>", False)

			webui.html("#imgclothestop", "<img src=''>", False)

			webui.html("#callername", "<h2>Athletic Director</h2>", False)
			webui.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Hello Coach " & CoachList(UserLoaded).GetLastName() & ". I'm working on the schedule for this year - what kind of preferences do you have in terms of where we play and the teams we play?</div>", False)


				' The order of these five buttons matters. loadResponse stores the response number
				' (1 to 5) straight into the team's ScheduleLevel. For example, "A balanced
				' schedule is great" sets level 3.
				sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
			sResponse = sResponse & "<i class='quote left icon'></i>"
			sResponse = sResponse & "Make it easy - lots of cupcakes at home"
				sResponse = sResponse & "</button><br /><br /><br />"

				sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
			sResponse = sResponse & "<i class='quote left icon'></i>"
			sResponse = sResponse & "Schedule good teams but try to get more home games"
				sResponse = sResponse & "</button><br /><br /><br />"

				sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
			sResponse = sResponse & "<i class='quote left icon'></i>"
			sResponse = sResponse & "A balanced schedule is great"
				sResponse = sResponse & "</button><br /><br /><br />"

				sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
				sResponse = sResponse & "<i class='quote left icon'></i>"

			sResponse = sResponse & "Give us a tough road schedule"
				sResponse = sResponse & "</button><br /><br /><br />"

				sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response5'>"
			sResponse = sResponse & "<i class='quote left icon'></i>"
			sResponse = sResponse & "Let's play more on the road but don't make them too tough"
				sResponse = sResponse & "</button>"
				'END SCHEDULE
				webui.html("#responsearea", sResponse, False)
		End If

	End Sub


	''' <summary>
	''' Handles one clicked answer and advances the dialogue. The button number becomes iChance
	''' (0-based). The method then branches first on iGroupList, then on sType and iSubjectList. It
	''' writes the caller's reply into #callerresponse and either draws new buttons in #responsearea
	''' or ends the call. Side effects include player preference and attitude changes, suggestions,
	''' suspensions, RecruitSkills rows, bribes, budget and ScheduleLevel.
	''' </summary>
	Public Sub loadResponse(iResponse As Integer)
		Dim iGo As Integer
		Dim iTemp As Integer
		Dim iChance As Integer
		Dim bok As Boolean
		Dim sResponse As String
		Dim s As clsSuggestion
		Dim p As clsPlayer
		Dim fixedParams As New List(Of Au.DataAccess.insertParameterSQLite)
		Dim sSQL As String
		Dim dictILResults As List(Of Dictionary(Of String, Object))
		Dim bInsertIL As Boolean
		Dim iCriteria As Integer
		Dim sTemp As String
		Dim bSkip As Boolean
		Dim iTemp2 As Integer
		Dim iChoice2(7) As Integer
		Dim bStop As Boolean
		Dim iSchool As Integer

		' The team used for suggestions, depth-chart edits, bribes and recruit rankings. Note that
		' the athletic director branch uses League.CoachLoaded instead.
		iSchool = CoachList(UserLoaded).TeamID
		' Button n becomes iChance n - 1, so the first button of any menu is 0. The variable is
		' later reused as a preference shift amount in the playing-style code.
		iChance = iResponse - 1

		' Player calls. Opening answers arrive with sType "playerinstruct1". Later answers have
		' sType set to a topic step, and iSubjectList picks the handler.
		If iGroupList = 0 Then

			'player choices
			If sType = "playerinstruct1" Then
				' Set before the choice is examined. For "Never mind" the call ends in the same
				' pass, so the value matters only for the three topics.
				sType = "player_ok"
				' Playing style. The four "more" options map to iChoice(1) values 1 (threes), 2
				' (midrange), 3 (post) and 4 (drive), and the "less" menu uses the same numbering
				' for iChoice(2).
				If iChance = 0 Then
					iSubjectList = 1
					g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK so what do you want me to work on?</div>", False)

					sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "You should shoot more threes"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "You should shoot more midrange jumpers"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "You should try and post up more"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "You should look to drive more"
					sResponse = sResponse & "</button><br /><br /><br />"

					g_webUI.html("#responsearea", sResponse, False)

				ElseIf iChance = 1 Then
					' Attitude. The praise button is listed first but carries id btn-response5, so
					' it arrives as iChoice(1) = 5. The remaining buttons are 1 (talk), 2
					' (criticize), 3 (one-week suspension) and 4 (two-week suspension).
					iSubjectList = 2
					g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK so what is wrong with my attitude?</div>", False)

					sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response5'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "I just wanted to tell you that you're doing a great job and to keep it up"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "I think we should talk about some things that have been going on"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "Your attitude has been lousy and you need to shape up"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "I'm suspending you for a week due to your poor attitude"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "I'm giving you a two week suspension to think about your attitude"
					sResponse = sResponse & "</button><br /><br /><br />"

					g_webUI.html("#responsearea", sResponse, False)

				ElseIf iChance = 2 Then
					' Grades. The choices are 1 (study more), 2 (tutor) and 3 (time away from the
					' team). The grades handler checks GameDate before asking for a duration.
					iSubjectList = 3
					g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>What do you want me to do about my grades?</div>", False)

					sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "I would like it if you spent a little more time studying"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "You better get yourself a tutor and get those grades up"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "I think some time away from the team will be good for your grades"
					sResponse = sResponse & "</button><br /><br /><br />"

					g_webUI.html("#responsearea", sResponse, False)
				Else
					' Any other opening answer, here "Never mind", gets a parting line and ends
					' the call at once.
					g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK well then why did you waste my time calling me?</div>", False)
					g_webUI.html("#responsearea", "", False)
					EndCall(g_webUI)
					CallTimerEnd(g_webUI)
				End If
			ElseIf iSubjectList = 1 Then
				' Playing-style steps run in order: "player_ok" records the "more" area,
				' "instruct_a2" records the "less" area, and "instruct_a3" records the duration
				' and rolls acceptance.
				If sType = "player_ok" Then
					sType = "instruct_a2"
					' Stored as 1 to 4, the button number. It later becomes the tens digit of the
					' suggestion ID.
					iChoice(1) = iChance + 1

					g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK and what part of my game should I do less of to account for this?</div>", False)
					'from choice 1 - answers 1,2,3,4

					sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "You should shoot fewer threes"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "You should shoot fewer midrange jumpers"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "You should try and post up less"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "You should look to drive less"
					sResponse = sResponse & "</button><br /><br /><br />"

					g_webUI.html("#responsearea", sResponse, False)

				ElseIf sType = "instruct_a2" Then
					sType = "instruct_a3"
					' The "less" area, 1 to 4. It becomes the units digit of the suggestion ID.
					iChoice(2) = iChance + 1
					g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK and how long should I try this out for?</div>", False)
					'length
					sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "1 week"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "2 weeks"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "3 weeks"
					sResponse = sResponse & "</button><br /><br /><br />"

					sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
					sResponse = sResponse & "<i class='quote left icon'></i>"
					sResponse = sResponse & "1 month"
					sResponse = sResponse & "</button><br /><br /><br />"

					g_webUI.html("#responsearea", sResponse, False)

				ElseIf sType = "instruct_a3" Then
					' Duration 1 to 4, which becomes Length 7, 14, 21 or 28 days.
					iChoice(3) = iChance + 1
					' The player accepts when a 1 to 100 roll is at or below WorkEthic. For
					' example, with WorkEthic 70 a roll of 65 accepts and 71 refuses. A refusal
					' moves to "player_rejected" and offers backing down or insisting.
					iTemp = RandomRange(1, 100)

					If iTemp <= PlayerList(iCallerList).WorkEthic Then
						bok = True
					Else
						bok = False
					End If
					If bok = False Then
						sType = "player_rejected"

						g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Coach, I don't like the sound of that. I don't think it is going to help my game.</div>", False)

						sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Alright, just thought it would help."
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "OK I'm not asking you, this is what you're going to do. Got it?"
						sResponse = sResponse & "</button><br /><br /><br />"

						g_webUI.html("#responsearea", sResponse, False)
					Else
						g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK Coach, I will do my best! Is there anything else you want?</div>", False)


						'check for suggestion already existing for this player
						iGo = SuggestionList.Count()

						' Duplicate check. Any suggestion for this player that is still running
						' (Length above TimeExpired) and whose SuggestionID divided by 10 and
						' truncated equals the new "more" area blocks a new record. For example,
						' an active 42 (drive more, fewer midrange) blocks another drive-more, but
						' a shoot-more-threes request (1x) still goes through. The player still
						' says yes and the menu returns either way.
						For iTemp = 1 To iGo
							With SuggestionList(iTemp)
								If .Player = iCallerList And .Length > .TimeExpired Then
									If Int(.SuggestionID / 10) = iChoice(1) Then
										bok = False
									End If
								End If
							End With
						Next iTemp

						If bok = True Then
							' In a multiplayer association league, the suggestion is sent through
							' CreateMPSuggestion and the player's preferences are not changed
							' here. A user without a team sends nothing.
							If League.IsMPLeague = True And League.GameType = SchoolType.iAssoc Then
								If CoachList(UserLoaded).TeamID > 0 Then
									'Create a suggestion and send to database
									Call CreateMPSuggestion(iChoice(3) * 7, iCallerList, 3, 3, (iChoice(1) * 10) + iChoice(2), iSchool, 0, iChoice(2), iChoice(1))
								End If
							Else
								' Local leagues build the suggestion in memory. For example, more
								' threes (1), less drive (4) for 2 weeks gives SuggestionID 14 and
								' Length 14. SuggestedBy, SuggestedTo and TimeExpired start at
								' fixed values.
								s = New clsSuggestion
								s.Length = iChoice(3) * 7
								s.Player = iCallerList
								s.SuggestedBy = 3
								s.SuggestedTo = 3
								s.SuggestionID = (iChoice(1) * 10) + iChoice(2)
								s.TeamID = iSchool
								s.TimeExpired = 0

								p = PlayerList(iCallerList)

								' The shift amount is 5, or the current value of the preference
								' being lowered when that is below 5, so that preference stops at
								' 0. For example, PrefPost 3 with "post up less" gives a shift of
								' 3: PrefPost becomes 0 and the raised preference gains 3.
								iChance = 5

								If iChoice(2) = 1 Then
									If p.PrefPerim < 5 Then iChance = p.PrefPerim
								ElseIf iChoice(2) = 2 Then
									If p.PrefJumper < 5 Then iChance = p.PrefJumper
								ElseIf iChoice(2) = 3 Then
									If p.PrefPost < 5 Then iChance = p.PrefPost
								ElseIf iChoice(2) = 4 Then
									If p.PrefDrive < 5 Then iChance = p.PrefDrive
								End If

								' Drive-more case. OldRating keeps the drive value before the
								' change. OldRating2 keeps the lowered preference's value, and
								' stays 0 when the "less" choice is also drive, in which case only
								' the increase happens.
								If iChoice(1) = 4 Then
									'Drive more (increase drive preference)
									s.OldRating = p.PrefDrive
									p.PrefDrive = p.PrefDrive + iChance
									s.OldRating2 = 0
									If iChoice(2) = 1 Then
										s.OldRating2 = p.PrefPerim
										p.PrefPerim = p.PrefPerim - iChance
									ElseIf iChoice(2) = 2 Then
										s.OldRating2 = p.PrefJumper
										p.PrefJumper = p.PrefJumper - iChance
									ElseIf iChoice(2) = 3 Then
										s.OldRating2 = p.PrefPost
										p.PrefPost = p.PrefPost - iChance
									End If
								Else
									' Drive-less case with a non-drive increase. OldRating keeps
									' the raised preference and OldRating2 keeps the drive value
									' before it is cut.
									If iChoice(2) = 4 Then 'decrease drive preference
										s.OldRating = 0
										If iChoice(1) = 1 Then
											s.OldRating = p.PrefPerim
											p.PrefPerim = p.PrefPerim + iChance
										ElseIf iChoice(1) = 2 Then
											s.OldRating = p.PrefJumper
											p.PrefJumper = p.PrefJumper + iChance
										ElseIf iChoice(1) = 3 Then
											s.OldRating = p.PrefPost
											p.PrefPost = p.PrefPost + iChance
										End If

										s.OldRating2 = p.PrefDrive

										p.PrefDrive = p.PrefDrive - iChance
									Else
										' Neither choice involves drive. The "more" preference
										' rises first, then the "less" preference drops by the
										' same amount. If both name the same area, the two cancel
										' out.
										If iChoice(1) = 1 Then
											'among develop perim skill, make perim pref higher
											s.OldRating = p.PrefPerim
											p.PrefPerim = p.PrefPerim + iChance
										ElseIf iChoice(1) = 2 Then
											'among develop jumper skill, make jumper pref higher
											s.OldRating = p.PrefJumper
											p.PrefJumper = p.PrefJumper + iChance
										ElseIf iChoice(1) = 3 Then
											'among develop post skill, make post pref higher
											s.OldRating = p.PrefPost
											p.PrefPost = p.PrefPost + iChance
										End If
										If iChoice(2) = 1 Then

											s.OldRating2 = p.PrefPerim
											p.PrefPerim = p.PrefPerim - iChance
										ElseIf iChoice(2) = 2 Then

											s.OldRating2 = p.PrefJumper
											p.PrefJumper = p.PrefJumper - iChance

										ElseIf iChoice(2) = 3 Then

											s.OldRating2 = p.PrefPost
											p.PrefPost = p.PrefPost - iChance
										End If
									End If
								End If
								p = Nothing
								' The suggestion is added only after the preferences have been
								' shifted, so OldRating and OldRating2 hold the values from before
								' the change.
								SuggestionList.Add(s)

							End If
						End If
						' After an accepted instruction the call goes back to the player's top
						' menu. Here the fourth button is "End meeting" with its own id, not the
						' numbered "Never mind", so it does not pass through loadResponse's
						' response numbers.
						sType = "playerinstruct1"
						sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your playing style"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your attitude"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your grades"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response-endcall'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "End meeting"
						sResponse = sResponse & "</button>"

						g_webUI.html("#responsearea", sResponse, False)
					End If
				Else
					' Both answers to a refusal lead to the same roll, a 1 to 100 value against
					' the player's Personality. A pass applies the instruction, and a fail ends
					' the call.
					If sType = "player_rejected" Then
						iTemp = RandomRange(1, 100)
						If iTemp <= PlayerList(iCallerList).Personality Then
							bok = True
						Else
							bok = False
						End If

						If bok = False Then
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Forget it Coach. I'm not doing it!</div>", False)
							' Refusal costs 1 to 5 AttitudeC, with the result floored at 1. For
							' example, 3 minus 5 becomes 1.
							PlayerList(iCallerList).AttitudeC = PlayerList(iCallerList).AttitudeC - RandomRange(1, 5)
							If PlayerList(iCallerList).AttitudeC <= 0 Then PlayerList(iCallerList).AttitudeC = 1

							g_webUI.html("#responsearea", "", False)
							EndCall(g_webUI)
							CallTimerEnd(g_webUI)
							sType = ""

						Else
							'Ok, have it your way
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Fine, Coach. I will do it your way. Is there anything else?</div>", False)

							'check for suggestion already existing for this player
							iGo = SuggestionList.Count()

							' The same duplicate rule as the accepted path: an active suggestion
							' with the same tens digit blocks a new one.
							For iTemp = 1 To iGo
								With SuggestionList(iTemp)
									If .Player = iCallerList And .Length > .TimeExpired Then
										If Int(.SuggestionID / 10) = iChoice(1) Then
											bok = False
										End If
									End If
								End With
							Next iTemp

							If bok = True Then
								If League.IsMPLeague = True And League.GameType = SchoolType.iAssoc Then
									If CoachList(UserLoaded).TeamID > 0 Then
										'Create a suggestion and send to database
										Call CreateMPSuggestion(iChoice(3) * 7, iCallerList, 3, 3, (iChoice(1) * 10) + iChoice(2), iSchool, 0, iChoice(2), iChoice(1))
									End If
								Else
									s = New clsSuggestion
									s.Length = iChoice(3) * 7
									s.Player = iCallerList
									s.SuggestedBy = 3
									s.SuggestedTo = 3
									s.SuggestionID = (iChoice(1) * 10) + iChoice(2)
									s.TeamID = iSchool
									s.TimeExpired = 0

									p = PlayerList(iCallerList)


									' The same shift amount as the accepted path: 5, capped by the
									' current value of the preference being lowered.
									iChance = 5

									If iChoice(2) = 1 Then
										If p.PrefPerim < 5 Then iChance = p.PrefPerim
									ElseIf iChoice(2) = 2 Then
										If p.PrefJumper < 5 Then iChance = p.PrefJumper
									ElseIf iChoice(2) = 3 Then
										If p.PrefPost < 5 Then iChance = p.PrefPost
									ElseIf iChoice(2) = 4 Then
										If p.PrefDrive < 5 Then iChance = p.PrefDrive
									End If

									' In this path the increase and the decrease are applied
									' independently, each recording its old value, including the
									' drive-more and drive-less cases.
									If iChoice(1) = 1 Then
										'among develop perim skill, make perim pref higher
										s.OldRating = p.PrefPerim
										p.PrefPerim = p.PrefPerim + iChance
									ElseIf iChoice(1) = 2 Then
										'among develop jumper skill, make jumper pref higher
										s.OldRating = p.PrefJumper
										p.PrefJumper = p.PrefJumper + iChance
									ElseIf iChoice(1) = 3 Then
										'among develop post skill, make post pref higher
										s.OldRating = p.PrefPost
										p.PrefPost = p.PrefPost + iChance
									ElseIf iChoice(1) = 4 Then
										'drive more (increase drive preference)
										s.OldRating = p.PrefDrive
										p.PrefDrive = p.PrefDrive + iChance
									End If

									If iChoice(2) = 1 Then
										s.OldRating2 = p.PrefPerim
										p.PrefPerim = p.PrefPerim - iChance
									ElseIf iChoice(2) = 2 Then
										s.OldRating2 = p.PrefJumper
										p.PrefJumper = p.PrefJumper - iChance
									ElseIf iChoice(2) = 3 Then
										s.OldRating2 = p.PrefPost
										p.PrefPost = p.PrefPost - iChance
									ElseIf iChoice(2) = 4 Then
										'drive less (decrease drive preference)
										s.OldRating2 = p.PrefDrive
										p.PrefDrive = p.PrefDrive - iChance
									End If

									p = Nothing

									SuggestionList.Add(s)
								End If
							End If
							sType = "playerinstruct1"
							sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
							sResponse = sResponse & "<i class='quote left icon'></i>"
							sResponse = sResponse & "Your playing style"
							sResponse = sResponse & "</button><br /><br /><br />"

							sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
							sResponse = sResponse & "<i class='quote left icon'></i>"
							sResponse = sResponse & "Your attitude"
							sResponse = sResponse & "</button><br /><br /><br />"

							sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
							sResponse = sResponse & "<i class='quote left icon'></i>"
							sResponse = sResponse & "Your grades"
							sResponse = sResponse & "</button><br /><br /><br />"

							sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response-endcall'>"
							sResponse = sResponse & "<i class='quote left icon'></i>"
							sResponse = sResponse & "End meeting"
							sResponse = sResponse & "</button>"

							g_webUI.html("#responsearea", sResponse, False)
						End If

					End If

				End If

			ElseIf iSubjectList = 2 Then
				'SUGGESTION REFERENCE: attitude meetings are stored as 60 + choice

				If sType = "player_ok" Then
					' bStop becomes True only when a suspension is met with anger. That ends the
					' call instead of returning to the top menu.
					bStop = False

					' The action number is 1 to 5 (5 is praise), and one shared 1 to 100 roll
					' against Personality decides the outcome. iChoice(3) is fixed per action,
					' because attitude answers have no duration step.
					iChoice(1) = iChance + 1
					iTemp = RandomRange(1, 100)
					'generate response based upon effect upon player relationship
					If iChoice(1) = 1 Then
						'player work on attitude
						iChoice(3) = 2
						' A talk that lands gives no change 70% of the time and +1 AttitudeC 30%
						' of the time, capped at 100. A talk that misses gives 0 (30%), -1 (50%)
						' or -2 (20%), floored at 1.
						If iTemp <= PlayerList(iCallerList).Personality Then
							'got it right
							bok = True
							iTemp2 = RandomRange(1, 100)
							If iTemp2 <= 70 Then
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK Coach, I'll try harder. Is there anything else you wanted? (No relationship change)</div>", False)
								iTemp2 = 0 'no relationship change
							Else
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>I'm sorry coach, I appreciate you talking to me. (Minor improvement in your relationship)</div>", False)
								iTemp2 = 1	 'minor improvement in relationship
							End If

							'improve relationship
							PlayerList(iCallerList).AttitudeC = PlayerList(iCallerList).AttitudeC + iTemp2
							If PlayerList(iCallerList).AttitudeC >= 100 Then PlayerList(iCallerList).AttitudeC = 100
						Else
							'got it wrong
							bok = False
							iTemp2 = RandomRange(1, 100)

							If iTemp2 <= 30 Then
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Look Coach, I really don't think there's anything to worry about. Is there anything else you wanted? (No relationship change)</div>", False)

								iTemp2 = 0 'No relationship change
							ElseIf iTemp2 <= 80 Then
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Hey Coach, maybe I'm not the one with the problem here. Maybe you should talk to the other guys. Anything else? (Minor drop in relationship)</div>", False)

								iTemp2 = 1 'minor drop in relationship
							Else
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Coach, this isn't my problem so let's just drop it, ok? Can I go now? (Slight drop in your relationship)</div>", False)

								iTemp2 = 2 'slight drop in relationship
							End If

							'worsen relationship
							PlayerList(iCallerList).AttitudeC = PlayerList(iCallerList).AttitudeC - iTemp2
							If PlayerList(iCallerList).AttitudeC <= 0 Then PlayerList(iCallerList).AttitudeC = 1
						End If
					ElseIf iChoice(1) = 2 Then
						'criticize the player's attitude
						iChoice(3) = 2
						' Criticism that lands gives 0 (90%) or +1 (10%). Criticism that misses
						' gives 0 (20%), -2 (50%), or a random 2 to 4 (30%), floored at 1.
						If iTemp <= PlayerList(iCallerList).Personality Then
							'got it right
							bok = True
							iTemp2 = RandomRange(1, 100)

							If iTemp2 <= 90 Then
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>I'll do my best to change but give me some time to work on it. Is there anything else you wanted? (No relationship change)</div>", False)
								iTemp2 = 0
							Else
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>I'm sorry Coach and I appreciate you talking to me. Is there anything else you wanted? (Minor improvement in your relationship)</div>", False)

								iTemp2 = 1
							End If

							'improve relationship
							PlayerList(iCallerList).AttitudeC = PlayerList(iCallerList).AttitudeC + iTemp2
							If PlayerList(iCallerList).AttitudeC >= 100 Then PlayerList(iCallerList).AttitudeC = 100
						Else
							'got it wrong
							bok = False
							iTemp2 = RandomRange(1, 100)

							If iTemp2 <= 20 Then
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Look Coach, I really don't think there's anything to worry about. Is there anything else you wanted? (No relationship change)</div>", False)

								iTemp2 = 0

							ElseIf iTemp2 <= 70 Then
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Coach, I'm not the problem so let's drop this before I get mad. Can I go now? (Slight drop in your relationship)</div>", False)

								iTemp2 = 2
							Else
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Hell with that, Coach. I don't have to listen to this. Any other great ideas? (Significant drop in your relationship)</div>", False)

								iTemp2 = RandomRange(2, 4)
							End If

							'worsen relationship
							PlayerList(iCallerList).AttitudeC = PlayerList(iCallerList).AttitudeC - iTemp2
							If PlayerList(iCallerList).AttitudeC <= 0 Then PlayerList(iCallerList).AttitudeC = 1
						End If
					ElseIf iChoice(1) = 3 Then
						'suspend the player for a week
						iChoice(3) = 1

						' Suspensions are always recorded, unless the duplicate or existing-injury
						' checks below block them. A failed Personality roll costs 5 to 10
						' AttitudeC for one week or 5 to 15 for two weeks, and ends the call.
						bok = True

						If iTemp <= PlayerList(iCallerList).Personality Then
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Fine. Some time away from these guys might be good. Anything else? (No relationship change)</div>", False)
						Else
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Suspend me? You're going to see some attitude now. (Major drop in your relationship)</div>", False)

							PlayerList(iCallerList).AttitudeC = PlayerList(iCallerList).AttitudeC - RandomRange(5, 10)

							If PlayerList(iCallerList).AttitudeC <= 0 Then PlayerList(iCallerList).AttitudeC = 1
							bStop = True
						End If
					ElseIf iChoice(1) = 4 Then
						'suspend the player for two weeks
						iChoice(3) = 2

						bok = True
						If iTemp <= PlayerList(iCallerList).Personality Then
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Fine. Some time away from these guys might be good. Anything else? (No relationship change)</div>", False)

						Else
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Suspend me? Great. We'll see who everyone thinks the problem is when we lose without me. (Major drop in your relationship)</div>", False)

							PlayerList(iCallerList).AttitudeC = PlayerList(iCallerList).AttitudeC - RandomRange(5, 15)

							If PlayerList(iCallerList).AttitudeC <= 0 Then PlayerList(iCallerList).AttitudeC = 1
							bStop = True
						End If
					ElseIf iChoice(1) = 5 Then
						'praise the individual
						'here the player will improve his immediate relationship

						iChoice(3) = 2
						' PraiseUsed is a counter kept outside this class and grows with every
						' praise. Up to PraiseMax, praise that passes the Personality roll gives
						' +1 or 2, while praise that fails is not recorded. Past the limit it
						' costs 3 to 5 AttitudeC and is still recorded.
						PraiseUsed = PraiseUsed + 1

						bok = True

						If PraiseUsed <= PraiseMax Then
							If iTemp <= PlayerList(iCallerList).Personality Then
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Thanks, I appreciate that. Always feels good to hear nice things said.  (Minor improvement in your relationship)</div>", False)

								'Improve relationship
								PlayerList(iCallerList).AttitudeC = PlayerList(iCallerList).AttitudeC + RandomRange(1, 2)
								If PlayerList(iCallerList).AttitudeC > 100 Then PlayerList(iCallerList).AttitudeC = 100
							Else
								bok = False
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK  (No relationship change)</div>", False)

							End If
						Else
							'too many times in a row
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Coach, you've been saying that so much that it does not mean anything  (Minor drop in your relationship)</div>", False)

							'Worsen relationship
							PlayerList(iCallerList).AttitudeC = PlayerList(iCallerList).AttitudeC - RandomRange(3, 5)
							If PlayerList(iCallerList).AttitudeC <= 0 Then PlayerList(iCallerList).AttitudeC = 1
						End If
					End If

					'check for suggestion already existing for this player
					iGo = SuggestionList.Count()

					' Attitude suggestions are stored as 60 plus the action number. An active
					' record with the same action blocks another; for example, an active 63 blocks
					' a second one-week suspension.
					For iTemp = 1 To iGo
						With SuggestionList(iTemp)
							If .Player = iCallerList And .Length > .TimeExpired Then
								If Int(.SuggestionID - 60) = iChoice(1) Then
									bok = False
								End If
							End If
						End With

					Next iTemp
					' A suspension is not recorded when the player already carries InjuryID 55 or
					' above, or when TimeInjured already exceeds the suspension length (7 or 14
					' days).
					If (iChoice(1) = 3 Or iChoice(1) = 4) And (PlayerList(iCallerList).InjuryID >= 55 Or PlayerList(iCallerList).TimeInjured > iChoice(3) * 7) Then
						bok = False
					End If

					If bok = True Then
						' The multiplayer call passes 60 as the category and the action number
						' separately.
						If League.IsMPLeague = True And League.GameType = SchoolType.iAssoc Then
							If CoachList(UserLoaded).TeamID > 0 Then
								'Create a suggestion and send to database
								Call CreateMPSuggestion(iChoice(3) * 7, iCallerList, 3, 3, iChoice(1) + 60, iSchool, 0, 60, iChoice(1))
							End If
						Else
							'generate a suggestion
							s = New clsSuggestion
							' Length comes from the fixed iChoice(3): 14 days for talk, criticism
							' and praise, 7 for a one-week suspension and 14 for a two-week one.
							s.Length = iChoice(3) * 7
							s.Player = iCallerList
							s.SuggestedBy = 3
							s.SuggestedTo = 3
							'even though these have been replaced with suspensions, we use the same codes
							'so for compatibility with old saved games, it has to be 60 + choice
							s.SuggestionID = iChoice(1) + 60
							s.TeamID = iSchool
							s.TimeExpired = 0

							SuggestionList.Add(s)

							If iChoice(1) = 3 Or iChoice(1) = 4 Then
								'if injury flag, add injury
								p = PlayerList(iCallerList)

								' A suspension is recorded as InjuryID 55, lasting the
								' suspension's days from today's GameDate. The duplicate and
								' existing-injury checks above rely on these values.
								p.InjuryID = 55
								p.TimeInjured = iChoice(3) * 7
								p.DayInjured = League.GameDate

								Dim x As Integer
								Dim y As Integer
								Dim z As Integer

								'remove player from rotation
								For x = 1 To 5
									' Clears the player from the 5 by 22 substitution matrix by
									' writing 0 wherever his PlayerID appears.
									For y = 1 To 22
										If TeamList(iSchool).GetSubMatrix(x, y) = p.PlayerID Then TeamList(iSchool).SetSubMatrix(0, x, y)
									Next y
								Next x

								' Moves the player to the end of the depth chart. Entries after
								' him shift up one slot and he is written into the last slot. For
								' example, with 10 players and him at slot 3, slots 4 to 10 move
								' to 3 to 9 and he lands in 10. Setting z to NumPlayers stops the
								' scan after the move.
								For z = 1 To TeamList(iSchool).NumPlayers
									If TeamList(iSchool).GetDepthChart(z) = p.PlayerID Then
										For y = z To TeamList(iSchool).NumPlayers - 1
											TeamList(iSchool).SetDepthChart(TeamList(iSchool).GetDepthChart(y + 1), y)
										Next y

										TeamList(iSchool).SetDepthChart(p.PlayerID, TeamList(iSchool).NumPlayers)
										z = TeamList(iSchool).NumPlayers
									End If
								Next z

								p = Nothing
							End If
						End If
					End If

					' Back to the player's top menu with the "End meeting" button, unless an angry
					' suspension set bStop.
					If bStop = False Then
						'go back to old meeting
						sType = "playerinstruct1"
						sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your playing style"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your attitude"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your grades"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response-endcall'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "End meeting"
						sResponse = sResponse & "</button>"

						g_webUI.html("#responsearea", sResponse, False)
					Else
						g_webUI.html("#responsearea", "", False)
						EndCall(g_webUI)
						CallTimerEnd(g_webUI)
						sType = ""
					End If
				End If

			ElseIf iSubjectList = 3 Then
				bStop = False

				Dim x As Integer
				Dim y As Integer
				Dim z As Integer

				If sType = "player_ok" Then
					' Grades can only be discussed from GameDate 124 onward. Before that, the
					' player defers and the top menu returns without a record.
					If League.GameDate >= 124 Then
						sType = "academics_a2"
						' The grades action is 1 (study), 2 (tutor) or 3 (time away). sType moves
						' to "academics_a2" to wait for the duration.
						iChoice(1) = iChance + 1

						g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>How long do I have to do this?</div>", False)

						sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "1 week"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "2 weeks"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "3 weeks"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "1 month"
						sResponse = sResponse & "</button><br /><br /><br />"

						g_webUI.html("#responsearea", sResponse, False)
					Else
						g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Sorry Coach, I will think about studying in September. Talk to me then. Anything else?</div>", False)
						sType = "playerinstruct1"
						sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your playing style"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your attitude"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your grades"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response-endcall'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "End meeting"
						sResponse = sResponse & "</button>"

						g_webUI.html("#responsearea", sResponse, False)
					End If
				ElseIf sType = "academics_a2" Then
					' Duration 1 to 4, giving Length 7, 14, 21 or 28 days.
					iChoice(3) = iChance + 1

					' Studying and tutoring are always accepted. Time away is always recorded, but
					' a roll above Personality angers the player and ends the call.
					If iChoice(1) = 1 Then
						bok = True
						g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK Coach, I will hit the books. Is there anything else you want?</div>", False)
					ElseIf iChoice(1) = 2 Then
						bok = True
						g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK Coach, I'll find a tutor but I might miss some practice. Anything else?</div>", False)
					ElseIf iChoice(1) = 3 Then
						bok = True

						' Builds the 1 to 100 roll directly from Rnd: Int(Rnd() * 100) + 1.
						iTemp = Int(Rnd() * 100) + 1
						If iTemp <= PlayerList(iCallerList).Personality Then
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>I know my grades need to come up. Wish I could keep playing though. Anything else?</div>", False)
						Else
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>I came here to play basketball and I am not happy you're taking that away from me.</div>", False)

							' The penalty cap grows with duration: 5 per step, so one week allows
							' up to 5 and one month up to 20 lost AttitudeC, floored at 1.
							iTemp = (iChoice(3) * 5)
							PlayerList(iCallerList).AttitudeC = PlayerList(iCallerList).AttitudeC - RandomRange(1, iTemp)
							If PlayerList(iCallerList).AttitudeC <= 0 Then PlayerList(iCallerList).AttitudeC = 1
							bStop = True
						End If
					End If

					iGo = SuggestionList.Count()

					' Grades suggestions are stored as 50 plus the action. An active record with
					' the same action blocks another.
					For iTemp = 1 To iGo
						With SuggestionList(iTemp)
							If .Player = iCallerList And .Length > .TimeExpired Then
								If Int(.SuggestionID - 50) = iChoice(1) Then
									bok = False
								End If
							End If
						End With
					Next iTemp
					' Time away is treated like a suspension. It is skipped if an injury of 55 or
					' above, or a longer injury, is already on the player.
					If iChoice(1) = 3 And (PlayerList(iCallerList).InjuryID >= 55 Or PlayerList(iCallerList).TimeInjured > iChoice(3) * 7) Then
						bok = False
					End If

					If bok = True Then
						If League.IsMPLeague = True And League.GameType = SchoolType.iAssoc Then
							If CoachList(UserLoaded).TeamID > 0 Then
								'Create a suggestion and send to database
								Call CreateMPSuggestion(iChoice(3) * 7, iCallerList, 3, 3, iChoice(1) + 50, iSchool, 0, 50, iChoice(1))
							End If
						Else
							'generate a suggestion
							s = New clsSuggestion

							s.Length = iChoice(3) * 7
							s.Player = iCallerList
							s.SuggestedBy = 3
							s.SuggestedTo = 3

							' Gives IDs 51 to 53, with the multiplayer call passing 50 as the
							' category.
							s.SuggestionID = iChoice(1) + 50

							s.TeamID = iSchool
							s.TimeExpired = 0

							SuggestionList.Add(s)

							' Time away uses the same injury marking, substitution-matrix clearing
							' and depth-chart move as the attitude suspensions.
							If iChoice(1) = 3 Then
								'if injury flag, add injury
								p = PlayerList(iCallerList)

								p.InjuryID = 55
								p.TimeInjured = iChoice(3) * 7
								p.DayInjured = League.GameDate

								'remove player from rotation
								For x = 1 To 5
									For y = 1 To 22
										If TeamList(iSchool).GetSubMatrix(x, y) = p.PlayerID Then TeamList(iSchool).SetSubMatrix(0, x, y)
									Next y
								Next x

								For z = 1 To TeamList(iSchool).NumPlayers
									If TeamList(iSchool).GetDepthChart(z) = p.PlayerID Then
										For y = z To TeamList(iSchool).NumPlayers - 1
											TeamList(iSchool).SetDepthChart(TeamList(iSchool).GetDepthChart(y + 1), y)
										Next y

										TeamList(iSchool).SetDepthChart(p.PlayerID, TeamList(iSchool).NumPlayers)
										z = TeamList(iSchool).NumPlayers
									End If
								Next z

								p = Nothing
							End If
						End If
					End If

					' Returns to the player's top menu unless the time-away roll failed.
					If bStop = False Then
						'go back to old meeting
						sType = "playerinstruct1"
						sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your playing style"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your attitude"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Your grades"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response-endcall'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "End meeting"
						sResponse = sResponse & "</button>"

						g_webUI.html("#responsearea", sResponse, False)
					Else
						g_webUI.html("#responsearea", "", False)
						EndCall(g_webUI)
						CallTimerEnd(g_webUI)
						sType = ""
					End If

				End If
			End If
		ElseIf iGroupList = 1 Then
			'Recruit calls
			If TeamList(iSchool).QuestionsLeft > 0 Then
				' This branch runs only while QuestionsLeft is above 0. The opening recruit answer
				' picks a submenu: 0 opens general information, 1 opens pitch areas, 2 opens
				' bribes when allowed, and anything else says goodbye.
				If sType = "recruitinstruct1" Then
					sType = "recruit_ok"

					' The general information submenu has two numbered topics and a Back button
					' with its own id. Opening it costs no questions, and iSubjectList 1 routes
					' the next answer.
					If iChance = 0 Then
						iSubjectList = 1
						sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Let's talk about your parents"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "Let's discuss your interest in our school"
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response-back'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "[BACK]"
						sResponse = sResponse & "</button><br /><br /><br />"

						g_webUI.html("#responsearea", sResponse, False)
					ElseIf iChance = 1 Then
						' The pitch areas submenu shows seven topics. Buttons 1 to 7 arrive as
						' iChance 0 to 6, matching GetPlayerWants(1 to 7) and the RecruitSkills
						' columns written later.
						iSubjectList = 2

						'List of skills to check
						'Academics (0)
						'prestige (1)
						'Discipline (2)
						'playing time (3)
						'location (4)
						'confprestige (5)
						'Facilities (6)

						'Read in info from database on which details the player had unlocked during this recruiting cycle
						dictILResults = g_ownerDB(League.CoachLoaded).loadDataListSQL("SELECT * FROM RecruitSkills WHERE RecruitID = " & RecruitList(iCallerList).RecruitID)


						'0 = Not discussed yet
						sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"

						' With no row found, every iChoice2 slot keeps its default of 0, so all
						' seven topics show "No Info Yet". A nonzero column means that topic has
						' already been unlocked.
						If dictILResults.Count > 0 Then
							iChoice2(1) = dictILResults(0).Item("Academics")
							iChoice2(2) = dictILResults(0).Item("TeamPrestige")
							iChoice2(3) = dictILResults(0).Item("Discipline")
							iChoice2(4) = dictILResults(0).Item("PlayingTime")
							iChoice2(5) = dictILResults(0).Item("Location")
							iChoice2(6) = dictILResults(0).Item("ConfPrestige")
							iChoice2(7) = dictILResults(0).Item("Facilities")
						End If

						If iChoice2(1) = 0 Then
							sResponse = sResponse & "Academics <sup> No Info Yet</sup>"
						Else
							sResponse = sResponse & "Academics"
						End If
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"

						If iChoice2(2) = 0 Then
							sResponse = sResponse & "Team Prestige <sup> No Info Yet</sup>"
						Else
							sResponse = sResponse & "Team Prestige"
						End If
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"

						If iChoice2(3) = 0 Then
							sResponse = sResponse & "Coach Discipline <sup> No Info Yet</sup>"
						Else
							sResponse = sResponse & "Coach Discipline"
						End If
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"

						If iChoice2(4) = 0 Then
							sResponse = sResponse & "Playing Time <sup> No Info Yet</sup>"
						Else
							sResponse = sResponse & "Playing Time"
						End If
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response5'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"

						If iChoice2(5) = 0 Then
							sResponse = sResponse & "School Location <sup> No Info Yet</sup>"
						Else
							sResponse = sResponse & "School Location"
						End If
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response6'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"

						If iChoice2(6) = 0 Then
							sResponse = sResponse & "Conference Prestige <sup >No Info Yet</sup>"
						Else
							sResponse = sResponse & "Conference Prestige"
						End If
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response7'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"

						If iChoice2(7) = 0 Then
							sResponse = sResponse & "Program Facilities <sup> No Info Yet</sup>"
						Else
							sResponse = sResponse & "Program Facilities"
						End If
						sResponse = sResponse & "</button><br /><br /><br />"

						sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response-back'>"
						sResponse = sResponse & "<i class='quote left icon'></i>"
						sResponse = sResponse & "[BACK]"
						sResponse = sResponse & "</button><br /><br /><br />"

						g_webUI.html("#responsearea", sResponse, False)

					ElseIf iChance = 2 And League.AllowIllegalRec = True Then
						' The bribe submenu. A recruit who already holds a bribe from this school
						' is offered only Back.
						iSubjectList = 3

						sResponse = ""

						'Check for existing bribes from this school
						If RecruitList(iCallerList).GetBribes(iSchool) > 0 Then
							sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response-back'>"
							sResponse = sResponse & "<i class='quote left icon'></i>"
							sResponse = sResponse & "[BACK]"
							sResponse = sResponse & "</button><br /><br /><br />"

							g_webUI.html("#responsearea", sResponse, False)
						Else
							' Each offer appears only if CurrentBudget covers its cost. The button
							' ids stay fixed at 1 to 6, so offer n always arrives as iChance n -
							' 1. For example, a budget of 7000 shows only the first three offers.
							If TeamList(iSchool).CurrentBudget >= 1000 Then
								sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "How would you like some free gear? (cost $1000)"
								sResponse = sResponse & "</button><br /><br /><br />"
							End If

							If TeamList(iSchool).CurrentBudget >= 2000 Then
								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "Did you get the latest gaming system yet? (cost $2000)"
								sResponse = sResponse & "</button><br /><br /><br />"
							End If

							If TeamList(iSchool).CurrentBudget >= 5000 Then
								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "How would you like to be a VIP at tonight's concert? (cost $5000)"
								sResponse = sResponse & "</button><br /><br /><br />"
							End If


							If TeamList(iSchool).CurrentBudget >= 10000 Then
								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "We can give you ten large reasons to play for our school... (cost $10000)"
								sResponse = sResponse & "</button><br /><br /><br />"
							End If
							If TeamList(iSchool).CurrentBudget >= 20000 Then
								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response5'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "You know if you come to our school we have a sweet apartment we can put you in. (cost $20000)"
								sResponse = sResponse & "</button><br /><br /><br />"
							End If

							If TeamList(iSchool).CurrentBudget >= 35000 Then
								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response6'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "You got a car, kid? We can get you one if you come here. (cost $35000)"
								sResponse = sResponse & "</button><br /><br /><br />"

							End If

							sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response-back'>"
							sResponse = sResponse & "<i class='quote left icon'></i>"
							sResponse = sResponse & "[BACK]"
							sResponse = sResponse & "</button><br /><br /><br />"

							g_webUI.html("#responsearea", sResponse, False)
						End If
					Else
						'never mind, or illegal recruiting not allowed
						g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Goodbye Coach, talk to you later.</div>", False)
						' Reached by "Never mind", or by button 3 when bribes are off. Ends the
						' call without spending a question.
						g_webUI.html("#responsearea", "", False)
						EndCall(g_webUI)
						CallTimerEnd(g_webUI)
					End If
				ElseIf sType = "recruit_ok" Then
					' Every answer inside a recruit submenu first needs a 1 to 100 roll at or
					' below the coach's GetRecruiting(1). For example, a rating of 40 gives about
					' a 40% chance to get information.
					iTemp = RandomRange(1, 100)
					If iTemp <= CoachList(League.CoachLoaded).GetRecruiting(1) Then
						bok = True
					Else
						bok = False
					End If
					bStop = False

					'Common/circular responses
					If bok = False Then
						' One of five brush-offs. The first three cost 1 question and the last two
						' cost 2. The call returns to the recruit top menu.
						iTemp = RandomRange(1, 5)
						If iTemp = 1 Then
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Sorry Coach, I don't have anything to say about that. Anything else?</div>", False)
						ElseIf iTemp = 2 Then
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Sorry Coach, I was too busy tweeting @eltara. Anything else?</div>", False)
						ElseIf iTemp = 3 Then
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Coach, I lost our connection for a second. Anything else?</div>", False)
						ElseIf iTemp = 4 Then
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Hey Coach, I'm tired of talking. Can we talk another time?</div>", False)
						ElseIf iTemp = 5 Then
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Coach, I have some other things to do. Talk later, ok?</div>", False)
						End If
						If iTemp <= 3 Then
							Call UpdateQuestionsLeft(1)
						Else
							Call UpdateQuestionsLeft(2)
						End If
						If bStop = False Then
							sType = "recruitinstruct1"
							sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
							sResponse = sResponse & "<i class='quote left icon'></i>"
							sResponse = sResponse & "General Information"
							sResponse = sResponse & "</button><br /><br /><br />"

							sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
							sResponse = sResponse & "<i class='quote left icon'></i>"
							sResponse = sResponse & "Pitch Areas"
							sResponse = sResponse & "</button><br /><br /><br />"


							If League.AllowIllegalRec = True Then
								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "Bribes"
								sResponse = sResponse & "</button><br /><br /><br />"

								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "Never mind"
								sResponse = sResponse & "</button>"
							Else
								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "Never mind"
								sResponse = sResponse & "</button>"
							End If
							g_webUI.html("#responsearea", sResponse, False)

						Else
							g_webUI.html("#responsearea", "", False)
							EndCall(g_webUI)
							CallTimerEnd(g_webUI)
							sType = ""
						End If

					Else

						' Makes sure a RecruitSkills row keyed by iCallerList exists. It scans
						' every row, and if no RecruitID matches, it inserts one with parent info
						' locked and the other columns left at their table defaults.
						dictILResults = g_ownerDB(CoachList(UserLoaded).CoachID).loadDataListSQL("SELECT * FROM RecruitSkills")

						bInsertIL = True

						For Each irow As Dictionary(Of String, Object) In dictILResults
							'Read in to see if I already have a record
							If irow("RecruitID") = iCallerList Then
								bInsertIL = False
							End If

						Next

						If bInsertIL = True Then
							'we've never contacted this player before - add a row
							fixedParams = New List(Of Au.DataAccess.insertParameterSQLite)

							fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@RecruitID", .value = iCallerList})
							fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PARInfoUnlocked", .value = False})

							sSQL = "INSERT INTO RecruitSkills (RecruitID, PARInfoUnlocked) VALUES (@RecruitID, @PARInfoUnlocked)"

							g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, fixedParams)

						End If

						' Reloads just this recruit's row. The updates below read its current
						' TimesContacted and PARControl values and add to them.
						dictILResults = g_ownerDB(CoachList(UserLoaded).CoachID).loadDataListSQL("SELECT * FROM RecruitSkills WHERE RecruitID = " & iCallerList)

						' General information topics: 0 is the parents, 1 is the recruit's list of
						' schools. Both cost 1 question after the reply.
						If iSubjectList = 1 Then
							If iChance = 0 Then
								'Parent info (discover discipline tendencies, family background and wealth)

								fixedParams = New List(Of Au.DataAccess.insertParameterSQLite)
								' Unlocks parent info and counts the contact. PARControl rises by
								' 1 only when ParentInfluence is 4 or more; otherwise the old
								' value is written back.
								fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PARInfoUnlocked", .value = True})
								fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TimesContacted", .value = dictILResults(0).Item("TimesContacted") + 1})

								If RecruitList(iCallerList).ParentInfluence >= 4 Then
									fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PARControl", .value = dictILResults(0).Item("PARControl") + 1})
								Else
									fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PARControl", .value = dictILResults(0).Item("PARControl")})
								End If

								sSQL = "UPDATE RecruitSkills SET PARInfoUnlocked = @PARInfoUnlocked, TimesContacted = @TimesContacted, PARControl = @PARControl WHERE RecruitID = " & iCallerList

								g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, fixedParams)

								' The opening sentence depends on the household (one parent, or
								' otherwise both) and on ParentInfluence bands: 4 or more is
								' strict, 2 or more is moderate, anything lower is loose.
								If RecruitList(iCallerList).NumParents = 1 Then
									'one parent living at home
									If RecruitList(iCallerList).ParentInfluence >= 4 Then
										sTemp = "Well, I live with only one of my parents but it is still a very strict household."
									ElseIf RecruitList(iCallerList).ParentInfluence >= 2 Then
										sTemp = "Well, I live with only one of my parents and that's been tough but worked out ok I guess."
									Else
										sTemp = "Well, I live with only one of my parents but a lot of the time I'm sort of on my own anyway."
									End If
								Else
									'we live with both of our parents
									If RecruitList(iCallerList).ParentInfluence >= 4 Then
										sTemp = "OK, well I live with both of my parents and they're really strict and overbearing sometimes."
									ElseIf RecruitList(iCallerList).ParentInfluence >= 2 Then
										sTemp = "OK, well I live with both of my parents and they're pretty nice people."
									Else
										sTemp = "OK, well I live with both of my parents and they're really cool - they let me do pretty much what I like."
									End If
								End If

								'-Schools attended (handled on same screen)
								If (RecruitList(iCallerList).GetParentsSchools(1) = iSchool) And (RecruitList(iCallerList).GetParentsSchools(2) = iSchool) Then
									' School tradition: both parents' schools match the user's
									' team, one does, or neither. The school name comes from the
									' team record.
									sTemp = sTemp & " There's alot of " & TeamList(iSchool).GetSchoolName() & " tradition in our house since both of my parents are alumni."
								ElseIf (RecruitList(iCallerList).GetParentsSchools(1) = iSchool) Or (RecruitList(iCallerList).GetParentsSchools(2) = iSchool) Then
									sTemp = sTemp & " There's a little bit of " & TeamList(iSchool).GetSchoolName() & " tradition in our house since one of my parents graduated from there."
								Else
									sTemp = sTemp & " Neither of them attended your school."
								End If

								'-Wealth (use ParentsWealth figure to set dialog)

								If RecruitList(iCallerList).ParentsWealth <= 2 Then
									' Wealth bands: 2 or less, 3 to 5, 6 to 8, then above 8.
									sTemp = sTemp & " We really don't have much money at all so if it were not for basketball I probably wouldn't be able to go to college."
								ElseIf RecruitList(iCallerList).ParentsWealth <= 5 Then
									sTemp = sTemp & " We don't have a lot of money but we've managed to get by all these years."
								ElseIf RecruitList(iCallerList).ParentsWealth <= 8 Then
									sTemp = sTemp & " I grew up in a house where there was always enough money for just about anything I wanted."
								Else
									sTemp = sTemp & " We're very wealthy and money was never an object in the house."
								End If

								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>" & sTemp & "</div>", False)

							ElseIf iChance = 1 Then
								'Other schools
								'- RecruitList(icallerlist).GetPlayerTop(x) is the list of schools he is considering (and thus teams you would compete against)

								'find out if my team is on the top 10
								bok = False

								' Searches the recruit's top-10 list for the user's team. A later
								' match would overwrite iTemp2, so the last matching slot wins.
								For iTemp = 1 To 10
									If RecruitList(iCallerList).GetPlayerTop(iTemp) = iSchool Then
										bok = True
										iTemp2 = iTemp
									End If
								Next iTemp

								If bok = True Then
									' Rank bands: slot 1 is the top choice, 2 and 3 are top three,
									' 4 to 6 are on the list, and 7 to 10 are behind other
									' schools. Absent from the list gives the "not in the mix"
									' reply.
									If iTemp2 = 1 Then
										sTemp = "Coach, what can I say? You guys are number one on my list!"
									ElseIf iTemp2 <= 3 Then
										sTemp = "Coach, it's a tough call but I can tell you this - you're definitely in the top three."
									ElseIf iTemp2 <= 6 Then
										sTemp = "Coach, I can definitely see playing for you. You guys are definitely on my list of candidates."
									Else
										sTemp = "Coach, I won't lie - you're on the list but there's a couple of schools ahead of you guys at this point."
									End If
								Else
									sTemp = "Well Coach, as of right now you guys aren't in the mix. I don't know if that will change or not over time."
								End If

								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>" & sTemp & "</div>", False)

							End If

							Call UpdateQuestionsLeft(1)
						ElseIf iSubjectList = 2 Then
							' Each pitch topic copies the recruit's true GetPlayerWants value into
							' its RecruitSkills column, which removes "No Info Yet" from that
							' button. sType briefly holds the topic wording used in the reply.
							fixedParams = New List(Of Au.DataAccess.insertParameterSQLite)

							If iChance = 0 Then
								sType = "academics"

								fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Academics", .value = RecruitList(iCallerList).GetPlayerWants(1)})
								sSQL = "UPDATE RecruitSkills SET Academics = @Academics WHERE RecruitID = " & iCallerList

								g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, fixedParams)

							ElseIf iChance = 1 Then
								sType = "prestige"
								fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@TeamPrestige", .value = RecruitList(iCallerList).GetPlayerWants(2)})
								sSQL = "UPDATE RecruitSkills SET TeamPrestige = @TeamPrestige WHERE RecruitID = " & iCallerList

								g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, fixedParams)

							ElseIf iChance = 2 Then
								sType = "discipline"
								fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Discipline", .value = RecruitList(iCallerList).GetPlayerWants(3)})
								sSQL = "UPDATE RecruitSkills SET Discipline = @Discipline WHERE RecruitID = " & iCallerList

								g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, fixedParams)

							ElseIf iChance = 3 Then
								sType = "playing time"
								fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@PlayingTime", .value = RecruitList(iCallerList).GetPlayerWants(4)})
								sSQL = "UPDATE RecruitSkills SET PlayingTime = @PlayingTime WHERE RecruitID = " & iCallerList

								g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, fixedParams)

							ElseIf iChance = 4 Then
								sType = "playing close to home"
								fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Location", .value = RecruitList(iCallerList).GetPlayerWants(5)})
								sSQL = "UPDATE RecruitSkills SET Location = @Location WHERE RecruitID = " & iCallerList

								g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, fixedParams)

							ElseIf iChance = 5 Then
								sType = "conference prestige"
								fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@ConfPrestige", .value = RecruitList(iCallerList).GetPlayerWants(6)})
								sSQL = "UPDATE RecruitSkills SET ConfPrestige = @ConfPrestige WHERE RecruitID = " & iCallerList

								g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, fixedParams)

							ElseIf iChance = 6 Then
								sType = "facilities"
								fixedParams.Add(New Au.DataAccess.insertParameterSQLite With {.name = "@Facilities", .value = RecruitList(iCallerList).GetPlayerWants(7)})
								sSQL = "UPDATE RecruitSkills SET Facilities = @Facilities WHERE RecruitID = " & iCallerList

								g_ownerDB(CoachList(UserLoaded).CoachID).preparedInsert(sSQL, fixedParams)
							End If

							'rank according to recruitlist(icallerlist).getplayerwants

							If RecruitList(iCallerList).GetPlayerWants(iChance + 1) = 1 Then
								'1: Lowest priority
								sTemp = "Coach, " & sType & " is at the bottom of my priority list."
							ElseIf RecruitList(iCallerList).GetPlayerWants(iChance + 1) <= 3 Then
								'2, 3: Not a big concern
								sTemp = "Coach, " & sType & " is not a big concern to me."
							ElseIf RecruitList(iCallerList).GetPlayerWants(iChance + 1) <= 7 Then
								'4, 5, 6, 7: One factor among others
								sTemp = "Coach, " & sType & " is going to factor into my decision but it's only one of the things I am considering."
							ElseIf RecruitList(iCallerList).GetPlayerWants(iChance + 1) <= 9 Then
								'8, 9: Very important to the process
								sTemp = "Coach, " & sType & " is very important to me. This is a big factor in my decision."
							ElseIf RecruitList(iCallerList).GetPlayerWants(iChance + 1) = 10 Then
								'10: Number 1 priority for recruit
								sTemp = "Coach, " & sType & " is my number one priority in looking for a school to play for."
							End If

							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>" & sTemp & "</div>", False)

							' Each pitch answer costs 1 or 2 questions. sType goes back to
							' "recruit_ok" so the next click stays in this submenu.
							Call UpdateQuestionsLeft(RandomRange(1, 2))
							sType = "recruit_ok"

						ElseIf iSubjectList = 3 Then
							'bribe acceptance chance is weighted between low family wealth and low personality
							iTemp2 = 0

							' Acceptance threshold: Int((11 - ParentsWealth) / 10 * w) + Int((100
							' - Personality) / 100 * (100 - w)), where w grows from 30 to 80 with
							' the offer size. Bigger offers weigh family wealth more. For example,
							' gear with ParentsWealth 3 and Personality 60 gives 24 + 28 = 52.
							If iChance = 0 Then
								iTemp2 = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 30) + Int(((100 - RecruitList(iCallerList).Personality) / 100 * 70))
							ElseIf iChance = 1 Then
								iTemp2 = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 40) + Int(((100 - RecruitList(iCallerList).Personality) / 100 * 60))
							ElseIf iChance = 2 Then
								iTemp2 = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 50) + Int(((100 - RecruitList(iCallerList).Personality) / 100 * 50))
							ElseIf iChance = 3 Then
								iTemp2 = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 60) + Int(((100 - RecruitList(iCallerList).Personality) / 100 * 40))
							ElseIf iChance = 4 Then
								iTemp2 = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 70) + Int(((100 - RecruitList(iCallerList).Personality) / 100 * 30))
							ElseIf iChance = 5 Then
								iTemp2 = Int((11 - RecruitList(iCallerList).ParentsWealth) / 10 * 80) + Int(((100 - RecruitList(iCallerList).Personality) / 100 * 20))
							End If

							' The bribe is accepted when this 1 to 100 roll is at or below the
							' threshold. With the 52 above, rolls 1 to 52 succeed.
							iTemp = RandomRange(1, 100)

							'This determines the success or failure of the attempted bribe
							If iTemp <= iTemp2 Then
								'bribe succeeded
								g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>All right, Coach. I like the sound of that and will think it over. I will expect you to come through for me if I sign with you.</div>", False)
								' Records the offer level (1 to 6) against the school. That makes
								' the bribe submenu show only Back next time.
								RecruitList(iCallerList).SetBribes(iChance + 1, iSchool)
								' A successful bribe takes its cost from CurrentBudget and adds
								' interest equal to the cost in thousands. For example, $5000 adds
								' 5 and $35000 adds 35. Failed attempts cost no budget.
								If iChance = 0 Then
									TeamList(iSchool).CurrentBudget = TeamList(iSchool).CurrentBudget - 1000
									RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) + 1
								ElseIf iChance = 1 Then
									TeamList(iSchool).CurrentBudget = TeamList(iSchool).CurrentBudget - 2000
									RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) + 2
								ElseIf iChance = 2 Then
									TeamList(iSchool).CurrentBudget = TeamList(iSchool).CurrentBudget - 5000
									RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) + 5
								ElseIf iChance = 3 Then
									TeamList(iSchool).CurrentBudget = TeamList(iSchool).CurrentBudget - 10000
									RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) + 10
								ElseIf iChance = 4 Then
									TeamList(iSchool).CurrentBudget = TeamList(iSchool).CurrentBudget - 20000
									RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) + 20
								ElseIf iChance = 5 Then
									TeamList(iSchool).CurrentBudget = TeamList(iSchool).CurrentBudget - 35000
									RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) + 35
								End If

								' After an accepted bribe the recruit stays on the line, and the
								' top menu is redrawn with the same layout rules as AIAnswerCall.
								sType = "recruitinstruct1"
								sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "General Information"
								sResponse = sResponse & "</button><br /><br /><br />"

								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "Pitch Areas"
								sResponse = sResponse & "</button><br /><br /><br />"

								If League.AllowIllegalRec = True Then
									sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
									sResponse = sResponse & "<i class='quote left icon'></i>"
									sResponse = sResponse & "Bribes"
									sResponse = sResponse & "</button><br /><br /><br />"

									sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
									sResponse = sResponse & "<i class='quote left icon'></i>"
									sResponse = sResponse & "Never mind"
									sResponse = sResponse & "</button>"
								Else
									sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
									sResponse = sResponse & "<i class='quote left icon'></i>"
									sResponse = sResponse & "Never mind"
									sResponse = sResponse & "</button>"
								End If

								g_webUI.html("#responsearea", sResponse, False)
							Else
								' On failure, the gap between roll and threshold picks the
								' reaction. With threshold 52, a roll of 80 (gap 28) is the
								' offended reply, which costs gear 2 interest. A roll of 70 (gap
								' 18) is the milder reply, which costs 1. Either way the call
								' ends.
								If iTemp - iTemp2 >= 25 Then
									'awful/shocking
									g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Coach, come on man that's insulting to me. I would hope you know I'm not that kind of person and I'm sorry to find out that you recruit that way.</div>", False)

									If iChance = 0 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 2
									ElseIf iChance = 1 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 4
									ElseIf iChance = 2 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 10
									ElseIf iChance = 3 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 15
									ElseIf iChance = 4 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 25
									ElseIf iChance = 5 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 40
									End If
								Else
									'inappropriate
									g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Coach, to be honest I'm not really comfortable with that. I'm not available to the highest bidder you know. I think I better go now, I don't like where this conversation went.</div>", False)

									If iChance = 0 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 1
									ElseIf iChance = 1 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 2
									ElseIf iChance = 2 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 4
									ElseIf iChance = 3 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 6
									ElseIf iChance = 4 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 8
									ElseIf iChance = 5 Then
										RecruitList(iCallerList).Interest(iSchool) = RecruitList(iCallerList).Interest(iSchool) - 10
									End If
								End If

								' Every failed bribe hangs up, regardless of the reaction.
								g_webUI.html("#responsearea", "", False)
								EndCall(g_webUI)
								CallTimerEnd(g_webUI)
								sType = ""
							End If

							' Runs for every bribe attempt, successful or not, charging 2 or 3
							' questions even after the call has ended.
							Call UpdateQuestionsLeft(RandomRange(2, 3))
						End If
					End If
				ElseIf sType = "recruit_noint" Then
					'recruit is not interested - either say goodbye or try to get him to listen

					If iChance = 0 Then
						' Accepting the refusal costs 1 question and ends the call.
						g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Thank you, Coach. Good luck to you as well.</div>", False)
						g_webUI.html("#responsearea", "", False)

						Call UpdateQuestionsLeft(1)
						EndCall(g_webUI)
						CallTimerEnd(g_webUI)
						sType = ""
					Else
						' Pushing on passes when the roll is at most Int(GetRecruiting(1) * 0.5) -
						' 10. For example, a rating of 60 gives 20, so rolls 1 to 20 pass. Ratings
						' of 21 or lower give a limit of 0 or below, which rolls starting at 1
						' never meet.
						iTemp = RandomRange(1, 100)

						'Randomized opportunity for wooing an uninterested player to really listen to your
						'pitch since he declined to do so in the first place
						If iTemp <= Int(CoachList(League.CoachLoaded).GetRecruiting(1) * 0.5) - 10 Then
							' A recruit won over gains 1 interest in the user's team, costs 1 to 3
							' questions, and gets the normal recruit top menu.
							RecruitList(iCallerList).SetInterest(RecruitList(iCallerList).GetInterest(iSchool) + 1, iSchool)

							Call UpdateQuestionsLeft(RandomRange(1, 3))
							sType = "recruitinstruct1"

							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK Coach, I'll listen. What would you like to talk about?.</div>", False)

							sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
							sResponse = sResponse & "<i class='quote left icon'></i>"
							sResponse = sResponse & "General Information"
							sResponse = sResponse & "</button><br /><br /><br />"

							sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
							sResponse = sResponse & "<i class='quote left icon'></i>"
							sResponse = sResponse & "Pitch Areas"
							sResponse = sResponse & "</button><br /><br /><br />"

							If League.AllowIllegalRec = True Then
								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "Bribes"
								sResponse = sResponse & "</button><br /><br /><br />"

								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "Never mind"
								sResponse = sResponse & "</button>"
							Else
								sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
								sResponse = sResponse & "<i class='quote left icon'></i>"
								sResponse = sResponse & "Never mind"
								sResponse = sResponse & "</button>"
							End If
							g_webUI.html("#responsearea", sResponse, False)
						Else

							' A failed push costs 2 or 3 questions and ends the call.
							g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Coach, don't bother contacting me again.</div>", False)
							g_webUI.html("#responsearea", "", False)
							Call UpdateQuestionsLeft(RandomRange(2, 3))
							EndCall(g_webUI)
							CallTimerEnd(g_webUI)
							sType = ""
						End If
					End If
				End If
			Else
				'out of questions
				g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>Coach, didn't you say you had some other things to take care of?</div>", False)

				' With no questions left, any recruit answer ends the call, and vbNoCall also
				' blocks starting another call.
				g_webUI.html("#responsearea", "", False)
				EndCall(g_webUI)
				CallTimerEnd(g_webUI)
				g_webUI.executeJavaScript("vbNoCall()")

			End If
		Else
			'Athletic director - set schedule preference
			TeamList(CoachList(League.CoachLoaded).TeamID).ScheduleLevel = iChance + 1

			' Athletic director: the chosen button (1 to 5) was stored in ScheduleLevel just
			' before this line, on the team of League.CoachLoaded. Any answer ends the call after
			' this reply.
			g_webUI.html("#callerresponse", "<div class='ui big black inverted basic label'><i class='quote left icon'></i>OK I will do my best but can't promise anything.</div>", False)
			g_webUI.html("#responsearea", "", False)

			EndCall(g_webUI)
			CallTimerEnd(g_webUI)
			sType = ""
		End If

	End Sub
	''' <summary>
	''' Redraws the recruit top menu and resets sType to "recruitinstruct1", so the next answer is
	''' read as an opening choice again. No questions are spent. The button layout matches
	''' AIAnswerCall's.
	''' </summary>
	Public Sub loadResetRecruitResponse()
		Dim sResponse As String

		sType = "recruitinstruct1"
		sResponse = "<button class='ui large labeled ddscb-blue icon button' id='btn-response1'>"
		sResponse = sResponse & "<i class='quote left icon'></i>"
		sResponse = sResponse & "General Information"
		sResponse = sResponse & "</button><br /><br /><br />"

		sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response2'>"
		sResponse = sResponse & "<i class='quote left icon'></i>"
		sResponse = sResponse & "Pitch Areas"
		sResponse = sResponse & "</button><br /><br /><br />"

		If League.AllowIllegalRec = True Then
			sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
			sResponse = sResponse & "<i class='quote left icon'></i>"
			sResponse = sResponse & "Bribes"
			sResponse = sResponse & "</button><br /><br /><br />"

			sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response4'>"
			sResponse = sResponse & "<i class='quote left icon'></i>"
			sResponse = sResponse & "Never mind"
			sResponse = sResponse & "</button>"
		Else
			sResponse = sResponse & "<button class='ui large labeled ddscb-blue icon button' id='btn-response3'>"
			sResponse = sResponse & "<i class='quote left icon'></i>"
			sResponse = sResponse & "Never mind"
			sResponse = sResponse & "</button>"
		End If
		g_webUI.html("#responsearea", sResponse, False)
	End Sub
	''' <summary>
	''' Public way to end the call from outside loadResponse, with the same two-step teardown and
	''' sType reset used by the internal ending paths.
	''' </summary>
	Public Sub loadEndCall()
		EndCall(g_webUI)
		CallTimerEnd(g_webUI)
		sType = ""
	End Sub
	''' <summary>
	''' Subtracts the given cost from the user team's QuestionsLeft with no lower limit. A negative
	''' count makes GetTimeLeft report 0, and loadResponse's check for a count above zero sends the
	''' next recruit answer to the out-of-questions reply. The page's vbLoadTime script is then run.
	''' </summary>
	Private Sub UpdateQuestionsLeft(ByVal iMinus As Integer)
		Dim iTeam As Integer

		iTeam = CoachList(UserLoaded).TeamID
		TeamList(iTeam).QuestionsLeft = TeamList(iTeam).QuestionsLeft - iMinus
		g_webUI.executeJavaScript("vbLoadTime()")
	End Sub

End Class
