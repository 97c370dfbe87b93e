' Builds the shared user menu bar that pages include, and answers the JavaScript calls made from
' that menu. OnLoadEnd fills in the stage label, the unread-email and alert badges, the login
' dropdown and the page heading chosen by sActiveForm. For a loaded coach it also fills the two
' notes boxes, and in a linked league it may open a reminder modal. It sets the four flag fields
' before calling getLogins, which reads sMP, so that order matters. The public functions save
' notes, open the office or recruiting page and switch the logged-in user, all through the shared
' UserLoaded, League.CoachLoaded, League.TeamLoaded and MPCommishLogin state.
Imports ElectricUI
Imports ElectricUI.Au.DataAccess
Imports ElectricUI.Input
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Text

''' <summary>
''' Page-include handler whose work happens in OnLoadEnd; the OnLoadStart, JavaScriptContextCreated
''' and CloseDown callbacks are empty.
''' </summary>
Public Class usermenu
    Implements IPageIncludeHandler

    ''' <summary>
    ''' Holds "T" when the commissioner (UserLoaded 0) is logged in and "F" for a coach. The four
    ''' flags are strings because they are spliced straight into the updateUserMenuStatus JavaScript
    ''' call.
    ''' </summary>
    Dim sCommish As String
    ''' <summary>
    ''' "T" for the commissioner, or for a coach whose TeamID is above 0; "F" for a coach with no
    ''' team.
    ''' </summary>
    Dim sCoach As String
    ''' <summary>
    ''' "T" in a multiplayer league; getLogins reads this field, so OnLoadEnd must set it before
    ''' building the dropdown.
    ''' </summary>
    Dim sMP As String
    ''' <summary>
    ''' Mirrors the global MPCommishLogin as "T" or "F" at the time of the last OnLoadEnd.
    ''' </summary>
    Dim sMPCommish As String
    Public Sub OnLoadStart(webui As WebUI, queryStringParams As NameValueCollection) Implements IPageIncludeHandler.OnLoadStart

    End Sub
    Public Sub JavaScriptContextCreated(webui As WebUI) Implements IPageIncludeHandler.JavaScriptContextCreated

    End Sub
    ''' <summary>
    ''' Runs after each page that includes the menu finishes loading, and rebuilds the menu's
    ''' elements from the current global state.
    ''' </summary>
    Public Sub OnLoadEnd(webui As WebUI, queryStringParams As NameValueCollection) Implements IPageIncludeHandler.OnLoadEnd
        Dim s As String
        Dim i As Integer, j As Integer
        Dim sigString As String
        Dim listData As New List(Of Dictionary(Of String, Object))
        Dim params As New List(Of insertParameterSQLite)
        Dim sNotes As String
        Dim qTemp As String
        Dim sAlert As String

        ' The stage name from GetStage is written in bold into #stage.
        s = GetStage()
        webui.html("#stage", "<b>" & s & "</b>", False)

        ' The commissioner (UserLoaded 0) counts mail in the commissioner database. A coach counts
        ' mail in the owner database picked by its CoachID. Sorting by Day does not affect the
        ' count.
        i = 0
        If UserLoaded > 0 Then
            listData = g_ownerDB(CoachList.Item(UserLoaded).CoachID).loadDataListSQL("SELECT * FROM Emails ORDER BY Day DESC")
        Else
            listData = g_commishDB.loadDataListSQL("SELECT * FROM Emails ORDER BY Day DESC")
        End If

        For Each row As Dictionary(Of String, Object) In listData
            ' Only rows addressed to the current user that are still unread are counted. Example:
            ' rows for CoachID 5 with Read values 0, 0 and 1 give i = 2 when user 5 is loaded.
            If row("CoachID") = UserLoaded AndAlso row("Read") = 0 Then
                i = i + 1
            End If
        Next

        ' The numbered badge is drawn only for a positive count; with zero, just the envelope icon
        ' is written.
        If i > 0 Then
            webui.html("#mnuEmail", "<i class='envelope icon' style='color:white'></i><div class='floating ui mini ddscb-blue circular label' style='margin-right:15px; margin-top:10px'>" & CStr(i) & "</div>", False)
        Else
            webui.html("#mnuEmail", "<i class='envelope icon' style='color:white'></i></div>", False)
        End If

        ' The commissioner gets both flags set to "T". A coach gets sCommish "F", and sCoach "T"
        ' only when CoachList shows a TeamID above 0.
        If UserLoaded > 0 Then
            sCommish = "F"
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                sCoach = "T"
            Else
                sCoach = "F"
            End If
        Else
            sCommish = "T"
            sCoach = "T"
        End If

        If League.IsMPLeague Then
            sMP = "T"
        Else
            sMP = "F"
        End If

        If MPCommishLogin Then
            sMPCommish = "T"
        Else
            sMPCommish = "F"
        End If

        ' getLogins must run after sMP is set above, because sMP decides which entries the
        ' dropdown lists. It also writes the avatar images as a side effect.
        webui.html("#ddselectlogin", getLogins(), False)
        ' Arguments are passed as quoted strings in this order: user ID, commissioner, coach,
        ' multiplayer and multiplayer-commissioner flags.
        webui.executeJavaScript("_e.include.updateUserMenuStatus('" & UserLoaded & "','" & sCommish & "','" & sCoach & "','" & sMP & "','" & sMPCommish & "')")

        ' The heading is chosen by an exact, case-sensitive match on sActiveForm. The team pages
        ' up to TeamHistory show the upper-cased school and mascot of League.TeamLoaded, so
        ' TeamLoaded must index a real team while those pages are open.
        If sActiveForm = "Dashboard" Then
            webui.html("#topheading", "<i class='dashboard large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetSchoolName() & " " & TeamList.Item(League.TeamLoaded).GetMascotName()) & " <b>DASHBOARD</b>", False)
        ElseIf sActiveForm = "Staff" Then
            webui.html("#topheading", "<i class='clipboard large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetSchoolName() & " " & TeamList.Item(League.TeamLoaded).GetMascotName()) & " <b>COACHING STAFF</b>", False)
        ElseIf sActiveForm = "Roster" Then
            webui.html("#topheading", "<i class='users large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetSchoolName() & " " & TeamList.Item(League.TeamLoaded).GetMascotName()) & " <b>ROSTER</b>", False)
        ElseIf sActiveForm = "Stats" Then
            webui.html("#topheading", "<i class='chart bar large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetSchoolName() & " " & TeamList.Item(League.TeamLoaded).GetMascotName()) & " <b>STATISTICS</b>", False)
        ElseIf sActiveForm = "IncomingRecruits" Then
            webui.html("#topheading", "<i class='user graduate large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetSchoolName() & " " & TeamList.Item(League.TeamLoaded).GetMascotName()) & " <b>INCOMING RECRUIT CLASS</b>", False)
        ElseIf sActiveForm = "Depth" Then
            webui.html("#topheading", "<i class='sitemap large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetSchoolName() & " " & TeamList.Item(League.TeamLoaded).GetMascotName()) & " <b>DEPTH CHART & SUB MATRIX</b>", False)
        ElseIf sActiveForm = "Strategy" Then
            webui.html("#topheading", "<i class='chess large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetSchoolName() & " " & TeamList.Item(League.TeamLoaded).GetMascotName()) & " <b>STRATEGY</b>", False)
        ElseIf sActiveForm = "Insights" Then
            webui.html("#topheading", "<i class='lightbulb large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetSchoolName() & " " & TeamList.Item(League.TeamLoaded).GetMascotName()) & " <b>TEAM INSIGHTS</b>", False)
        ElseIf sActiveForm = "TeamSchedule" Then
            webui.html("#topheading", "<i class='calendar large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetSchoolName() & " " & TeamList.Item(League.TeamLoaded).GetMascotName()) & " <b>SCHEDULE</b>", False)
        ElseIf sActiveForm = "TeamInfo" Then
            webui.html("#topheading", "<i class='info circle large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetSchoolName() & " " & TeamList.Item(League.TeamLoaded).GetMascotName()) & " <b>TEAM INFORMATION</b>", False)
        ElseIf sActiveForm = "TeamHistory" Then
            webui.html("#topheading", "<i class='archive large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;" & UCase(TeamList.Item(League.TeamLoaded).GetSchoolName() & " " & TeamList.Item(League.TeamLoaded).GetMascotName()) & " <b>SCHOOL HISTORY</b>", False)
        ElseIf sActiveForm = "Office" Then
            ' From Office onward the headings use fixed text and never touch TeamList, so they
            ' also work with TeamLoaded at 0.
            webui.html("#topheading", "<i class='briefcase large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;YOUR <b>OFFICE</b>", False)
        ElseIf sActiveForm = "CommishOffice" Then
            webui.html("#topheading", "<i class='briefcase large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;COMMISSIONERS <b>OFFICE</b>", False)
        ElseIf sActiveForm = "Email" Then
            webui.html("#topheading", "<i class='envelope large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;EMAIL <b>INBOX</b>", False)
        ElseIf sActiveForm = "KeyDates" Then
            webui.html("#topheading", "<i class='calendar check large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;KEY <b>DATES</b>", False)
        ElseIf sActiveForm = "Search" Then
            webui.html("#topheading", "<i class='search large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;PLAYER <b>SEARCH</b>", False)
        ElseIf sActiveForm = "Compare" Then
            webui.html("#topheading", "<i class='balance scale large icon' style='color:white; margin-top:-10px'></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;PLAYER <b>COMPARISON</b>", False)
        ElseIf sActiveForm = "Recruit" Then
            webui.html("#topheading", "<i class='road large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;PLAYER <b>RECRUITING</b>", False)
        ElseIf sActiveForm = "Assign" Then
            webui.html("#topheading", "<i class='clipboard list large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;COACH <b>ASSIGNMENTS</b>", False)
        ElseIf sActiveForm = "Practice" Then
            webui.html("#topheading", "<i class='stopwatch large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;PRACTICE <b>PLANNING</b>", False)
        ElseIf sActiveForm = "LeagueMedia" Then
            webui.html("#topheading", "<i class='newspaper outline large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;ASSOCIATION <b>MEDIA & POLLS</b>", False)
        ElseIf sActiveForm = "Standings" Then
            webui.html("#topheading", "<i class='signal large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;CONFERENCE <b>STANDINGS</b>", False)
        ElseIf sActiveForm = "LeagueLeaders" Then
            webui.html("#topheading", "<i class='user friends large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;ASSOCIATION <b>LEADERS</b>", False)
        ElseIf sActiveForm = "RecruitRankings" Then
            webui.html("#topheading", "<i class='sort numeric down large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;RECRUIT CLASS <b>RANKINGS</b>", False)
        ElseIf sActiveForm = "Almanac" Then
            webui.html("#topheading", "<i class='archive large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;ASSOCIATION <b>ALMANAC</b>", False)
        ElseIf sActiveForm = "Lineage" Then
            webui.html("#topheading", "<i class='pagelines large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;COACHING <b>TREE</b>", False)
        ElseIf sActiveForm = "Tournaments" Then
            webui.html("#topheading", "<i class='trophy large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;ASSOCIATION <b>TOURNAMENTS</b>", False)
        ElseIf sActiveForm = "DaySchedule" Then
            webui.html("#topheading", "<i class='basketball ball large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;DAILY <b>SCHEDULE</b>", False)
        ElseIf sActiveForm = "Magazine_Recruit" Then
            webui.html("#topheading", "<i class='book open large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;RECRUITING <b>GUIDE</b>", False)
        ElseIf sActiveForm = "Magazine_Summer" Then
            webui.html("#topheading", "<i class='book open large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;SUMMER CAMP <b>PREVIEW</b>", False)
        ElseIf sActiveForm = "Magazine_Transfer" Then
            webui.html("#topheading", "<i class='book open large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;TRANSFER <b>PREVIEW</b>", False)
        ElseIf sActiveForm = "Magazine_Preview" Then
            webui.html("#topheading", "<i class='book open large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;SEASON <b>PREVIEW</b>", False)
        ElseIf sActiveForm = "Options" Then
            webui.html("#topheading", "<i class='cogs large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;ASSOCIATION <b>OPTIONS</b>", False)
        ElseIf sActiveForm = "Edit Player" Then
            webui.html("#topheading", "<i class='edit large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;EDIT/ADD <b>PLAYERS</b>", False)
        ElseIf sActiveForm = "Edit Coach" Then
            webui.html("#topheading", "<i class='edit large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;EDIT/ADD <b>COACHES</b>", False)
        ElseIf sActiveForm = "Help" Then
            webui.html("#topheading", "<i class='question circle large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;DDS:CB <b>HELP</b>", False)
        ElseIf sActiveForm = "CoachHire" Then
            webui.html("#topheading", "<i class='handshake large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;ASSISTANT <b>COACH HIRING</b>", False)
        ElseIf sActiveForm = "JobSearch" Then
            webui.html("#topheading", "<i class='money check alternate large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;COACHING <b>JOB SEARCH</b>", False)
        ElseIf sActiveForm = "Budgeting" Then
            webui.html("#topheading", "<i class='money bill alternate outline large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;ALLOCATE <b>BUDGET</b>", False)
        ElseIf sActiveForm = "Summer Travel" Then
            webui.html("#topheading", "<i class='plane large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;SUMMER <b>TRAVEL PLANS</b>", False)
        ElseIf sActiveForm = "ScoutReport" Then
            webui.html("#topheading", "<i class='binoculars large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;SCOUTING <b>REPORTS</b>", False)
        ElseIf sActiveForm = "Transfers" Then
            ' The same page gets one of two headings, depending on League.UseTransferPortal.
            If League.UseTransferPortal Then
                webui.html("#topheading", "<i class='map signs large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;TRANSFER <b>PORTAL</b>", False)
            Else
                webui.html("#topheading", "<i class='map signs large icon' style='color:white; margin-top:-10px''></i><font style='color:#ffffff; font-family:Sessions; font-size:25px; letter-spacing: 1px'>&nbsp;RECRUIT <b>TRANSFERS</b>", False)
            End If
        Else
            ' A form name that matches none of the branches writes an empty heading.
            webui.html("#topheading", "", False)
        End If

        j = 0
        ' A positive alert count from GetAlertCount shows a red badge on the bell; zero shows only
        ' the icon.
        j = GetAlertCount()

        If j > 0 Then
            webui.html("#mnuAlerts", "<i class='bell icon' style='color:white'></i><div class='floating ui mini red circular label' style='margin-right:15px; margin-top:10px'>" & CStr(j) & "</div>", False)
        Else
            webui.html("#mnuAlerts", "<i class='bell icon' style='color:white'></i></div>", False)
        End If

        sAlert = GetAlerts()

        ' The alert text from GetAlerts goes into a description div under #alerttext.
        webui.html("#alerttext", "<div class='description'>" & sAlert & "</div>", False)

        ' The notes boxes are built only when a coach is loaded; with CoachLoaded 0 (the
        ' commissioner) the notes forms are left untouched.
        If League.CoachLoaded > 0 Then
            'Check coach notes table and load empty row if necessary
            listData = g_ownerDB(CoachList.Item(League.CoachLoaded).CoachID).loadDataListSQL("SELECT * FROM CoachNotes")

            ' Rows are counted only to learn whether CoachNotes is empty. If it is, one "No notes"
            ' row is inserted so that the UPDATE in loadSaveNotes, which has no WHERE clause, has
            ' a row to change.
            i = 0
            For Each row As Dictionary(Of String, Object) In listData
                i = i + 1
            Next
            If i = 0 Then
                params = New List(Of insertParameterSQLite)
                params.Add(New insertParameterSQLite With {.name = "@Notes", .value = "No notes"})
                params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = League.CoachLoaded})
                qTemp = "INSERT INTO CoachNotes (Notes, CoachID) VALUES (@Notes, @CoachID)"

                g_ownerDB(CoachList.Item(League.CoachLoaded).CoachID).preparedInsert(qTemp, params, Nothing)
            End If

            'Load coach notes into form
            sNotes = ""
            ' The table is re-read after the possible insert. If several rows exist, the loop
            ' keeps only the last row's Notes.
            listData = g_ownerDB(CoachList.Item(League.CoachLoaded).CoachID).loadDataListSQL("SELECT * FROM CoachNotes")
            For Each row As Dictionary(Of String, Object) In listData
                ' Stored entity pairs are first turned back into line feeds so HtmlEncode does not
                ' escape their ampersands; each line feed then becomes the pair again. Example:
                ' stored "a&#013;&#010;<b" becomes "a", LF, "<b", is encoded to "a", LF, "&lt;b",
                ' and ends as "a&#013;&#010;&lt;b".
                sNotes = System.Net.WebUtility.HtmlEncode(CStr(row("Notes")).Replace("&#013;&#010;", vbLf)).Replace(vbLf, "&#013;&#010;")
            Next
            ' Notes are HTML-encoded for the textarea. Line breaks are stored as the &#013;&#010;
            ' entity pair, which the textarea renders as a line break.
            sigString = "<div class='field'>"
            'setup textbox
            sigString = sigString & "<textarea id='txtNotes' style='background-color:#333333; color:white'>" & sNotes & "</textarea>"

            sigString = sigString & "</div>"
            ' The notes textarea is placed in #notesform; its id txtNotes is what the page reads
            ' back.
            webui.html("#notesform", sigString & "", False)

            'Load coach game notes into form
            sNotes = ""
            ' The second box is generated fresh on each load from SuggestionList and is never
            ' saved here. It holds a header line, then one entry per active suggestion for a
            ' player on the loaded coach's team.
            sNotes = "PLAYER REMINDERS &#013;&#010; -----------------------------------"
            If CoachList.Item(League.CoachLoaded).TeamID > 0 Then
                Dim bReminders As Boolean = False
                ' SuggestionList is walked with indexes 1 to Count.
                For i = 1 To SuggestionList.Count
                    With SuggestionList.Item(i)
                        ' A suggestion counts as active while Length is greater than TimeExpired,
                        ' and the end date shown is GameDate plus the days remaining. Example:
                        ' GameDate 100, Length 14 and TimeExpired 4 give ConvertDate(110).
                        If PlayerList.Item(.Player).TeamID = CoachList.Item(League.CoachLoaded).TeamID And .Length > .TimeExpired Then
                            bReminders = True
                            sNotes = sNotes & "&#013;&#010;" & PlayerList.Item(.Player).GetFirstName & " " & PlayerList.Item(SuggestionList.Item(i).Player).GetLastName & "&#013;&#010;     " & GetSuggestionName(.SuggestionID) & " - ends " & ConvertDate(League.GameDate + .Length - .TimeExpired)
                        End If
                    End With
                Next i
                ' If no suggestion matched, a single placeholder line follows the header so the
                ' box is never just the header.
                If bReminders = False Then
                    sNotes = sNotes & "&#013;&#010;" & "No Current Player Suggestions"
                End If
            Else
                ' A coach with TeamID 0 gets a "No Team" line instead of reminders.
                sNotes = sNotes & "&#013;&#010;No Team"
            End If

            sigString = "<div class='field'>"
            'setup textbox
            sigString = sigString & "<textarea id='txtGameNotes' style='background-color:#333333; color:white'>" & sNotes & "</textarea>"

            sigString = sigString & "</div>"
            ' The generated text goes into #gamenotesform as the txtGameNotes textarea.
            webui.html("#gamenotesform", sigString & "", False)
        End If

        'Stage 1: (r) Check for linked league and GameDate of 1
        If League.IsLinkedLeague And LinkedModalShown = False Then
            ' Each modal sets LinkedModalShown before it is shown. While the flag stays True this
            ' block is skipped, so no further reminder appears even on a later matching day.
            sigString = ""
            ' Game days 1, 339 and 365 each fill #linkedmodalmessage with their own instructions
            ' and open it through vbActivateLinkedModal. Any other day shows nothing.
            If League.GameDate = 1 Then
                LinkedModalShown = True
                sigString = "<div class='ui inverted red message'>"
                sigString = sigString & "<div class='header'>"
                sigString = sigString & "Budgeting Stage"
                sigString = sigString & "</div>"
                sigString = sigString & "<p>Remember that once you have finished with today's stage (or if you choose the option in the email inbox to skip part or all of the summer) be sure to save. After saving go to DDS: Pro Basketball and if you are creating a new league then do so and choose this league file to link it to during setup. Then advance your new DDS:PB league through the rookie class import stage.</p>"
                sigString = sigString & "<p>If you already have a DDS: Pro Basketball league running that this league has previously been linked to then after saving go to DDS: Pro Basketball and advance your league past the rookie class import stage before moving on further here.</p>"
                sigString = sigString & "<p>In either scenario once you have advanced your DDS: Pro Basketball league passed the rookie import stage then try To align the game dates similarly in the two games as you go through the basketball season for best results. Make sure you are saving here in DDS:CB because unless you are saving during the season then the data file that links to DDS:PB does not update.</p>"
                sigString = sigString & "</div>"
                webui.html("#linkedmodalmessage", sigString & "", False)

                g_webUI.executeJavaScript("vbActivateLinkedModal()")
                ' Nothing in the handler follows this block, so Exit Sub only skips the remaining
                ' day checks.
                Exit Sub
            End If

            If League.GameDate = 339 Then
                LinkedModalShown = True
                sigString = "<div class='ui inverted red message'>"
                sigString = sigString & "<div class='header'>"
                sigString = sigString & "League Awards"
                sigString = sigString & "</div>"
                sigString = sigString & "<p>Now that your season is at the League Awards stage make sure that your DDS:Pro Basketball season is also at the League Awards stage and save in both games.</p>"
                sigString = sigString & "<p>With both games at the League Awards stage now progress through DDS:CB until you have passed the End Season stage here.</p>"
                sigString = sigString & "<p>Once you have passed the End Seaon stage here <b>SAVE YOUR DDS:CB GAME</b> and then go to DDS: Pro Basketball and begin the League Awards stage there. It is at this point that DDS: Pro Basketball will pull in the final rookie class. After you have finished the awards in DDS: Pro Basketball be sure to save then as well.</p>"
                sigString = sigString & "</div>"
                webui.html("#linkedmodalmessage", sigString & "", False)

                g_webUI.executeJavaScript("vbActivateLinkedModal()")
                Exit Sub
            End If

            If League.GameDate = 365 Then
                LinkedModalShown = True
                sigString = "<div class='ui inverted red message'>"
                sigString = sigString & "<div class='header'>"
                sigString = sigString & "End Season"
                sigString = sigString & "</div>"
                sigString = sigString & "<p>Your DDS:Pro Basketball season should currently be saved at the League Awards stage. Now progress with the End Season stage here and when you are finished be sure to save here.</p>"
                sigString = sigString & "<p>Once you have passed the End Seaon stage and saved here then go to DDS: Pro Basketball and begin the League Awards stage there. It is at this point that DDS: Pro Basketball will pull in the final rookie class. After you have finished the awards in DDS: Pro Basketball be sure to save then as well.</p>"
                sigString = sigString & "<p>After that point you then need to run the entire off-season in DDS: Pro Basketball. Continue playing in DDS: Pro Basketball all the way until you are at the stage to import the next rookie class and then continue on here past the Budgeting stage.</p>"
                sigString = sigString & "</div>"
                webui.html("#linkedmodalmessage", sigString & "", False)

                g_webUI.executeJavaScript("vbActivateLinkedModal()")
                Exit Sub
            End If
        End If
    End Sub
    Public Sub CloseDown(webui As WebUI) Implements IPageIncludeHandler.CloseDown

    End Sub

    ''' <summary>
    ''' Returns the login dropdown items as HTML, and writes the avatar and clothes images straight
    ''' into #imguser and #imgclothes. Each item's data-value is a CoachID, or 0 for the
    ''' commissioner, which matches the id 0 case in loadLogin.
    ''' </summary>
    Private Function getLogins()
        Dim sb As StringBuilder
        sb = New StringBuilder()

        Dim tCount As Integer, cCount As Integer
        ' Each array holds indexes 0 to 363, and slots are filled from 1, so at most 363 human
        ' coaches fit; one more would go out of range.
        Dim TeamArray(363) As Integer
        Dim CoachArray(363) As String
        Dim tempName As String, tempTeamNum As Integer
        Dim i As Integer, j As Integer, k As Integer
        Dim sPhoto As String

        cCount = 0
        For i = 1 To TeamList.Count
            CoachArray(i) = ""
            TeamArray(i) = 0
        Next i

        For i = 1 To CoachList.Count
            With CoachList.Item(i)
                If .IsHuman = True Then
                    cCount = cCount + 1
                    ' TeamArray receives the coach's CoachID, not a team number, and the display
                    ' name goes into the matching slot of CoachArray.
                    TeamArray(cCount) = .CoachID
                    CoachArray(cCount) = .GetFirstName & " " & .GetLastName
                End If
            End With
        Next i

        'Alphabetize
        For j = 1 To cCount
            ' This is an exchange sort on the full-name string. TeamArray is swapped in step so
            ' each ID stays paired with its name. Example: "Zed A" before "Amy B" is swapped to
            ' "Amy B", "Zed A". The comparison follows the project's Option Compare setting.
            For k = j + 1 To cCount
                If CoachArray(j) > CoachArray(k) Then
                    'sort coach name array
                    tempName = CoachArray(j)
                    CoachArray(j) = CoachArray(k)
                    CoachArray(k) = tempName
                    'sort coach id array as a follower
                    tempTeamNum = TeamArray(j)
                    TeamArray(j) = TeamArray(k)
                    TeamArray(k) = tempTeamNum
                End If
            Next k
        Next j

        ' In a multiplayer league, only the multiplayer commissioner sees the commissioner entry
        ' and every human coach; other users see only their own entry. Outside multiplayer, the
        ' commissioner entry and all human coaches are listed.
        If sMP = "T" Then
            If MPCommishLogin Then
                sb.Append("<div class='item' data-value='0'>Commissioner</div>")
                For i = 1 To cCount
                    sb.Append("<div class='item' data-value='" & TeamArray(i) & "'>" & CoachArray(i) & "</div>")
                Next i
            Else
                'Set current user as only option in list
                With CoachList.Item(UserLoaded)
                    ' Builds the single entry from CoachList.Item(UserLoaded) directly rather than
                    ' from the sorted arrays.
                    sb.Append("<div class='item' data-value='" & .CoachID & "'>" & .GetFirstName & " " & .GetLastName & "</div>")
                End With
            End If
        Else
            sb.Append("<div class='item' data-value='0'>Commissioner</div>")
            For i = 1 To cCount
                sb.Append("<div class='item' data-value='" & TeamArray(i) & "'>" & CoachArray(i) & "</div>")
            Next i
        End If

        'Load current user list photo
        If UserLoaded > 0 Then
            With CoachList.Item(UserLoaded)
                ' The coach's own photo is used only when its file exists under the league's coach
                ' photo path; otherwise the default avatar is shown with an empty clothes layer.
                If fileExists(League.GetCoachPhotoPath & .GetCoachPhoto) Then
                    sPhoto = "disk://graphics/coaches/" & .GetCoachPhoto
                    g_webUI.html("#imguser", "<image class='ui avatar image' src='" & sPhoto & "' style='width:48px; height:35px'>", False)
                    ' Photo paths starting with "fac/" get a clothes overlay: CoachStyle n picks
                    ' clothes/n.png, and a style of 0 or less falls back to 1.png. For example,
                    ' CoachStyle 3 gives clothes/3.png. Substring(0, 4) needs a photo name of at
                    ' least four characters.
                    If .GetCoachPhoto.Substring(0, 4) = "fac/" Then
                        If .CoachStyle > 0 Then
                            sPhoto = CStr(CoachList.Item(UserLoaded).CoachStyle) & ".png"
                            g_webUI.html("#imgclothes", "<image class='ui avatar image' src='disk://graphics/coaches/clothes/" & sPhoto & "' style='width:48px; height:35px'>", False)
                        Else
                            g_webUI.html("#imgclothes", "<image class='ui avatar image' src='disk://graphics/coaches/clothes/1.png' style='width:48px; height:35px'>", False)
                        End If
                    Else
                        ' Any other photo clears the clothes layer.
                        g_webUI.html("#imgclothes", "<image src=''>", False)
                    End If
                Else
                    g_webUI.html("#imguser", "<image class='ui avatar image' src='disk://graphics/coaches/default.png' style='width:48px; height:35px'>", False)
                    g_webUI.html("#imgclothes", "<image src=''>", False)
                End If
            End With
        Else
            ' The commissioner always gets the default avatar and no clothes layer.
            g_webUI.html("#imguser", "<image class='ui avatar image' src='disk://graphics/coaches/default.png' style='width:48px; height:35px'>", False)
            g_webUI.html("#imgclothes", "<image src=''>", False)
        End If

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Receives the notes text as s1 and stores it in the CoachNotes table of the coach at
    ''' UserLoaded. The UPDATE has no WHERE clause, so it rewrites every row; OnLoadEnd seeds that
    ''' table with one row when it is empty.
    ''' </summary>
    Public Function loadSaveNotes(webui As WebUI, jsonObj As Object)
        Dim sql As String
        Dim params As New List(Of insertParameterSQLite)
        Dim listData As New List(Of Dictionary(Of String, Object))
        Dim userComment As String
        Dim newLine As String

        ' This is the same entity pair that OnLoadEnd turns back into line feeds before encoding,
        ' so saved text round-trips. A carriage return in front of a line feed is left in the
        ' text.
        newLine = "&#013;&#010;"
        userComment = HelperLib.getValueFromJSDataObject(jsonObj, "s1", Nothing)

        'Replace line feeds to avoid carriage returns from being treated as js code
        userComment = userComment.Replace(vbLf, newLine)

        params = New List(Of insertParameterSQLite)
        params.Add(New insertParameterSQLite With {.name = "@Notes", .value = userComment})
        sql = "UPDATE CoachNotes SET Notes = @Notes"
        g_ownerDB(CoachList.Item(UserLoaded).CoachID).preparedInsert(sql, params, Nothing)

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens the coach office for a coach or the commissioner office for UserLoaded 0. It first
    ''' sets League.TeamLoaded to the coach's team, or to 0 when the coach has no team. A negative
    ''' UserLoaded matches neither branch and opens nothing.
    ''' </summary>
    Public Function loadOffice(webui As WebUI, jsonObj As Object)
        If UserLoaded > 0 Then
            ' In a single-player league, opening the office as a coach clears MPCommishLogin.
            If League.IsMPLeague = False Then
                MPCommishLogin = False
                If CoachList.Item(UserLoaded).TeamID > 0 Then
                    League.TeamLoaded = CoachList.Item(UserLoaded).TeamID
                Else
                    League.TeamLoaded = 0
                End If
            Else
                ' In a multiplayer league, the iAssoc game type leaves MPCommishLogin unchanged,
                ' iHighSchool sets it True even for a coach, and other types also leave it
                ' unchanged.
                If League.GameType = SchoolType.iAssoc Then
                ElseIf League.GameType = SchoolType.iHighSchool Then
                    MPCommishLogin = True
                End If
                If CoachList.Item(UserLoaded).TeamID > 0 Then
                    League.TeamLoaded = CoachList.Item(UserLoaded).TeamID
                Else
                    League.TeamLoaded = 0
                End If
            End If
            webui.GoToPage("html/office.html", True)
        ElseIf UserLoaded = 0 Then
            ' The commissioner path always sets MPCommishLogin and clears TeamLoaded, since the
            ' commissioner office needs no team.
            MPCommishLogin = True
            League.TeamLoaded = 0
            webui.GoToPage("html/commishoffice.html", True)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Gate for the recruiting page. It returns False with a toast on game days up to 56, on day
    ''' 365, and when CoachLoaded is 0. For example, GameDate 57 with a coach loaded returns True.
    ''' </summary>
    Private Function CheckAllowRecruiting() As Boolean
        If League.GameDate <= 56 Or League.GameDate = 365 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('Recruiting is not available until June 26!')")
            CheckAllowRecruiting = False
        ElseIf League.CoachLoaded = 0 Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('The commissioner cannot enter the recruting screen')")
            CheckAllowRecruiting = False
        Else
            CheckAllowRecruiting = True
        End If
    End Function

    ''' <summary>
    ''' Navigates only when the gate passes; otherwise the toast raised by CheckAllowRecruiting is
    ''' the only response.
    ''' </summary>
    Public Function loadRecruiting(webui As WebUI, jsonObj As Object)
        If CheckAllowRecruiting() Then
            webui.GoToPage("html/recruiting.html", True)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Switches the active user to the id chosen in the login dropdown (i1), and sets
    ''' EmptyBackStack so earlier pages are dropped.
    ''' </summary>
    Public Function loadLogin(webui As WebUI, jsonObj As Object)
        Dim id As Integer

        ' clear the back stack
        EmptyBackStack = True

        id = HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing)

        If id = 0 Then
            ' LastUser is recorded only when switching to the commissioner, and takes whoever was
            ' logged in before.
            LastUser = UserLoaded
            UserLoaded = 0

            League.CoachLoaded = UserLoaded

            webui.GoToPage("html/commishoffice.html", True)
        Else
            ' The id is used as a CoachList index as well as being the CoachID that getLogins put
            ' in data-value, so the two must match for human coaches.
            UserLoaded = id

            League.CoachLoaded = UserLoaded

            ' A coach with a team gets its TeamID loaded and opens the dashboard. A coach without
            ' a team gets TeamLoaded 0 and opens the office, whose heading does not need a team.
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
End Class
