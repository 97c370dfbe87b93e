Imports ElectricUI
Imports ElectricUI.HelperLib
Imports ElectricUI.Au
Imports ElectricUI.Au.DataAccess

''' <summary>
''' Drives the league-loading page. loadPageItems opens the save's SQLite databases, fills the user
''' dropdown from getUsers and returns flags telling the page whether entry is allowed. loadPassword
''' then records the password for the chosen user, and loadContinue compares the typed password
''' against it before setting the loaded coach and team and navigating. The chosen user ID travels
''' from the page into the shared UserLoaded, with 0 meaning the commissioner's office, matching the
''' data-value 0 that getUsers gives that entry. sPassword is the only state kept on the instance,
''' so loadPassword must run before loadContinue for any check to happen.
''' </summary>
Public Class loadleague
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ' Password of the user chosen in loadPassword, kept for loadContinue's check.
    Private sPassword As String

    Public Sub New()

    End Sub

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)

    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub
    ''' <summary>
    ''' Blanks the centre title region and restarts the ticker position at zero each time this page
    ''' finishes loading.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        webui.setCenterWindowRegion(" ")
        TickerLocation = 0
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bgplain.png"
    End Function

    ''' <summary>
    ''' Called from the page when it loads. It returns a dictionary with MP (multiplayer league),
    ''' Deny (whether entry is blocked) and user (a human coach's ID or 0), and it writes the user
    ''' list and greeting text into the page as side effects.
    ''' </summary>
    Function loadPageItems(webui As WebUI, jsonObj As Object) As Object
        Dim objData As New Dictionary(Of String, Object)
        Dim sDB As String
        Dim i As Integer
        Dim s As Integer
        ExitSkip = False
        PraiseMax = RandomRange(3, 7)

        ' Each save lives in its own folder under app/disk/saves, named by League.GetSaveName;
        ' career.cbb is the main game database and replaces whatever g_gameDB held before.
        sDB = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/career.cbb"

        g_gameDB = New DataAccess.SQLite(sDB, True, False)

        ' The commissioner database is optional; when commish.coa is absent, g_commishDB is left
        ' as it was, and getUsers then offers no Commissioner's Office entry.
        If FileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/commish.coa") = True Then
            sDB = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/commish.coa"
            g_commishDB = New DataAccess.SQLite(sDB, True, False)
        End If

        ' One owner database per human coach, keyed by CoachID narrowed to Short and stored in a
        ' file named after the coach's first and last name; Dictionary.Add throws if two human
        ' coaches share a CoachID, and CShort overflows for IDs above 32767.
        g_ownerDB = New Dictionary(Of Short, DataAccess.SQLite)

        s = CoachList.Count
        ' CoachList is walked from 1 to its Count here, as in the other loops of this class.
        For i = 1 To s
            If CoachList(i).IsHuman = True Then
                sDB = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/" & CoachList(i).GetFirstName & " " & CoachList(i).GetLastName & ".coa"
                g_ownerDB.Add(CShort(CoachList(i).CoachID), New DataAccess.SQLite(sDB, True, False))
            End If
        Next

        webui.html("#ddselectuser", getUsers, False)

        If League.IsMPLeague = True Then
            objData.Add("MP", True)
        Else
            objData.Add("MP", False)
        End If

        ' After an import, player ratings are recalculated once: only for human-owned teams in a
        ' solo league, and for every team in a multiplayer league. JustImported is cleared below
        ' so this does not repeat on the next load.
        If JustImported = True Then
            If League.IsMPLeague = False Then
                s = League.NumTeams
                For i = 1 To s
                    If TeamList(i).HumanOwned = True Then
                        RatePlayers(TeamList(i).TeamID, TeamList(i).TeamID)
                    End If
                Next
            Else
                s = League.NumTeams
                For i = 1 To s
                    RatePlayers(TeamList(i).TeamID, TeamList(i).TeamID)
                Next
            End If
        End If

        ' Record, schedule and region views start over from their defaults for the newly loaded
        ' league.
        LastRecView = 0
        LastSchedView = 0
        LastRegionView = 1
        JustImported = False

        ' Deny is set True only in the demo, for a multiplayer association league or for a league
        ' whose SeasonID differs from the one the demo accepts. Otherwise the message depends on
        ' whether GameType is high school (universe) or not (solo play).
        If g_IsDemo = True Then
            If League.IsMPLeague = True And League.GameType = SchoolType.iAssoc Then
                objData.Add("Deny", True)
                webui.html("#hello-msg", "You cannot load a multiplayer league while using the demo.", False)
            Else
                If League.SeasonID <> 2023 Then
                    objData.Add("Deny", True)
                    webui.html("#hello-msg", "You cannot load a non-demo league while using the demo.", False)
                Else
                    If League.GameType = SchoolType.iHighSchool Then
                        objData.Add("Deny", False)
                        webui.html("#hello-msg", "In universe leagues you enter and control all advancement as the commissioner and change to human coaches to perform their duties.", False)
                    Else
                        objData.Add("Deny", False)
                        webui.html("#hello-msg", "For solo play leagues you can access the commissioner's office without a password.", False)
                    End If
                End If
            End If
        Else
            If League.GameType = SchoolType.iHighSchool Then
                objData.Add("Deny", False)
                webui.html("#hello-msg", "In universe leagues you enter and control all advancement as the commissioner and change to human coaches to perform their duties.", False)
            Else
                objData.Add("Deny", False)
                webui.html("#hello-msg", "For solo play leagues you can access the commissioner's office without a password.", False)
            End If
        End If

        Dim intUser As Integer

        ' The loop keeps overwriting intUser, so the result is the CoachID of the last human coach
        ' in CoachList order, or 0 when there is none.
        intUser = 0
        s = CoachList.Count
        For i = 1 To s
            If CoachList(i).IsHuman = True Then
                intUser = CoachList(i).CoachID
            End If
        Next

        objData.Add("user", intUser)

        Return objData

    End Function

    ''' <summary>
    ''' Builds the dropdown items as div elements whose data-value is the ID loadPassword later
    ''' reads as user: 0 for the commissioner, otherwise a CoachID.
    ''' </summary>
    Private Function getUsers() As Object
        Dim html As New System.Text.StringBuilder
        Dim s As Integer
        Dim t As Integer
        Dim x As Integer
        Dim u As String
        Dim v As Integer
        ' Both arrays have slots 0 to CoachList.Count; filling starts at 1, and t counts how many
        ' slots hold human coaches.
        Dim users(CoachList.Count) As String
        Dim userIDs(CoachList.Count) As Integer

        ' High school (universe) leagues list only the commissioner's office, and only when
        ' commish.coa exists; coaches are not offered at all.
        If League.GameType = SchoolType.iHighSchool Then
            If FileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/commish.coa") = True Then
                html.Append("<div Class='item' data-value= 0>" & "Commissioner's Office" & "</div>")
            End If
        Else

            t = 0

            s = CoachList.Count
            For i = 1 To s
                If CoachList(i).IsHuman = True Then
                    t = t + 1
                    users(t) = CoachList(i).GetFirstName & " " & CoachList(i).GetLastName
                    userIDs(t) = CoachList(i).CoachID
                End If
            Next

            ' Bubble sort by full name using VB string comparison, swapping IDs alongside names so
            ' each pair stays matched; it runs t passes of t-1 comparisons, so three coaches take
            ' nine comparisons.
            For x = 1 To t
                For y = 1 To t - 1
                    If users(y) > users(y + 1) Then
                        u = users(y)
                        users(y) = users(y + 1)
                        users(y + 1) = u
                        v = userIDs(y)
                        userIDs(y) = userIDs(y + 1)
                        userIDs(y + 1) = v
                    End If
                Next
            Next

            ' In multiplayer leagues the commissioner entry comes before the sorted coaches; in
            ' solo leagues it is never listed here.
            If League.IsMPLeague = True Then
                If FileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/commish.coa") = True Then
                    html.Append("<div Class='item' data-value= 0>" & "Commissioner's Office" & "</div>")
                End If
            End If

            For x = 1 To t
                html.Append("<div Class='item' data-value= " & userIDs(x) & ">" & users(x) & "</div>")
            Next
        End If

        Return html.ToString
    End Function

    ''' <summary>
    ''' Reads the chosen user into the shared UserLoaded and stores in sPassword the password that
    ''' loadContinue will require; nothing is returned to the page.
    ''' </summary>
    Function loadPassword(webui As WebUI, jsonObj As Object) As Object
        Dim LeagueList As New List(Of Dictionary(Of String, Object))

        UserLoaded = getValueFromJSDataObject(jsonObj, "user", Nothing)

        ' A password is required only in multiplayer association leagues. A positive user takes
        ' that coach's stored password, and 0 takes the Password column of the first row of the
        ' Commish table in g_commishDB.
        If League.IsMPLeague = True And League.GameType = SchoolType.iAssoc Then
            UserLoaded = getValueFromJSDataObject(jsonObj, "user", Nothing)
            ' The stored password stays on this side; loadContinue checks what the user typed.
            If UserLoaded > 0 Then
                sPassword = CoachList(UserLoaded).GetCoachPassword
            Else
                LeagueList = g_commishDB.loadDataListSQL("SELECT Password FROM Commish")
                sPassword = LeagueList(0)("Password")
            End If
        Else
            ' An empty sPassword makes loadContinue skip the comparison.
            sPassword = ""
        End If
        ' The page's hidden password field is reset to empty on each selection.
        webui.html("#userPW", "<input type='hidden' name='userPassword' value =''>", False)

        Return Nothing
    End Function

    ''' <summary>
    ''' Runs when the user confirms. When a password is required, it compares the typed value with
    ''' sPassword and, on a mismatch, stops with a toast, leaving UserLoaded and the current page
    ''' unchanged.
    ''' </summary>
    Function loadContinue(webui As WebUI, jsonObj As Object) As Object
        ' password - what the user typed for the chosen coach or the commissioner
        If sPassword <> "" And getValueFromJSDataObject(jsonObj, "password", "") <> sPassword Then
            webui.executeJavaScript("_e.include.msgboxToast('That password is not correct!')")
            Return Nothing
        End If
        ' Navigation state is reset before branching, so these assignments and CoachLoaded take
        ' effect even when UserLoaded is negative and no page is opened.
        EmptyBackStack = True
        sLastForm = ""
        sActiveForm = ""
        League.CoachLoaded = UserLoaded
        ' Both league types set the same values here: the commissioner login is off, and
        ' TeamLoaded becomes the coach's team, or 0 when the coach has none.
        If UserLoaded > 0 Then
            If League.IsMPLeague = False Then
                MPCommishLogin = False
                If CoachList(UserLoaded).TeamID > 0 Then
                    League.TeamLoaded = CoachList(UserLoaded).TeamID
                Else
                    League.TeamLoaded = 0
                End If
            Else
                MPCommishLogin = False
                If CoachList(UserLoaded).TeamID > 0 Then
                    League.TeamLoaded = CoachList(UserLoaded).TeamID
                Else
                    League.TeamLoaded = 0
                End If
            End If
            ' A coach with a team goes to the dashboard; one without a team (TeamID 0 or less)
            ' goes to the office page.
            If CoachList(UserLoaded).TeamID > 0 Then
                webui.GoToPage("html/dashboard.html", True)
            Else
                webui.GoToPage("html/office.html", True)
            End If
        ElseIf UserLoaded = 0 Then
            MPCommishLogin = True
            League.TeamLoaded = 0
            webui.GoToPage("html/commishoffice.html", True)
        End If

        Return Nothing
    End Function

End Class
