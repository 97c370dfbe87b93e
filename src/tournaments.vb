' Fills a tournaments page with one card per tournament. When the page finishes loading, OnLoadEnd
' writes the league name, an optional league logo and today's text to the header regions, then
' ShowTournaments fills nineteen pre-season cards and four postseason cards. Each card gets a
' trophy image, a tournament logo, a name block naming the latest champion from the Champions
' table, and a calendar line. OnLoadStart runs first and records the previous and current page
' names in the shared sLastForm and sActiveForm variables.
Imports System.Collections.Generic
Imports ElectricUI
Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports System.Media
Imports Steamworks

Public Class tournaments
    Inherits BasePageHandler
    Implements ICustomPageBackground
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)
        ' The old value of sActiveForm must be copied before it is overwritten, otherwise
        ' sLastForm would end up as "Tournaments".
        sLastForm = sActiveForm
        sActiveForm = "Tournaments"
    End Sub
    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)
        Dim sLines As String
        Dim sText As String
        sLines = League.GetLeagueName
        ' The logo markup is added only when the file exists on disk; otherwise the center region
        ' shows the league name alone.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sLines)
        Else
            webui.setCenterWindowRegion(sLines)
        End If
        sText = GetToday()
        webui.setRightWindowRegion(sText)

        ShowTournaments()
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Page slots 1 to 19 hold pre-season tournaments and slots 20 to 23 hold postseason ones; each
    ''' slot gets four elements whose ids are trophy, tourney, tourneyinfo and tourneyextrainfo
    ''' followed by the slot number.
    ''' </summary>
    Private Sub ShowTournaments()
        Dim dListITemp As New List(Of Dictionary(Of String, Object))
        Dim sText As String = ""
        Dim iChampID As Integer = 0
        Dim sDates As String = ""
        Dim sImage As String = ""
        Dim sName As String = ""
        Dim iTourn As Integer

        ShowLeagueBanner(1000, "Tournaments")
        ' The Select maps page slot i to tournament number iTourn, and each value from 1 to 19
        ' occurs exactly once, so every tournament is shown once. For example, slot 4 shows
        ' tournament 9 and slot 5 shows tournament 4. This order puts tournaments with identical
        ' date text in consecutive slots, such as slots 5 to 7 holding tournaments 4, 10 and 15.
        For i = 1 To 19
            Select Case i
                Case 4
                    iTourn = 9
                Case 5
                    iTourn = 4
                Case 6
                    iTourn = 10
                Case 7
                    iTourn = 15
                Case 8
                    iTourn = 5
                Case 9
                    iTourn = 11
                Case 10
                    iTourn = 16
                Case 11
                    iTourn = 6
                Case 13
                    iTourn = 17
                Case 14
                    iTourn = 7
                Case 15
                    iTourn = 13
                Case 16
                    iTourn = 18
                Case 17
                    iTourn = 8
                Case 18
                    iTourn = 14
                Case Else
                    iTourn = i
            End Select
            ' Resetting here stops a tournament with no champion rows from showing the champion
            ' found for the previous slot.
            iChampID = 0
            ' Rows are sorted newest season first, so row 0 holds the latest champion. With no
            ' rows, iChampID stays 0 and the champion line is left blank.
            dListITemp = g_gameDB.loadDataListSQL("SELECT * FROM Champions Where TournID = " & iTourn & " ORDER BY SeasonID Desc")
            If dListITemp.Count > 0 Then
                iChampID = CInt(dListITemp(0)("ChampID"))
            End If
            ' Every iTourn the mapping can produce has a branch, so sDates is always replaced for
            ' the current tournament.
            If iTourn = 1 Then
                sDates = "November 13-19"
            ElseIf iTourn = 2 Then
                sDates = "November 14-20"
            ElseIf iTourn = 3 Then
                sDates = "November 18-20"
            ElseIf iTourn = 9 Then
                sDates = "November 18-20"
            ElseIf iTourn = 4 Then
                sDates = "November 21-23"
            ElseIf iTourn = 10 Then
                sDates = "November 21-23"
            ElseIf iTourn = 15 Then
                sDates = "November 21-23"
            ElseIf iTourn = 5 Then
                sDates = "November 25-27"
            ElseIf iTourn = 11 Then
                sDates = "November 25-27"
            ElseIf iTourn = 16 Then
                sDates = "November 25-27"
            ElseIf iTourn = 6 Then
                sDates = "December 9-11"
            ElseIf iTourn = 12 Then
                sDates = "December 9-11"
            ElseIf iTourn = 17 Then
                sDates = "December 9-11"
            ElseIf iTourn = 7 Then
                sDates = "December 16-18"
            ElseIf iTourn = 13 Then
                sDates = "December 16-18"
            ElseIf iTourn = 18 Then
                sDates = "December 16-18"
            ElseIf iTourn = 8 Then
                sDates = "December 23-25"
            ElseIf iTourn = 14 Then
                sDates = "December 23-25"
            ElseIf iTourn = 19 Then
                sDates = "December 23-25"
            End If
            ' The trophy file number is iTourn plus 3, so pre-season trophies use champ4 to
            ' champ22 and never overlap the champ0 to champ3 used by the postseason slots. For
            ' instance, slot 4 shows tournament 9 and loads champ12.png.
            sImage = "<img src='disk://graphics/trophies/champ" & CStr(iTourn + 3) & ".png' style='height:150px; width:150px'>"
            g_webUI.html("#trophy" & CStr(i), sImage & "", False)
            ' When the tournament logo file is missing, the slot is still written with an empty
            ' string, so the element is cleared rather than keeping older content.
            If fileExists(League.GetLogoPath & "\assn\" & League.GetTournLogo(iTourn)) = True Then
                sImage = "<div class='center'><img src='disk://graphics/logos/assn/" & League.GetTournLogo(iTourn) & "' style='height:150px; width:150px; margin-left:25px'></div>"
            Else
                sImage = ""
            End If
            g_webUI.html("#tourney" & CStr(i), sImage & "", False)
            sName = "<div class='header'>" & League.GetTournName(iTourn) & "</div>"
            sName += "<div class='meta'>"
            sName += "<a>Pre-Season Tournament</a>"
            sName += "</div>"
            sName += "<div class='description'>"
            sName += "<b>Defending Champ</b><br />"
            ' The stored ChampID is looked up directly in TeamList for both the small logo and the
            ' school name.
            If iChampID > 0 Then
                sName += "<image src='disk://graphics/logos/" & TeamList(iChampID).GetLogoPath() & "' height='15px' width='15px'>" & "&nbsp;" & TeamList(iChampID).GetSchoolName()
            Else
                sName += "" & ""
            End If
            sName += "</div>"
            g_webUI.html("#tourneyinfo" & CStr(i), sName & "", False)
            sText = "<div class='extra content'>"
            sText += "<span>"
            sText += "<i class='calendar icon'></i>"
            sText += sDates
            sText += "</span>"
            sText += "</div>"
            g_webUI.html("#tourneyextrainfo" & CStr(i), sText & "", False)
        Next
        ' Postseason champions are stored under TournID 90 to 93 and fill page slots 20 to 23,
        ' offset by 19 from the loop counter.
        Dim ltitleField As String
        Dim lnameField As String
        For i = 1 To 4
            ' This reset serves the same purpose as in the first loop. dListITemp is reassigned in
            ' every branch below, so no rows carry over from the pre-season loop.
            iChampID = 0
            If i = 1 Then
                sDates = "March 14 - April 3"
                dListITemp = g_gameDB.loadDataListSQL("SELECT * FROM Champions Where TournID = 90 ORDER BY SeasonID Desc")
            ElseIf i = 2 Then
                sDates = "March 13-30"
                dListITemp = g_gameDB.loadDataListSQL("SELECT * FROM Champions Where TournID = 91 ORDER BY SeasonID Desc")
            ElseIf i = 3 Then
                sDates = "March 13-30"
                dListITemp = g_gameDB.loadDataListSQL("SELECT * FROM Champions Where TournID = 92 ORDER BY SeasonID Desc")
            ElseIf i = 4 Then
                sDates = "March 14-29"
                dListITemp = g_gameDB.loadDataListSQL("SELECT * FROM Champions Where TournID = 93 ORDER BY SeasonID Desc")
            End If

            If dListITemp.Count > 0 Then
                iChampID = CInt(dListITemp(0)("ChampID"))
            End If
            ' The logo file name and the display name depend only on the position i; the name is
            ' the matching League value from GetMainTourn through GetFourthTourn plus the word
            ' Tournament.
            If i = 1 Then
                ltitleField = "main.png"
                lnameField = League.GetMainTourn & " Tournament"
            ElseIf i = 2 Then
                ltitleField = "second.png"
                lnameField = League.GetSecondTourn & " Tournament"
            ElseIf i = 3 Then
                ltitleField = "third.png"
                lnameField = League.GetThirdTourn & " Tournament"
            ElseIf i = 4 Then
                ltitleField = "fourth.png"
                lnameField = League.GetFourthTourn & " Tournament"
            End If
            ' Loop counter 1 to 4 maps to champ0.png through champ3.png; for example, i = 2 loads
            ' champ1.png into #trophy21.
            sImage = "<img src='disk://graphics/trophies/champ" & CStr(i - 1) & ".png' style='height:150px; width:150px'>"
            g_webUI.html("#trophy" & CStr(i + 19), sImage & "", False)
            ' Unlike the pre-season logos, these images are added without first checking that the
            ' file exists.
            sImage = "<div class='center'><img src='disk://graphics/logos/assn/" & ltitleField & "' style='height:150px; width:150px; margin-left:25px' class='visible content'></div>"
            g_webUI.html("#tourney" & CStr(i + 19), sImage & "", False)
            sName = "<div class='header'>" & lnameField & "</div>"
            sName += "<div class='meta'>"
            sName += "<a>Postseason Tournament</a>"
            sName += "</div>"
            sName += "<div class='description'>"
            sName += "<b>Defending Champ</b><br />"
            If iChampID > 0 Then
                sName += "<image src='disk://graphics/logos/" & TeamList(iChampID).GetLogoPath() & "' height='15px' width='15px'>" & "&nbsp;" & TeamList(iChampID).GetSchoolName()
            Else
                sName += "" & ""
            End If
            sName += "</div>"
            g_webUI.html("#tourneyinfo" & CStr(i + 19), sName & "", False)

            sText = "<div class='extra content'>"
            sText += "<span>"
            sText += "<i class='calendar icon'></i>"
            sText += sDates
            sText += "</span>"
            sText += "</div>"
            g_webUI.html("#tourneyextrainfo" & CStr(i + 19), sText & "", False)
        Next
    End Sub

End Class
