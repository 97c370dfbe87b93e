' Builds and drives the side menu that is included in the app's pages. When a page finishes
' loading, OnLoadEnd fills the menu's regions with the stage label, the login and team dropdown
' items, the advance or play button, the mail and alert badges, the coach and game notes and
' one-time linked-league messages, and then passes role flags to the page script. The other public
' functions are called from the page script with a JSON object, and each either navigates with
' GoToPage or returns a dictionary for the script to act on. State is shared mostly through
' globals such as UserLoaded, League.CoachLoaded, League.TeamLoaded, sActiveForm and sLastForm,
' which the login and office handlers set and the load and navigation handlers read. The
' bPageLoaded field links OnLoadEnd to loadTeamMenu, so the first team-menu call after each load
' only records the load instead of navigating.
Imports ElectricUI
Imports ElectricUI.Au

Public Class sidemenu
    Implements IPageIncludeHandler

    ''' <summary>
    ''' Set to False at the start of every OnLoadEnd. loadTeamMenu sets it back to True on its first
    ''' call afterwards and navigates only on later calls.
    ''' </summary>
    Dim bPageLoaded As Boolean
    ''' <summary>
    ''' These four 'T'/'F' strings are rebuilt on every OnLoadEnd and sent to updateSideMenuStatus
    ''' as quoted JavaScript arguments. This one is 'T' only for the commissioner login, where
    ''' UserLoaded is 0.
    ''' </summary>
    Dim sCommish As String
    ''' <summary>
    ''' 'T' for the commissioner and for a coach whose TeamID is above zero; 'F' for a coach without
    ''' a team.
    ''' </summary>
    Dim sCoach As String
    ''' <summary>
    ''' 'T' exactly when League.IsMPLeague is True.
    ''' </summary>
    Dim sMP As String
    ''' <summary>
    ''' Mirrors MPCommishLogin, which loadOffice sets to True for commissioner logins and for
    ''' multiplayer high-school coach logins.
    ''' </summary>
    Dim sMPCommish As String

    ''' <summary>
    ''' Required by IPageIncludeHandler. Nothing is prepared before the page loads; the menu is
    ''' filled in OnLoadEnd.
    ''' </summary>
    Public Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As Collections.Specialized.NameValueCollection) Implements IPageIncludeHandler.OnLoadStart

    End Sub

    ''' <summary>
    ''' Left empty; nothing is registered with the page script when its JavaScript context is
    ''' created.
    ''' </summary>
    Public Sub JavaScriptContextCreated(webui As WebUI) Implements IPageIncludeHandler.JavaScriptContextCreated

    End Sub

    ''' <summary>
    ''' Runs after each page that includes the side menu has loaded, and rebuilds every dynamic part
    ''' of the menu from the current league state. Each step writes into its own element ID. Order
    ''' matters where values are reused: the role flags and sh must be set before
    ''' updateSideMenuStatus is called. Mail is read from the logged-in coach's owner database or
    ''' from the commissioner database. Notes are read from the loaded coach's database, and the
    ''' first time a coach's notes are shown a CoachNotes row is inserted.
    ''' </summary>
    Public Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Collections.Specialized.NameValueCollection) Implements IPageIncludeHandler.OnLoadEnd
        Dim bCanTrade As Boolean
        Dim bPlay As Boolean
        Dim bAdvance As Boolean

        Dim sNotes As String

        Dim dr As New List(Of Dictionary(Of String, Object))
        Dim sTitle As String
        Dim iMail As Integer
        Dim iAlerts As Integer
        Dim sAlerts As String
        Dim sAdvance As String
        Dim sPlay As String
        Dim iItems As Integer
        Dim params As New List(Of DataAccess.insertParameterSQLite)
        Dim sql As String

        Dim sCurrentDiv As String
        Dim sh As String

        ' Arms loadTeamMenu, so its next call only sets the flag back to True instead of
        ' navigating away from the page that just loaded.
        bPageLoaded = False

        'team logo, stage
        sTitle = "<i class='calendar alternate outline icon'></i>"
        ' The stage text from GetStage follows the calendar icon and is wrapped in bold when it is
        ' written to #stage.
        sTitle = sTitle & GetStage()
        webui.html("#stage", "<b>" & sTitle & "</b>", False)

        ' Builds the team browser for all teams (conference 0). loadConfModal rebuilds it for a
        ' single conference when one is picked.
        SetupModal(0)

        'generate team dropdowns
        webui.html("#ddselectlogin", getLogins(), False)
        webui.html("#ddselectteam", getTeams(), False)

        'check advance
        bAdvance = GetAdvance()
        ' Converted to 'T'/'F' because updateSideMenuStatus receives these values as quoted
        ' strings.
        If bAdvance = True Then
            sAdvance = "T"
        Else
            sAdvance = "F"
        End If

        'check play
        bPlay = GetPlaySim()
        If bPlay = True Then
            sPlay = "T"
        Else
            sPlay = "F"
        End If

        'change button
        If bAdvance = True Then
            ' Advance takes priority over Play/Sim. When GetAdvance and GetPlaySim both return
            ' True, only the advance button is shown. When neither returns True, the button area
            ' is set to an empty string.
            sCurrentDiv = "<div id='mnuAdvance'>"
            ' For the GameDate values listed here the label is always Advance, and day 316 gets
            ' View Show. On any other date the label is Advance only when AutoOffseason is on or
            ' the commissioner is logged in (UserLoaded 0), and View Stage otherwise. For example,
            ' GameDate 141 with a coach logged in and AutoOffseason off shows View Stage.
            If League.GameDate = 57 Or League.GameDate = 65 Or League.GameDate = 68 Or League.GameDate = 70 _
                    Or League.GameDate = 72 Or League.GameDate = 75 Or League.GameDate = 77 Or League.GameDate = 78 _
                    Or League.GameDate = 86 Or League.GameDate = 89 Or League.GameDate = 91 Or League.GameDate = 92 _
                    Or League.GameDate = 99 Or League.GameDate = 106 Or League.GameDate = 113 Or League.GameDate = 120 _
                    Or League.GameDate = 127 Or League.GameDate = 134 Or League.GameDate = 148 Or League.GameDate = 155 _
                    Or League.GameDate = 162 Or League.GameDate = 169 Or League.GameDate = 176 Or League.GameDate = 183 _
                    Or League.GameDate = 190 Or League.GameDate = 339 Or League.GameDate = 365 Then
                sCurrentDiv = sCurrentDiv + "<button class='bluebutton'>Advance &nbsp;&nbsp;<i class='arrow alternate circle right icon'></i></button>"
            ElseIf League.GameDate = 316 Then
                sCurrentDiv = sCurrentDiv + "<button class='bluebutton'>View Show &nbsp;&nbsp;<i class='arrow alternate circle right icon'></i></button>"
            Else
                If League.AutoOffseason = True Or UserLoaded = 0 Then
                    sCurrentDiv = sCurrentDiv + "<button class='bluebutton'>Advance &nbsp;&nbsp;<i class='arrow alternate circle right icon'></i></button>"
                Else
                    sCurrentDiv = sCurrentDiv + "<button class='bluebutton'>View Stage &nbsp;&nbsp;<i class='arrow alternate circle right icon'></i></button>"
                End If
            End If

            sCurrentDiv = sCurrentDiv + "</div>"

            webui.html("#menubutton", sCurrentDiv, False)
        ElseIf bPlay = True Then
            ' The Play/Sim button has no date-dependent label; it is wrapped in a div with id
            ' mnuPlay instead of mnuAdvance.
            sCurrentDiv = "<div id='mnuPlay'>"
            sCurrentDiv = sCurrentDiv + "<button class='bluebutton'>Play/Sim &nbsp;&nbsp;<i class='arrow alternate circle right icon'></i></button>"
            sCurrentDiv = sCurrentDiv + "</div>"

            webui.html("#menubutton", sCurrentDiv, False)
        Else
            sCurrentDiv = ""

            webui.html("#menubutton", sCurrentDiv, False)
        End If

        'notifications
        If UserLoaded > 0 Then     'coach
            ' A UserLoaded above zero is a coach login and zero is the commissioner; the
            ' commissioner is always flagged as having a team.
            sCommish = "F"
            ' UserLoaded is used directly as the CoachList index here, and again for the mail
            ' database below.
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                sCoach = "T"
            Else
                sCoach = "F"
            End If
        Else    'commish
            sCommish = "T"
            sCoach = "T"
        End If

        If League.IsMPLeague = True Then        'multiplayer
            sMP = "T"
        Else
            sMP = "F"
        End If

        If MPCommishLogin = True Then    'commish
            sMPCommish = "T"
        Else
            sMPCommish = "F"
        End If

        iMail = 0
        If UserLoaded > 0 Then
            ' Each coach has an owner database, chosen by that coach's CoachID; the commissioner
            ' reads the shared commissioner database instead.
            dr = g_ownerDB(CoachList.Item(UserLoaded).CoachID).loadDataListSQL("SELECT * FROM Emails ORDER BY Day DESC")
        Else
            dr = g_commishDB.loadDataListSQL("SELECT * FROM Emails ORDER BY Day DESC")
        End If

        For Each m As Dictionary(Of String, Object) In dr
            ' Only rows addressed to UserLoaded and still unread (Read = 0) are counted, so the
            ' commissioner's count uses rows whose CoachID is 0.
            If m("CoachID") = UserLoaded AndAlso m("Read") = 0 Then
                iMail = iMail + 1
            End If
        Next

        If iMail > 0 Then
            ' A count above zero turns the envelope white and adds a blue pointing label with the
            ' number; for example, three unread rows show 3 beside Inbox.
            webui.html("#mnuEmail", "<i class='left envelope icon' style='color:white'></i><b>Inbox</b><div class='ui left pointing ddscb-blue tiny label'>" & iMail & "</div>", False)
        Else
            webui.html("#mnuEmail", "<i class='left envelope icon'></i><b>Inbox</b>", False)
        End If

        ' sh is 'N' when no previous form is recorded (empty or 'NO'), when the last form was
        ' BoxScore, or when BoxScore is the active form; in every other case it is 'Y'.
        If (sLastForm = "" Or sLastForm = "NO" Or sLastForm = "BoxScore") Or sActiveForm = "BoxScore" Then
            sh = "N"
        Else
            sh = "Y"
        End If

        ' Arguments are positional: team, user, advance, play, active form, commish, coach, MP, MP
        ' commish, sh and game type. The two IDs are written as bare numbers and the rest inside
        ' single quotes, so this order must match the script function's parameters.
        webui.executeJavaScript("_e.include.updateSideMenuStatus(" & League.TeamLoaded & "," & UserLoaded & ",'" & sAdvance & "','" & sPlay & "','" & sActiveForm & "','" & sCommish & "','" & sCoach & "','" & sMP & "','" & sMPCommish & "','" & sh & "','" & League.GameType & "')")

        'notifications
        iAlerts = 0

        ' The alert badge follows the inbox pattern: a white bell and a red count label when
        ' GetAlertCount returns more than zero, and a plain bell otherwise.
        iAlerts = GetAlertCount()
        If iAlerts > 0 Then
            webui.html("#mnuAlerts", "<i class='left bell icon' style='color:white'></i><b>Alerts</b><div class='ui left pointing red tiny label'>" & iAlerts & "</div>", False)
        Else
            webui.html("#mnuAlerts", "<i class='left bell icon'></i><b>Alerts</b>", False)
        End If

        'alerts
        sAlerts = GetAlerts()
        ' The text from GetAlerts is placed as markup inside a description div in #alerttext.
        webui.html("#alerttext", "<div class='description'>" & sAlerts & "</div>", False)

        ' Both notes panels are written only when a coach is loaded. With the commissioner
        ' (CoachLoaded 0), neither #notesform nor #gamenotesform is touched.
        If League.CoachLoaded > 0 Then
            'coach notes
            dr = g_ownerDB(CoachList.Item(League.CoachLoaded).CoachID).loadDataListSQL("SELECT * FROM CoachNotes")
            ' Rows are counted only to learn whether the loaded coach's database already holds a
            ' CoachNotes row.
            iItems = 0
            For Each mt As Dictionary(Of String, Object) In dr     'check for existing record
                iItems = iItems + 1
            Next

            ' Seeds a single 'No notes' row. The UPDATE in loadSaveNotes has no WHERE clause and
            ' inserts nothing, so without a row here a save would change nothing.
            If iItems = 0 Then           'does not exist - create it
                Dim params5 As New List(Of DataAccess.insertParameterSQLite)
                params5.Add(New DataAccess.insertParameterSQLite With {
                     .name = "@Notes",
                     .value = "No notes"
                 })

                params5.Add(New DataAccess.insertParameterSQLite With {
                    .name = "@CoachID",
                    .value = League.CoachLoaded
                })

                sql = "INSERT INTO CoachNotes (Notes, CoachID) VALUES (@Notes, @CoachID)"
                g_ownerDB(CoachList.Item(League.CoachLoaded).CoachID).preparedInsert(sql, params5, Nothing)
            End If

            sNotes = ""
            ' Read again after the possible insert, so a newly seeded row is shown on this same
            ' load.
            dr = g_ownerDB(CoachList.Item(League.CoachLoaded).CoachID).loadDataListSQL("SELECT * FROM CoachNotes")
            ' If several rows exist, each pass overwrites sNotes, so the last row returned is the
            ' one displayed.
            For Each mt As Dictionary(Of String, Object) In dr
                ' Stored notes hold line breaks as the literal text &#013;&#010; (see
                ' loadSaveNotes). They are first turned back into LF so that HtmlEncode does not
                ' escape their ampersands, then the text is encoded, then each LF is restored to
                ' the reference. For example, a stored 'a&#013;&#010;<b>' becomes
                ' 'a&#013;&#010;&lt;b&gt;', which the textarea shows as two lines.
                sNotes = System.Net.WebUtility.HtmlEncode(CStr(mt("Notes")).Replace("&#013;&#010;", vbLf)).Replace(vbLf, "&#013;&#010;")
            Next

            sCurrentDiv = "<div class='field'>"
            sCurrentDiv = sCurrentDiv & "<textarea id='txtNotes' style='background-color:#333333; color:white'>" & sNotes & "</textarea>"
            sCurrentDiv = sCurrentDiv & "</div>"
            webui.html("#notesform", sCurrentDiv, False)

            'game notes
            sNotes = ""
            ' &#013;&#010; is a CR LF character reference and gives a line break inside the
            ' textarea.
            sNotes = "PLAYER REMINDERS &#013;&#010; -----------------------------------"
            ' Game notes list suggestions only for a coach who has a team; a coach without one
            ' sees 'No Team' under the header.
            If CoachList.Item(League.CoachLoaded).TeamID > 0 Then
                bCanTrade = False
                ' SuggestionList is walked by 1-based index, from 1 to its Count.
                For x As Integer = 1 To SuggestionList.Count
                    With SuggestionList.Item(x)
                        ' A suggestion is listed when its player's TeamID equals the coach's team
                        ' and time remains (Length above TimeExpired). For example, Length 14,
                        ' TimeExpired 5 and GameDate 100 list it as ending on ConvertDate(109).
                        If PlayerList.Item(.Player).TeamID = CoachList.Item(League.CoachLoaded).TeamID And .Length > .TimeExpired Then
                            ' bCanTrade only records whether at least one suggestion was listed,
                            ' which decides whether the fallback line below is added.
                            bCanTrade = True
                            ' Each entry takes two lines: the player's full name, then an indented
                            ' suggestion name with its end date, joined by the same CR LF
                            ' reference used in the header.
                            sNotes = sNotes & "&#013;&#010;" & PlayerList.Item(.Player).GetFirstName & " " & PlayerList.Item(.Player).GetLastName _
                                & "&#013;&#010;     " & GetSuggestionName(.SuggestionID) & " - ends " & ConvertDate(League.GameDate + .Length - .TimeExpired)
                        End If
                    End With
                Next

                If bCanTrade = False Then
                    sNotes = sNotes & "&#013;&#010;No Current Player Suggestions"
                End If
            Else
                sNotes = sNotes & "&#013;&#010;No Team"
            End If

            sCurrentDiv = "<div class='field'>"
            ' This text is written into the textarea as built, without the HtmlEncode step used
            ' for the coach notes.
            sCurrentDiv = sCurrentDiv & "<textarea id='txtGameNotes' style='background-color:#333333; color:white'>" & sNotes & "</textarea>"
            sCurrentDiv = sCurrentDiv & "</div>"
            webui.html("#gamenotesform", sCurrentDiv, False)

        End If

        ' Each message appears only while LinkedModalShown is False. On GameDate 1, 339 or 365 the
        ' flag is set True, #linkedmodalmessage is filled and vbActivateLinkedModal is called. On
        ' any other date nothing is shown and the flag keeps its value.
        If League.IsLinkedLeague = True And LinkedModalShown = False Then
            sCurrentDiv = ""
            If League.GameDate = 1 Then
                ' The flag is set before the message is shown, so reloading a page on the same
                ' date does not show the message a second time.
                LinkedModalShown = True
                sCurrentDiv = "<div class='ui inverted red message'>"
                sCurrentDiv = sCurrentDiv & "<div class='header'>"
                sCurrentDiv = sCurrentDiv & "Budgeting Stage"
                sCurrentDiv = sCurrentDiv & "</div>"
                sCurrentDiv = sCurrentDiv & "<p>Remember that once you have finished with today's stage (or if you choose the option in the email inbox to skip part or all of the summer) be sure to save. After saving go to DDS: Pro Basketball and if you are creating a new league then do so and choose this league file to link it to during setup. Then advance your new DDS:PB league through the rookie class import stage.</p>"
                sCurrentDiv = sCurrentDiv & "<p>If you already have a DDS: Pro Basketball league running that this league has previously been linked to then after saving go to DDS: Pro Basketball and advance your league past the rookie class import stage before moving on further here.</p>"
                sCurrentDiv = sCurrentDiv & "<p>In either scenario once you have advanced your DDS: Pro Basketball league passed the rookie import stage then try To align the game dates similarly in the two games as you go through the basketball season for best results. Make sure you are saving here in DDS:CB because unless you are saving during the season then the data file that links to DDS:PB does not update.</p>"
                sCurrentDiv = sCurrentDiv & "</div>"

                webui.html("#linkedmodalmessage", sCurrentDiv, False)
                g_webUI.executeJavaScript("vbActivateLinkedModal()")
            ElseIf League.GameDate = 339 Then
                LinkedModalShown = True
                sCurrentDiv = "<div class='ui inverted red message'>"
                sCurrentDiv = sCurrentDiv & "<div class='header'>"
                sCurrentDiv = sCurrentDiv & "League Awards"
                sCurrentDiv = sCurrentDiv & "</div>"
                sCurrentDiv = sCurrentDiv & "<p>Now that your season is at the League Awards stage make sure that your DDS:Pro Basketball season is also at the League Awards stage and save in both games.</p>"
                sCurrentDiv = sCurrentDiv & "<p>With both games at the League Awards stage now progress through DDS:CB until you have passed the End Season stage here.</p>"
                sCurrentDiv = sCurrentDiv & "<p>Once you have passed the End Seaon stage here <b>SAVE YOUR DDS:CB GAME</b> and then go to DDS: Pro Basketball and begin the League Awards stage there. It is at this point that DDS: Pro Basketball will pull in the final rookie class. After you have finished the awards in DDS: Pro Basketball be sure to save then as well.</p>"
                sCurrentDiv = sCurrentDiv & "</div>"

                webui.html("#linkedmodalmessage", sCurrentDiv, False)
                g_webUI.executeJavaScript("vbActivateLinkedModal()")
            ElseIf League.GameDate = 365 Then
                LinkedModalShown = True
                sCurrentDiv = "<div class='ui inverted red message'>"
                sCurrentDiv = sCurrentDiv & "<div class='header'>"
                sCurrentDiv = sCurrentDiv & "End Season"
                sCurrentDiv = sCurrentDiv & "</div>"
                sCurrentDiv = sCurrentDiv & "<p>Your DDS:Pro Basketball season should currently be saved at the League Awards stage. Now progress with the End Season stage here and when you are finished be sure to save here.</p>"
                sCurrentDiv = sCurrentDiv & "<p>Once you have passed the End Seaon stage and saved here then go to DDS: Pro Basketball and begin the League Awards stage there. It is at this point that DDS: Pro Basketball will pull in the final rookie class. After you have finished the awards in DDS: Pro Basketball be sure to save then as well.</p>"
                sCurrentDiv = sCurrentDiv & "<p>After that point you then need to run the entire off-season in DDS: Pro Basketball. Continue playing in DDS: Pro Basketball all the way until you are at the stage to import the next rookie class and then continue on here past the Budgeting stage.</p>"
                sCurrentDiv = sCurrentDiv & "</div>"

                webui.html("#linkedmodalmessage", sCurrentDiv, False)
                g_webUI.executeJavaScript("vbActivateLinkedModal()")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Required by IPageIncludeHandler; nothing is released when the page closes.
    ''' </summary>
    Public Sub CloseDown(webui As WebUI) Implements IPageIncludeHandler.CloseDown

    End Sub

    ''' <summary>
    ''' Called from the page script when a conference logo is picked. iConf is 0 for the league logo
    ''' (whose image id is conf0) and is otherwise used as the ConferenceList index. SetupModal
    ''' writes the new grid straight into #viewteams, so nothing is returned.
    ''' </summary>
    Function loadConfModal(webui As WebUI, jsonObj As Object) As Object
        Dim iConf As Integer

        iConf = HelperLib.getValueFromJSDataObject(jsonObj, "iConf", Nothing)
        SetupModal(iConf)

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the login dropdown items and, as a side effect, writes the user picture, the clothes
    ''' overlay and the job logo area through g_webUI. Human coaches are gathered into parallel
    ''' 1-based arrays of CoachID and full name, sorted by name, and listed after a Commissioner
    ''' item with data-value 0. The exception is a multiplayer league without a commissioner login,
    ''' where only the logged-in coach is offered.
    ''' </summary>
    Private Function getLogins() As Object
        Dim newHTML As New Text.StringBuilder()
        Dim x As Integer
        Dim y As Integer
        Dim sPicURL As String

        ' Parallel arrays: slot 0 is unused and slots 1 to 363 hold one human coach each, so the
        ' same index in both arrays always refers to the same coach.
        Dim iCoachIndex() As Integer = New Integer(363) {}
        Dim sCoachName() As String = New String(363) {}
        Dim iTotalCoaches As Integer
        Dim iTemp As Integer
        Dim sTemp As String

        iTotalCoaches = 0

        ' Clears the first TeamList.Count slots before the human coaches are packed in from slot
        ' 1.
        For x = 1 To TeamList.Count
            sCoachName(x) = ""
            iCoachIndex(x) = 0
        Next

        For x = 1 To CoachList.Count
            With CoachList.Item(x)
                If .IsHuman = True Then
                    iTotalCoaches = iTotalCoaches + 1

                    ' The item's data-value carries the CoachID, not the CoachList position.
                    iCoachIndex(iTotalCoaches) = .CoachID
                    sCoachName(iTotalCoaches) = .GetFirstName & " " & .GetLastName
                End If
            End With
        Next

        ' Exchange sort by name that swaps the IDs in step, so each name keeps its CoachID. For
        ' example, Smith (7) and Adams (3) end as Adams (3), Smith (7). The > on strings follows
        ' Option Compare, which is binary by default, so uppercase sorts before lowercase.
        For x = 1 To iTotalCoaches   'start temp array sort
            For y = x + 1 To iTotalCoaches
                If sCoachName(x) > sCoachName(y) Then
                    sTemp = sCoachName(x)
                    sCoachName(x) = sCoachName(y)
                    sCoachName(y) = sTemp

                    iTemp = iCoachIndex(x)
                    iCoachIndex(x) = iCoachIndex(y)
                    iCoachIndex(y) = iTemp
                End If
            Next
        Next

        ' Only a multiplayer login without commissioner rights is limited to its own entry; every
        ' other case gets the full sorted list.
        If League.IsMPLeague = True Then    'mp league - commish or user
            If MPCommishLogin = True Then        'commish
                newHTML.Append("<div class='item' data-value='0'>Commissioner</div>")

                For x = 1 To iTotalCoaches
                    newHTML.Append("<div class='item' data-value='" & iCoachIndex(x) & "'>" & sCoachName(x) & "</div>")
                Next
            Else    'user
                ' In this branch UserLoaded is used as the CoachList index, and the single entry's
                ' data-value is that coach's CoachID.
                With CoachList.Item(UserLoaded)
                    newHTML.Append("<div class='item' data-value='" & .CoachID & "'>" & .GetFirstName & " " & .GetLastName & "</div>")
                End With
            End If
        Else    'normal
            newHTML.Append("<div class='item' data-value='0'>Commissioner</div>")

            For x = 1 To iTotalCoaches
                newHTML.Append("<div class='item' data-value='" & iCoachIndex(x) & "'>" & sCoachName(x) & "</div>")
            Next
        End If

        'update picture
        If UserLoaded > 0 Then       'coach login
            With CoachList.Item(UserLoaded)
                ' The photo is used only if its file exists under the league coach photo path;
                ' otherwise default.png is shown and the clothes image is blanked.
                If fileExists(League.GetCoachPhotoPath() & .GetCoachPhoto) = True Then
                    sPicURL = "disk://graphics/coaches/" & .GetCoachPhoto()
                    g_webUI.html("#imguser", "<img src='" & sPicURL & "' style='max-width:57px; max-height:42px';>", False)

                    ' Photos whose name starts with 'fac/' get a clothes overlay chosen by
                    ' CoachStyle. For example, CoachStyle 4 loads clothes/4.png, and a CoachStyle
                    ' of 0 or less falls back to 1.png.
                    If .GetCoachPhoto.Substring(0, 4) = "fac/" Then
                        If .CoachStyle > 0 Then
                            sPicURL = CoachList.Item(UserLoaded).CoachStyle & ".png"
                            g_webUI.html("#imgclothes", "<img src='disk://graphics/coaches/clothes/" & sPicURL & "' style='max-width:57px; max-height:42px'>", False)
                        Else
                            g_webUI.html("#imgclothes", "<img src='disk://graphics/coaches/clothes/1.png' style='max-width:57px; max-height:42px'>", False)
                        End If
                    Else
                        g_webUI.html("#imgclothes", "<image src=''>", False)
                    End If
                Else
                    g_webUI.html("#imguser", "<img src='disk://graphics/coaches/default.png' style='max-width:57px; max-height:42px'>", False)
                    g_webUI.html("#imgclothes", "<image src=''>", False)
                End If

                ' A coach with a team gets that team's logo, carrying a teamID attribute and the
                ' teamfull-link class, followed by four yourteam-link icons whose pagename is
                ' staff, roster, depth or strategy.
                If .TeamID > 0 Then     'team avail for login
                    sPicURL = "<center><a teamID = " & .TeamID & " class ='teamfull-link'><image src='disk://graphics/logos/" & TeamList.Item(.TeamID).GetLogoPath & "' style='height:25px; width:25px; cursor:pointer'></a></center>"
                    sPicURL = sPicURL & "<a pagename='staff' class='yourteam-link'><i class='clipboard small icon' style='color:#D4D5D9; cursor:pointer'></i></a>"
                    sPicURL = sPicURL & "<a pagename='roster' class='yourteam-link'><i class='users small icon' style='color:#D4D5D9; cursor:pointer'></i></a>"
                    sPicURL = sPicURL & "<a pagename='depth' class='yourteam-link'><i class='sitemap small icon' style='color:#D4D5D9; cursor:pointer'></i></a>"
                    sPicURL = sPicURL & "<a pagename='strategy' class='yourteam-link'><i class='chess small icon' style='color:#D4D5D9; cursor:pointer'></i></a>"
                    g_webUI.html("#joblogo", sPicURL, False)
                Else        'no team
                    ' A coach without a team sees only the league logo, at 35px instead of 25px.
                    g_webUI.html("#joblogo", "<center><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "' style='height:35px; width:35px'></center>", False)
                End If
            End With
        Else    'commish logged in
            ' The commissioner always gets the default picture and an empty clothes image.
            g_webUI.html("#imguser", "<img src='disk://graphics/coaches/default.png' style='max-width:57px; max-height:42px'>", False)
            g_webUI.html("#imgclothes", "<img src=''>", False)

            ' Only multiplayer association leagues add the two icons with ids btnmpshowusers and
            ' btnmpshowteams under a smaller league logo.
            If League.IsMPLeague = True And League.GameType = SchoolType.iAssoc Then       'mp league show user and team images
                sPicURL = "<center><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "' style='height:25px; width:25px'></center>"
                sPicURL = sPicURL & "<center><i class='user check small icon' style='color:#D4D5D9; cursor:pointer' id='btnmpshowusers'></i>&nbsp;&nbsp;<i class='basketball ball small icon' style='color:#D4D5D9; cursor:pointer' id='btnmpshowteams'></i>"

                g_webUI.html("#joblogo", sPicURL, False)
            Else        'regular league show note for logoed league
                g_webUI.html("#joblogo", "<center><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "' style='height:42px; width:42px'></center>", False)
            End If
        End If

        Return newHTML.ToString()
    End Function

    ''' <summary>
    ''' Builds the team dropdown grouped by conference. Conferences are sorted by name, and each is
    ''' shown as a header item with data-value 0, its logo and its abbreviation. Its teams follow,
    ''' sorted by school name, with data-value set to TeamID.
    ''' </summary>
    Private Function getTeams() As Object
        Dim newHTML As New Text.StringBuilder()
        Dim iTeams As Integer
        Dim x As Integer
        Dim y As Integer
        Dim t As Integer
        Dim z As Integer

        ' Conference slots 1 to 35 and team slots 1 to 19 are usable; slot 0 is never read.
        Dim sConfName() As String = New String(35) {}
        Dim iConfID() As Integer = New Integer(35) {}
        Dim sTeamName() As String = New String(19) {}
        Dim iTeamID() As Integer = New Integer(19) {}

        Dim sTemp As String
        Dim iTemp As Integer
        Dim sConf As String

        For x = 1 To ConferenceList.Count
            sConfName(x) = ConferenceList.Item(x).GetConfName()
            iConfID(x) = ConferenceList.Item(x).ConferenceID
        Next

        ' Bubble sort with ConferenceList.Count passes of adjacent swaps. The IDs move with the
        ' names, so position x ends with the x-th name alphabetically.
        For x = 1 To ConferenceList.Count
            For y = 1 To ConferenceList.Count - 1
                If sConfName(y) > sConfName(y + 1) Then
                    sTemp = sConfName(y)
                    sConfName(y) = sConfName(y + 1)
                    sConfName(y + 1) = sTemp

                    iTemp = iConfID(y)
                    iConfID(y) = iConfID(y + 1)
                    iConfID(y + 1) = iTemp
                End If
            Next
        Next

        For x = 1 To ConferenceList.Count
            ' Slots 1 to 18 are cleared before each conference, so team names from the previous
            ' conference do not remain.
            For z = 1 To 18
                iTeamID(z) = 0
                sTeamName(z) = ""
            Next

            ' The sorted ConferenceID is used as the ConferenceList index, so this relies on
            ' conference IDs matching list positions.
            iTeams = ConferenceList.Item(iConfID(x)).NumTeams
            For y = 1 To iTeams
                ' GetTeams(y) gives a TeamList index; the TeamID stored next to the name is read
                ' from that team.
                t = ConferenceList.Item(iConfID(x)).GetTeams(y)
                sTeamName(y) = TeamList.Item(t).GetSchoolName
                iTeamID(y) = TeamList.Item(t).TeamID
            Next

            For z = 1 To iTeams                 'start temp array sort
                For y = 1 To iTeams - 1
                    If sTeamName(y) > sTeamName(y + 1) Then
                        sTemp = sTeamName(y)
                        sTeamName(y) = sTeamName(y + 1)
                        sTeamName(y + 1) = sTemp

                        iTemp = iTeamID(y)
                        iTeamID(y) = iTeamID(y + 1)
                        iTeamID(y + 1) = iTemp
                    End If
                Next
            Next

            ' The header's data-value is 0, and loadTeamMenu leaves TeamLoaded unchanged when it
            ' receives an i1 of 0.
            newHTML.Append("<div Class='item' data-value='" & 0 & "'>&nbsp;&nbsp;&nbsp;&nbsp;<image src='disk://graphics/logos/assn/" & ConferenceList.Item(iConfID(x)).GetLogoPath & "'><b>" & ConferenceList.Item(iConfID(x)).GetConfAbbrev & "</b></div>")
            For z = 1 To iTeams
                ' A space is added before the length check. A name of 17 or more characters is
                ' therefore cut to its first 17, while a 16-character name is kept with its
                ' trailing space (17 characters).
                sConf = sTeamName(z) & " "

                If sConf.Length > 17 Then
                    ' The TeamID is used as the TeamList index for the logo path.
                    newHTML.Append("<div Class='item' data-value='" & iTeamID(z) & "' style='font-size:11px'><image src='disk://graphics/logos/" & TeamList.Item(iTeamID(z)).GetLogoPath & "'> " & sConf.Substring(0, 17) & "</div>")
                Else
                    newHTML.Append("<div Class='item' data-value='" & iTeamID(z) & "' style='font-size:11px'><image src='disk://graphics/logos/" & TeamList.Item(iTeamID(z)).GetLogoPath & "'> " & sConf & "</div>")
                End If

            Next
        Next

        Return newHTML.ToString()
    End Function

    ''' <summary>
    ''' Fills two regions of the team browser. #viewleagues gets the league logo (id conf0) followed
    ''' by each conference logo, sorted by name, with id conf plus ConferenceID. #viewteams gets a
    ''' six-column grid of team logos and full names: all teams when iConf is 0, or one conference
    ''' otherwise. Team logos carry a teamID attribute and the teamfull-link class.
    ''' </summary>
    Private Sub SetupModal(iConf As Integer)
        Dim x As Integer
        Dim y As Integer
        Dim t As Integer

        Dim sConfName() As String = New String(35) {}
        Dim iConfID() As Integer = New Integer(35) {}
        Dim sTemp As String
        Dim iTemp As Integer
        Dim sItemHTML As String

        Dim items As Integer
        Dim sTeamName() As String = New String(363) {}
        Dim iTeamID() As Integer = New Integer(363) {}

        For x = 1 To ConferenceList.Count
            sConfName(x) = ConferenceList.Item(x).GetConfName()
            iConfID(x) = ConferenceList.Item(x).ConferenceID
        Next

        ' Same name-and-ID bubble sort used in getTeams.
        For x = 1 To ConferenceList.Count                               'start temp array sort
            For y = 1 To ConferenceList.Count - 1
                If sConfName(y) > sConfName(y + 1) Then
                    sTemp = sConfName(y)
                    sConfName(y) = sConfName(y + 1)
                    sConfName(y + 1) = sTemp

                    iTemp = iConfID(y)
                    iConfID(y) = iConfID(y + 1)
                    iConfID(y + 1) = iTemp
                End If
            Next
        Next

        sItemHTML = "<span data-tooltip='All Teams' data-position='top left' data-inverted=''><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "' style='height:35px;width:35px' id='conf0'>&nbsp;&nbsp;&nbsp;&nbsp;</span>"

        For x = 1 To ConferenceList.Count
            ' Tooltips on the first 17 conference logos open upward and the rest open downward.
            If x <= 17 Then
                sItemHTML = sItemHTML & "<span data-tooltip='" & ConferenceList.Item(iConfID(x)).GetConfName() & "' data-position='top left' data-inverted=''><image src='disk://graphics/logos/assn/" & ConferenceList.Item(iConfID(x)).GetLogoPath & "' style='height:35px;width:35px' id='conf" & ConferenceList.Item(iConfID(x)).ConferenceID & "'>&nbsp;&nbsp;&nbsp;&nbsp;</span>"
            Else
                sItemHTML = sItemHTML & "<span data-tooltip='" & ConferenceList.Item(iConfID(x)).GetConfName() & "' data-position='bottom left' data-inverted=''><image src='disk://graphics/logos/assn/" & ConferenceList.Item(iConfID(x)).GetLogoPath & "' style='height:35px;width:35px' id='conf" & ConferenceList.Item(iConfID(x)).ConferenceID & "'>&nbsp;&nbsp;&nbsp;&nbsp;</span>"
            End If
        Next
        g_webUI.html("#viewleagues", sItemHTML, False)

        If iConf = 0 Then       'all teams
            ' All-teams mode: the arrays hold slots 1 to 363, and every team in TeamList is added
            ' in list order before sorting.
            For x = 1 To TeamList.Count
                sTeamName(x) = ""
                iTeamID(x) = 0
            Next

            items = 0
            For x = 1 To TeamList.Count
                items = items + 1

                ' Names combine school and mascot, and the sort below uses this combined string.
                sTeamName(items) = TeamList.Item(x).GetSchoolName & " " & TeamList.Item(x).GetMascotName()
                iTeamID(items) = TeamList.Item(x).TeamID
            Next
        Else
            ' iConf is used as the ConferenceList index, matching the id given to each conference
            ' logo above.
            For x = 1 To ConferenceList.Item(iConf).NumTeams
                sTeamName(x) = ""
                iTeamID(x) = 0
            Next

            items = 0
            For x = 1 To ConferenceList.Item(iConf).NumTeams
                items = items + 1

                t = ConferenceList.Item(iConf).GetTeams(x)
                sTeamName(items) = TeamList.Item(t).GetSchoolName & " " & TeamList.Item(t).GetMascotName()
                iTeamID(items) = TeamList.Item(t).TeamID
            Next
        End If

        ' Adjacent-swap sort over the first items entries, keeping each TeamID beside its name.
        For x = 1 To items                 'start temp array sort
            For y = 1 To items - 1
                If sTeamName(y) > sTeamName(y + 1) Then
                    sTemp = sTeamName(y)
                    sTeamName(y) = sTeamName(y + 1)
                    sTeamName(y + 1) = sTemp

                    iTemp = iTeamID(y)
                    iTeamID(y) = iTeamID(y + 1)
                    iTeamID(y + 1) = iTemp
                End If
            Next
        Next

        sItemHTML = "<div class='ui six column grid'>"
        For x = 1 To items
            sItemHTML = sItemHTML & "<div class='ui column'>"
            ' The TeamID is used as the TeamList index for the logo path.
            sItemHTML = sItemHTML & "<center><a teamID = " & iTeamID(x) & " class ='teamfull-link'><image src='disk://graphics/logos/" & TeamList.Item(iTeamID(x)).GetLogoPath & "' style='height:100px;width:100px'></a><br>" & sTeamName(x) & "</center>"
            sItemHTML = sItemHTML & "</div>"
        Next

        sItemHTML = sItemHTML & "</div>"
        g_webUI.html("#viewteams", sItemHTML, False)
    End Sub

    ''' <summary>
    ''' Calls AdvanceClick and returns a dictionary for the page script. When it returns True, the
    ''' reply sets action and reload to True with an empty nextpage, and sActiveForm becomes 'NO'.
    ''' Otherwise reload is False, and on the listed dates action is False and nextpage names the
    ''' stage page. On any other date with a False result, the reply holds only reload.
    ''' </summary>
    Function loadAdvance(webui As WebUI, jsonObj As Object) As Object
        Dim dr As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim bItem As Boolean

        bItem = AdvanceClick(webui)
        If bItem = True Then
            dr.Add("action", True)
            dr.Add("reload", True)
            dr.Add("nextpage", "")

            ' 'NO' is the same marker loadLogin uses when it resets the form history.
            sActiveForm = "NO"
        Else
            dr.Add("reload", False)

            If League.GameDate = 1 Then
                dr.Add("action", False)
                ' On a False result from AdvanceClick, GameDate 1 opens the budgeting page.
                dr.Add("nextpage", "budgeting.html")
            ElseIf League.GameDate = 22 Or League.GameDate = 26 Or League.GameDate = 29 Or League.GameDate = 33 _
                    Or League.GameDate = 36 Or League.GameDate = 40 Or League.GameDate = 43 Or League.GameDate = 47 _
                    Or League.GameDate = 50 Or League.GameDate = 53 Then
                dr.Add("action", False)
                dr.Add("nextpage", "recruittransfers.html")
            ElseIf League.GameDate = 56 Then
                dr.Add("action", False)
                dr.Add("nextpage", "summertravel.html")
            ElseIf League.GameDate = 141 Then
                dr.Add("action", False)
                ' GameDate 141 sends the commissioner (UserLoaded 0) to commishschedule.html and a
                ' coach to setupschedule.html.
                If UserLoaded = 0 Then
                    dr.Add("nextpage", "commishschedule.html")
                Else
                    dr.Add("nextpage", "setupschedule.html")
                End If
            ElseIf League.GameDate = 316 Then
                dr.Add("action", False)
                ' When g_iSound is 1, the cutscene page under html/cutscenes opens instead of the
                ' plain stage page; the same choice is made for day 339.
                If g_iSound = 1 Then
                    dr.Add("nextpage", "html/cutscenes/cs_selectionshow.html")
                Else
                    dr.Add("nextpage", "selectionshow.html")
                End If
            ElseIf League.GameDate = 339 Then
                dr.Add("action", False)
                If g_iSound = 1 Then
                    dr.Add("nextpage", "html/cutscenes/cs_awards.html")
                Else
                    dr.Add("nextpage", "yearawards.html")
                End If

            ElseIf League.GameDate = 344 Then
                dr.Add("action", False)
                dr.Add("nextpage", "jobsearch.html")
            ElseIf League.GameDate = 351 Then
                dr.Add("action", False)
                dr.Add("nextpage", "hirestaff.html")
            ElseIf League.GameDate = 358 Then
                dr.Add("action", False)
                dr.Add("nextpage", "yearendtasks.html")
            End If
        End If

        Return dr
    End Function

    Function loadDaySchedule(webui As WebUI, jsonObj As Object) As Object
        ' Both flags are cleared before the day schedule opens.
        bArePlayingGame = False
        CanUsePriorSimDay = False

        webui.GoToPage("dayschedule.html", True)

        Return Nothing
    End Function

    Function loadNextPage(webui As WebUI, jsonObj As Object) As Object
        Dim sPage As String

        ' Opens whatever page name arrives in nextpage, without checking it.
        sPage = HelperLib.getValueFromJSDataObject(jsonObj, "nextpage", Nothing)
        webui.GoToPage(sPage, True)

        Return Nothing
    End Function

    ''' <summary>
    ''' Sets the loaded team from i1 unless i1 is 0, then reopens the page matching sActiveForm so
    ''' that it shows the new team. The first call after OnLoadEnd only sets bPageLoaded and does
    ''' not navigate, though the team is still updated. Forms not listed here leave the page
    ''' unchanged, and CommishOffice goes to teamroster.html.
    ''' </summary>
    Function loadTeamMenu(webui As WebUI, jsonObj As Object) As Object
        Dim iTeam As Integer

        iTeam = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)
        If iTeam <> 0 Then
            League.TeamLoaded = iTeam
        End If

        If bPageLoaded = True Then
            If sActiveForm = "Dashboard" Then          'dashboard
                webui.GoToPage("dashboard.html", True)
            ElseIf sActiveForm = "Staff" Then       'team staff
                webui.GoToPage("staff.html", True)
            ElseIf sActiveForm = "Roster" Then       'team roster
                webui.GoToPage("teamroster.html", True)
            ElseIf sActiveForm = "Stats" Then         'team stats
                webui.GoToPage("teamstats.html", True)
            ElseIf sActiveForm = "IncomingRecruits" Then
                webui.GoToPage("incomingrecruits.html", True)
            ElseIf sActiveForm = "Depth" Then       'team depth
                webui.GoToPage("depth.html", True)
            ElseIf sActiveForm = "Strategy" Then      'team strategy
                webui.GoToPage("strategy.html", True)
            ElseIf sActiveForm = "Insights" Then
                webui.GoToPage("insights.html", True)
            ElseIf sActiveForm = "TeamSchedule" Then      'team schedule
                webui.GoToPage("teamschedule.html", True)
            ElseIf sActiveForm = "TeamInfo" Then      'team info
                webui.GoToPage("teaminfo.html", True)
            ElseIf sActiveForm = "TeamHistory" Then      'team history
                webui.GoToPage("teamhistory.html", True)
            ElseIf sActiveForm = "CommishOffice" Then
                webui.GoToPage("teamroster.html", True)
            End If
        Else
            bPageLoaded = True
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' i1 is 0 for the commissioner and otherwise is used as the CoachList index of the coach
    ''' logging in. The form history is reset first, and in multiplayer leagues the board choice and
    ''' task slots are cleared too. Then UserLoaded and League.CoachLoaded are set together, which
    ''' the other handlers rely on.
    ''' </summary>
    Function loadLogin(webui As WebUI, jsonObj As Object) As Object
        EmptyBackStack = True
        sActiveForm = "NO"
        sLastForm = sActiveForm

        Dim i As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)

        'check to see if mp league.  if so reset some things
        If League.IsMPLeague = True Then
            BoardChoice = 0

            ' Task slots 1 to 15 are zeroed, so a new multiplayer login does not inherit the
            ' previous user's assignments.
            For x As Integer = 1 To 15
                TaskPlayer(x) = 0
                TaskID(x) = 0
            Next
        End If

        'login
        If i = 0 Then       'commish
            ' The previous user is kept in LastUser before switching to the commissioner.
            LastUser = UserLoaded
            UserLoaded = 0
            League.CoachLoaded = UserLoaded

            webui.GoToPage("html/commishoffice.html", True)
        Else        'user
            UserLoaded = i
            League.CoachLoaded = UserLoaded

            ' A coach with a team has that team loaded and opens the dashboard. A coach without
            ' one has TeamLoaded set to 0 and opens the office page.
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                League.TeamLoaded = CoachList.Item(UserLoaded).TeamID
                webui.GoToPage("html/dashboard.html", True)
            Else
                League.TeamLoaded = 0
                webui.GoToPage("html/office.html", True)
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Saves the coach notes text (s1) to the owner database of the logged-in coach, chosen by
    ''' UserLoaded, which loadLogin keeps equal to League.CoachLoaded. The UPDATE has no WHERE
    ''' clause, so it changes every CoachNotes row in that database; this relies on OnLoadEnd having
    ''' seeded the row.
    ''' </summary>
    Function loadSaveNotes(webui As WebUI, jsonObj As Object) As Object
        Dim mt As New List(Of Dictionary(Of String, Object))

        'coach notes
        Dim params1 As New List(Of DataAccess.insertParameterSQLite)
        Dim sNotes As String
        Dim sql As String
        Dim sLineBreak As String

        sLineBreak = "&#013;&#010;"
        sNotes = HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing)
        ' Textarea values arrive with LF line breaks, so replacing Chr(10) alone covers them.
        ' Storing them as CR LF character references lets OnLoadEnd HTML-encode the text for the
        ' textarea markup and keep the same line breaks.
        sNotes = sNotes.Replace(Chr(10), sLineBreak)

        ' For example, 'a' LF 'b' from the textarea is stored as 'a&#013;&#010;b'.
        params1 = New List(Of DataAccess.insertParameterSQLite)

        params1.Add(New DataAccess.insertParameterSQLite With {
              .name = "@Notes",
              .value = sNotes
          })
        sql = "UPDATE CoachNotes SET Notes = @Notes"
        g_ownerDB(CoachList.Item(UserLoaded).CoachID).preparedInsert(sql, params1, Nothing)

        Return Nothing
    End Function

    ''' <summary>
    ''' Coaches get TeamLoaded from their own team (0 without one) and open office.html. The
    ''' commissioner gets TeamLoaded 0 and opens commishoffice.html.
    ''' </summary>
    Function loadOffice(webui As WebUI, jsonObj As Object) As Object
        'when user is logged in - click 'team'
        '   league.coachloaded - id of coach logged into
        'when commish is logged in - click 'team'
        '   league.coachloaded - 0

        'when clicked - calls function to set league.coachloaded to hold the UserLoaded as a guide

        'coach login    
        If UserLoaded > 0 Then
            ' Single-player coach logins clear MPCommishLogin. In multiplayer, association leagues
            ' leave it unchanged and high-school leagues set it True.
            If League.IsMPLeague = False Then         'single player
                MPCommishLogin = False

                If CoachList.Item(UserLoaded).TeamID > 0 Then
                    League.TeamLoaded = CoachList.Item(UserLoaded).TeamID
                Else
                    League.TeamLoaded = 0
                End If
            Else          'multi-player
                If League.GameType = SchoolType.iAssoc Then     'assoc only

                ElseIf League.GameType = SchoolType.iHighSchool Then       'hs
                    MPCommishLogin = True
                End If

                If CoachList.Item(UserLoaded).TeamID > 0 Then
                    League.TeamLoaded = CoachList.Item(UserLoaded).TeamID
                Else
                    League.TeamLoaded = 0
                End If
            End If

            'UserLoaded = ID of the user logged in
            'League.CoachLoaded = ID of the user as well

            webui.GoToPage("html/office.html", True)
        ElseIf UserLoaded = 0 Then       'commish login
            MPCommishLogin = True            'true = the user checking it is the commish, false = the user checking it is the coach
            League.TeamLoaded = 0
            webui.GoToPage("html/commishoffice.html", True)
        End If

        'page:
        '   always update the buttons based on the starting locations - commish = teamroster, user = dashboard

        Return Nothing
    End Function

    ''' <summary>
    ''' Blocks recruiting on GameDate 56 or earlier, on 365, and for the commissioner (CoachLoaded
    ''' 0), showing a toast in each case. For example, GameDate 57 with a coach loaded returns True.
    ''' Both loadRecruiting and loadGoBack's Recruit case use this check.
    ''' </summary>
    Private Function CheckAllowRecruiting() As Boolean
        Dim bItem As Boolean

        If League.GameDate <= 56 Or League.GameDate = 365 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('Recruiting is not available until June 26!')")
            bItem = False
        ElseIf League.CoachLoaded = 0 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('The commissioner cannot enter the recruting screen')")
            bItem = False
        Else
            bItem = True
        End If

        Return bItem
    End Function

    Function loadRecruiting(webui As WebUI, jsonObj As Object) As Object
        If CheckAllowRecruiting() = True Then
            webui.GoToPage("html/recruiting.html", True)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Allowed only when the loaded coach holds slot 1 (GetCoachID(1)) on a team. If that is the
    ''' team already loaded it is kept; otherwise the coach's own team is loaded when the coach
    ''' holds slot 1 there. AndAlso skips the TeamList lookup when TeamLoaded or the coach's TeamID
    ''' is 0.
    ''' </summary>
    Function loadAssign(webui As WebUI, jsonObj As Object) As Object
        If League.CoachLoaded = 0 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('The commissioner cannot enter the coach assignments screen')")
        Else
            If League.TeamLoaded > 0 AndAlso TeamList.Item(League.TeamLoaded).GetCoachID(1) = League.CoachLoaded Then   'recruiting coach on team already loaded
                webui.GoToPage("html/assignments.html", True)
            Else
                If CoachList.Item(League.CoachLoaded).TeamID > 0 AndAlso TeamList.Item(CoachList.Item(League.CoachLoaded).TeamID).GetCoachID(1) = League.CoachLoaded Then       'recruiting coach is on a team but a different team is loaded
                    League.TeamLoaded = CoachList.Item(League.CoachLoaded).TeamID
                    webui.GoToPage("html/assignments.html", True)
                Else
                    g_webUI.executeJavaScript("_e.include.msgboxToast('You cannot enter the coach assignments screen')")
                End If
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Only a loaded coach with a team can open practice, and that coach's team always becomes the
    ''' loaded team first.
    ''' </summary>
    Function loadPractice(webui As WebUI, jsonObj As Object) As Object
        If League.CoachLoaded = 0 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('The commissioner cannot enter the practice plan screen')")
        Else
            If CoachList.Item(League.CoachLoaded).TeamID > 0 Then  'coach on a team
                League.TeamLoaded = CoachList.Item(League.CoachLoaded).TeamID
                webui.GoToPage("html/practice.html", True)
            Else        'no team
                g_webUI.executeJavaScript("_e.include.msgboxToast('You cannot enter the practice plan screen')")
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the waiting text for the page script, chosen by GameDate. For example, 134 gets the
    ''' schedules message, 56 the travel message, and any unlisted date the generic one.
    ''' </summary>
    Function loadMessage(webui As WebUI, jsonObj As Object) As Object
        Dim newob As New Dictionary(Of String, Object)
        Dim sMessage As String

        If League.GameDate = 56 Then
            sMessage = "Finalizing travel and initializing recruiting. Please be patient as this process will take longer than others"
        ElseIf League.GameDate = 57 Or League.GameDate = 70 Or League.GameDate = 77 Or League.GameDate = 78 _
                Or League.GameDate = 91 Or League.GameDate = 92 Or League.GameDate = 99 Or League.GameDate = 106 _
                Or League.GameDate = 113 Or League.GameDate = 120 Or League.GameDate = 127 Or League.GameDate = 141 _
                Or League.GameDate = 148 Then
            sMessage = "Processing Recruiting. Please be patient while this process completes"
        ElseIf League.GameDate = 134 Then
            sMessage = "Processing Recruiting and Creating Schedules. Please be patient as this process will take longer than some others"
        ElseIf League.GameDate = 155 Or League.GameDate = 162 Or League.GameDate = 169 Or League.GameDate = 176 _
                Or League.GameDate = 183 Or League.GameDate = 190 Then
            sMessage = "Processing Recruiting and Running Practices. Please be patient as this process will take longer than some others"
        ElseIf League.GameDate = 365 Then
            sMessage = "Processing season ending items. Please be patient as this process may take a few minutes"
        Else
            sMessage = "Please be patient while this process completes"
        End If

        newob.Add("message", sMessage)

        Return newob
    End Function

    ''' <summary>
    ''' Reopens the page recorded in sLastForm; an unknown value does nothing. The Recruit, Assign
    ''' and Practice cases repeat the checks from their load functions. Assign and Practice show no
    ''' toast when they refuse, so the user simply stays where they are.
    ''' </summary>
    Function loadGoBack(webui As WebUI, jsonObj As Object) As Object
        If sLastForm = "LeagueMedia" Then
            webui.GoToPage("leaguemedia_daily.html", True)
        ElseIf sLastForm = "LeagueMags" Then
            webui.GoToPage("leaguemedia_mags.html", True)
        ElseIf sLastForm = "Standings" Then
            webui.GoToPage("standings.html", True)
        ElseIf sLastForm = "Quads" Then
            webui.GoToPage("quads.html", True)
        ElseIf sLastForm = "LeagueLeaders" Then
            webui.GoToPage("leaders.html", True)
        ElseIf sLastForm = "RecruitRankings" Then
            webui.GoToPage("recruitrankings.html", True)
        ElseIf sLastForm = "Almanac" Then
            webui.GoToPage("almanac.html", True)
        ElseIf sLastForm = "Lineage" Then
            webui.GoToPage("lineage.html", True)
        ElseIf sLastForm = "Tournaments" Then
            webui.GoToPage("tournaments.html", True)
        ElseIf sLastForm = "Search" Then
            webui.GoToPage("search.html", True)
        ElseIf sLastForm = "Compare" Then
            webui.GoToPage("compare.html", True)
        ElseIf sLastForm = "Office" Then
            webui.GoToPage("office.html", True)
        ElseIf sLastForm = "CommishOffice" Then
            webui.GoToPage("commishoffice.html", True)
        ElseIf sLastForm = "Email" Then
            webui.GoToPage("email.html", True)
        ElseIf sLastForm = "Recruit" Then
            ' The date and role rules from CheckAllowRecruiting apply here too, including its
            ' toast.
            If CheckAllowRecruiting() = True Then
                webui.GoToPage("html/recruiting.html", True)
            End If
        ElseIf sLastForm = "Assign" Then
            If League.CoachLoaded <> 0 Then
                ' The team already loaded is kept if the loaded coach holds slot 1 there;
                ' otherwise the coach's own team is loaded when the coach holds slot 1 on it.
                If TeamList.Item(League.TeamLoaded).GetCoachID(1) = League.CoachLoaded Then   'recruiting coach on team already loaded
                    webui.GoToPage("html/assignments.html", True)
                Else
                    If TeamList.Item(CoachList.Item(League.CoachLoaded).TeamID).GetCoachID(1) = League.CoachLoaded Then       'recruiting coach is on a team but a different team is loaded
                        League.TeamLoaded = CoachList.Item(League.CoachLoaded).TeamID
                        webui.GoToPage("html/assignments.html", True)
                    End If
                End If
            End If
        ElseIf sLastForm = "Practice" Then
            If League.CoachLoaded <> 0 Then
                ' As in loadPractice, the coach's own team is loaded before practice opens.
                If CoachList.Item(League.CoachLoaded).TeamID > 0 Then  'coach on a team
                    League.TeamLoaded = CoachList.Item(League.CoachLoaded).TeamID
                    webui.GoToPage("html/practice.html", True)
                End If
            End If
        ElseIf sLastForm = "KeyDates" Then
            webui.GoToPage("dates.html", True)
        ElseIf sLastForm = "Dashboard" Then
            webui.GoToPage("dashboard.html", True)
        ElseIf sLastForm = "Staff" Then
            webui.GoToPage("staff.html", True)
        ElseIf sLastForm = "Roster" Then
            webui.GoToPage("teamroster.html", True)
        ElseIf sLastForm = "Stats" Then
            webui.GoToPage("teamstats.html", True)
        ElseIf sLastForm = "IncomingRecruits" Then
            webui.GoToPage("incomingrecruits.html", True)
        ElseIf sLastForm = "Depth" Then
            webui.GoToPage("depth.html", True)
        ElseIf sLastForm = "Strategy" Then
            webui.GoToPage("strategy.html", True)
        ElseIf sLastForm = "Insights" Then
            webui.GoToPage("insights.html", True)
        ElseIf sLastForm = "TeamSchedule" Then
            webui.GoToPage("teamschedule.html", True)
        ElseIf sLastForm = "TeamInfo" Then
            webui.GoToPage("teaminfo.html", True)
        ElseIf sLastForm = "TeamHistory" Then
            webui.GoToPage("teamhistory.html", True)
        ElseIf sLastForm = "DaySchedule" Then         'dayschedule
            webui.GoToPage("dayschedule.html", True)
        ElseIf sLastForm = "Budgeting" Then
            webui.GoToPage("budgeting.html", True)
        ElseIf sLastForm = "Summer Travel" Then
            webui.GoToPage("summertravel.html", True)
        ElseIf sLastForm = "JobSearch" Then
            webui.GoToPage("jobsearch.html", True)
        ElseIf sLastForm = "CoachHire" Then
            webui.GoToPage("hirestaff.html", True)
        ElseIf sLastForm = "Transfers" Then
            webui.GoToPage("recruittransfers.html", True)
        ElseIf sLastForm = "Options" Then
            webui.GoToPage("options.html", True)
        ElseIf sLastForm = "Help" Then
            webui.GoToPage("help.html", True)
        ElseIf sLastForm = "NXTHoops" Then
            webui.GoToPage("magazinenxt.html", True)
        ElseIf sLastForm = "Magazine_Preview" Then
            webui.GoToPage("magazinepreview.html", True)
        ElseIf sLastForm = "Magazine_Summer" Then
            webui.GoToPage("magazinesummer.html", True)
        ElseIf sLastForm = "Magazine_Recruit" Then
            webui.GoToPage("magazinerecruit.html", True)
        ElseIf sLastForm = "Magazine_Transfer" Then
            webui.GoToPage("magazinetransfer.html", True)
        ElseIf sLastForm = "Edit Player" Then
            webui.GoToPage("editplayer.html", True)
        ElseIf sLastForm = "Edit Coach" Then
            webui.GoToPage("editcoach.html", True)
        ElseIf sLastForm = "SetupSchedule" Then
            webui.GoToPage("setupschedule.html", True)
        ElseIf sLastForm = "YearEndTasks" Then
            webui.GoToPage("yearendtasks.html", True)
        End If

        Return Nothing
    End Function


End Class
