' Builds the day schedule page: on load it records the active form, may clear navigation history,
' resets simulation counters, picks a default conference, and fills the header and three dropdowns
' with HTML. The dropdown builders return strings of div items whose data-value attributes carry
' conference IDs, day numbers or view codes. returnItems returns the stop settings, current game
' date, chosen conference and last view so the page can restore its state. OnLoadEnd and
' returnItems apply the same conference default, so whichever runs first sets it.
Imports System.Text
Imports System.Windows.Forms
Imports EVVITO.ModGlobals

Partial Public Class dayschedule
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground
    Dim bRosterOK As Boolean
    Dim g_iPageLoad As Integer
    Dim iGames(16) As Integer
    Dim sMessage As String

    Dim iPPGleader As Integer
    Dim iAPGleader As Integer
    Dim iRPGleader As Integer
    Dim iRegionSelected As Integer
    Dim bStopForPlay As Boolean

    Dim intTeamID(50) As Integer
    Dim intWins(50) As Integer
    Dim intLosses(50) As Integer
    Dim intWinPct(50) As Integer
    Dim varGB(50) As Double
    Dim iTiePoints(50) As Integer


    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)

        ' Saves the previous form before marking this page active; OnLoadEnd may then overwrite
        ' sLastForm with "NO" when the back stack is emptied.
        sLastForm = sActiveForm
        sActiveForm = "DaySchedule"

    End Sub


    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)


    End Sub

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As Specialized.NameValueCollection)

        If g_IsDemo Then
            ' In demo mode, any game date of 318 or later opens the "demo" modal over the
            ' schedule.
            If League.GameDate >= 318 Then
                webui.showPageModal("demo")
            End If
        End If

        ' Clears the browser history once and resets the flag, so later loads keep their history.
        If EmptyBackStack Then
            sLastForm = "NO"
            webui.clearHistory()
            EmptyBackStack = False

        End If


        ' Simulation counters are zeroed on every load, so no pending simulation carries into this
        ' page.
        intDay4Sim = 0
        DaysToSim = 0
        g_iStartSim = 0

        ' Zero means no conference has been chosen yet. The default 1000 matches the Top Ranked
        ' Games item in getConfs. If a team is loaded, the loop replaces it with the ID of that
        ' team's conference.
        If ConferenceLoaded = 0 Then
            ConferenceLoaded = 1000
            If League.TeamLoaded > 0 Then
                For i = 1 To ConferenceList.Count
                    If ConferenceList.Item(i).ConferenceID = TeamList.Item(League.TeamLoaded).ConferenceID Then ConferenceLoaded = ConferenceList.Item(i).ConferenceID
                Next
            End If
        End If


        Dim sLeagueName As String = League.GetLeagueName
        ' The league logo is shown beside the name only when its file exists under the assn logo
        ' folder; otherwise only the name is shown.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sLeagueName)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If


        Dim sToday As String = GetToday()
        webui.setRightWindowRegion(sToday)

        webui.html("#ddselectconf", getConfs)
        webui.html("#ddselectday", getDates)
        webui.html("#ddselectview", getViews)

        ' vbInitSchedule runs only when coming back from a played game, and the flag is cleared so
        ' a plain reload does not rerun it.
        If bArePlayingGame Then
            g_webUI.executeJavaScript("vbInitSchedule()")
            bArePlayingGame = False
        End If


    End Sub
    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)

    End Sub
    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function


    ''' <summary>
    ''' Copies names and IDs into parallel arrays sized for up to 35 conferences, bubble-sorts them
    ''' by name, and emits the sorted list after a fixed Top Ranked Games entry.
    ''' </summary>
    Private Function getConfs()

        Dim strHTML As New StringBuilder

        Dim i, i2 As Integer
        Dim temp As String
        Dim temp1(35) As String
        Dim tempVal, val(35) As Integer

        For i = 1 To ConferenceList.Count
            temp1(i) = ConferenceList.Item(i).GetConfName
            val(i) = ConferenceList.Item(i).ConferenceID
        Next

        'automatically sort them!
        For i = 1 To ConferenceList.Count

            For i2 = 1 To ConferenceList.Count - 1

                ' Names and IDs are swapped together so each ID stays with its name; for example
                ' "West" then "East" becomes "East" then "West".
                If temp1(i2) > temp1(i2 + 1) Then
                    temp = temp1(i2)
                    temp1(i2) = temp1(i2 + 1)
                    temp1(i2 + 1) = temp

                    tempVal = val(i2)
                    val(i2) = val(i2 + 1)
                    val(i2 + 1) = tempVal
                End If

            Next

        Next

        ' Value 1000 is the same code that OnLoadEnd and returnItems use as the no-conference
        ' default.
        strHTML.Append("<div Class='item' data-value='1000'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'>Top Ranked Games</div>")
        For i = 1 To ConferenceList.Count
            strHTML.Append("<div Class='item' data-value='" & CStr(val(i)) & "'><image src='disk://graphics/logos/assn/" & ConferenceList.Item(val(i)).GetLogoPath & "'>" & ConferenceList.Item(val(i)).GetConfName & "</div>")

        Next

        Return strHTML.ToString
    End Function

    Private Function getDates()
        Dim i As Integer
        Dim temp As String
        Dim strHTML As New StringBuilder

        ' Offers 143 days; item value i is shown as date 196 + i, so day 1 shows date 197 and day
        ' 143 shows date 339.
        For i = 1 To 143
            temp = ConvertFullDate(196 + i, False)
            strHTML.Append("<div Class='item' data-value='" & CStr(i) & "'>" & temp & "</div>")


        Next
        Return strHTML.ToString
    End Function

    Private Function getViews()
        Dim i As Integer
        Dim temp1 As String
        Dim strHTML As New StringBuilder
        Dim pos As Integer
        ' View codes are 0 for the grid, 1 to 19 for league tournaments, ConferenceID + 19 for
        ' each conference that holds a tournament, and 90 to 93 for the four named tournaments.
        ' For example, conference ID 3 gets 22.
        strHTML.Append("<div Class='item' data-value='0'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'>Games Grid</div>")

        For i = 1 To 19
            temp1 = League.GetTournLogo(i)
            strHTML.Append("<div Class='item' data-value='" & CStr(i) & "'><image src='disk://graphics/logos/assn/" & temp1 & "'>" & League.GetTournName(i) & "</div>")
        Next

        pos = 19
        For i = 1 To ConferenceList.Count
            If ConferenceList.Item(i).ConfTourn Then
                pos = pos + 1
                strHTML.Append("<div Class='item' data-value='" & CStr(ConferenceList.Item(i).ConferenceID + 19) & "'><image src='disk://graphics/logos/assn/" & ConferenceList.Item(i).GetLogoPath & "'>" & ConferenceList.Item(i).GetConfAbbrev & " Tournament</div>")

            End If
        Next

        strHTML.Append("<div Class='item' data-value='93'><image src='disk://graphics/logos/assn/fourth.png'>" & League.GetFourthTourn() & " Tournament</div>")
        strHTML.Append("<div Class='item' data-value='92'><image src='disk://graphics/logos/assn/third.png'>" & League.GetThirdTourn() & " Tournament</div>")
        strHTML.Append("<div Class='item' data-value='91'><image src='disk://graphics/logos/assn/second.png'>" & League.GetSecondTourn() & " Tournament</div>")
        strHTML.Append("<div Class='item' data-value='90'><image src='disk://graphics/logos/assn/main.png'>" & League.GetMainTourn() & " Tournament</div>")

        Return strHTML.ToString
    End Function


    Public Function returnItems(webui As ElectricUI.WebUI, jsonObj As Object)

        Dim response As New Dictionary(Of String, Object)

        ' Same default as in OnLoadEnd, so the value is set even if this is called before the page
        ' finishes loading.
        If ConferenceLoaded = 0 Then
            ConferenceLoaded = 1000
            If League.TeamLoaded > 0 Then
                For i = 1 To ConferenceList.Count
                    If ConferenceList.Item(i).ConferenceID = TeamList.Item(League.TeamLoaded).ConferenceID Then ConferenceLoaded = ConferenceList.Item(i).ConferenceID
                Next
            End If
        End If


        ' The keys emailstop, injurystop, todaydate, conf and lastview are the names the caller
        ' reads from the response.
        response.Add("emailstop", League.StopOnEmail)

        response.Add("injurystop", League.StopOnInjury)
        response.Add("todaydate", League.GameDate)
        response.Add("conf", ConferenceLoaded)
        response.Add("lastview", LastSchedView)

        Return response

    End Function


End Class
