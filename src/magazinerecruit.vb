' Builds a recruiting guide page that ranks up to 25 teams from the RecClass table and shows the
' top five recruits of one selected team at a time. OnLoadEnd fills the iTeams slots with distinct
' TeamIDs, draws a five-by-five grid of team logo buttons, then sets iCurrent to 1 and calls
' ShowTeam. ShowTeam reads iCurrent to pick the team, queries that team's recruits by points, and
' fills the photo, jersey, bio and team cells for card slots 1 to 5, blanking any slots it does
' not use. loadLastTeam, loadNextTeam and loadShowMagTeam are page callbacks that move iCurrent
' and redraw through ShowTeam.
Imports System.Drawing
Imports System.Collections.Generic

Imports EVVITO.ModGlobals

Public Class magazinerecruit
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Holds TeamIDs in slots 1 to 25, in the order teams first appear by TeamRank. Index 0 is
    ''' never used, and a value of 0 marks an empty slot.
    ''' </summary>
    Dim iTeams(25) As Integer
    ''' <summary>
    ''' Slot position in iTeams, from 1 to 25, of the team ShowTeam displays. It is not a TeamID.
    ''' </summary>
    Dim iCurrent As Integer

    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Saves the previous page name before this page marks itself as the active form.
        sLastForm = sActiveForm
        sActiveForm = "Magazine_Recruit"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim lg As String
        Dim sSQL As String
        Dim iTmp As Integer
        Dim q As New List(Of Dictionary(Of String, Object))

        lg = League.GetLeagueName

        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & ">" & " " & lg)
        Else
            webui.setCenterWindowRegion(lg)
        End If

        sSQL = GetToday()
        webui.setRightWindowRegion(sSQL)

        Call ModGlobals.ShowLeagueBanner(0, "Recruiting Guide")

        ' Clears every slot so a reload starts the duplicate check from empty and keeps no teams
        ' from an earlier load.
        For iTmp = 1 To 25
            iTeams(iTmp) = 0
        Next

        Dim iCount As Integer = 0

        q = g_gameDB.loadDataListSQL("SELECT * FROM RecClass ORDER BY TeamRank")
        For Each d In q
            'already entered?
            Dim bAdd As Boolean = True
            ' Scans all 25 slots, so a team keeps only its first and best-ranked position. For
            ' example, rows with TeamIDs 7, 3, 7, 9 fill slot 1 with 7, slot 2 with 3 and slot 3
            ' with 9.
            For iTmp = 1 To 25
                If iTeams(iTmp) = d("TeamID") Then
                    bAdd = False
                End If
            Next

            If bAdd = True Then
                iCount = iCount + 1
                iTeams(iCount) = d("TeamID")
            End If
        Next

        '=== main header
        sSQL = "<div class='ui five column grid' style='height:60px; margin-top:0px'>"
        ' Makes five outer columns of five inner cells each, with ids logo1 to logo25 numbered row
        ' by row. For example, outer column 2, inner cell 3 gives (2-1)*5+3, which is logo8.
        For i = 1 To 5
            sSQL = sSQL & "<div class='ui column' style='width:318px'>"
            sSQL = sSQL & "<div class='ui five column grid'>"
            For iTmp = 1 To 5
                sSQL = sSQL & "<div class='ui column' id='logo" & CStr((i - 1) * 5 + iTmp) & "'>"
                sSQL = sSQL & "</div>"
            Next
            sSQL = sSQL & "</div>"
            sSQL = sSQL & "</div>"
        Next
        sSQL = sSQL & "</div>"
        g_webUI.html("#logobarheader", sSQL & "", False)

        Dim sColor As String
        ' Draws one button per slot, and its clickteam number equals the slot index. The team's
        ' OLE primary color is turned into an HTML hex value and then lightened by 0.3. An empty
        ' slot looks up TeamList(0).
        For iTmp = 1 To 25
            sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList(iTeams(iTmp)).PrimeColor))
            sSQL = "<button class='ui button' style='width:60px; height:60px; background-color:" & LightenColor(sColor, 0.3) & _
                "'id='clickteam" & CStr(iTmp) & "'><img style='position:absolute; left:5px; top:5px; width:50px; height:50px' src='disk://graphics/logos/" _
                & TeamList(iTeams(iTmp)).GetLogoPath & "'></button>"
            g_webUI.html("#logo" & CStr(iTmp), sSQL & "", False)
        Next

        ' Puts the league logo into its own cell with a fixed dark background, separate from the
        ' 25 team buttons.
        sSQL = "<button class='ui button' style='width:60px; height:60px; background-color:#333333'>" & _
       "<img style='position:absolute; left:5px; top:5px; width:50px; height:50px' src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'></button>"
        g_webUI.html("#lglogo", sSQL & "", False)

        ' Starts on the best-ranked team, which is slot 1.
        iCurrent = 1
        Call ShowTeam()

    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Redraws the five recruit cards and the header for the team in slot iCurrent. Every page
    ''' callback uses it after changing iCurrent.
    ''' </summary>
    Private Sub ShowTeam()
        Dim i As Integer

        Dim sSQL As String
        Dim q As New List(Of Dictionary(Of String, Object))
        Dim f As New List(Of Dictionary(Of String, Object))


        Dim iCount As Integer = 0

        ' Sorting by Points in descending order means the first five rows are the team's five
        ' highest-point recruits.
        q = g_gameDB.loadDataListSQL("SELECT * FROM RecClass WHERE TeamID = " & iTeams(iCurrent) & " ORDER BY Points Desc")

        For Each d In q
            iCount = iCount + 1
            Dim p As clsPlayer
            Dim sjerseypic As String
            ' Rows after the fifth are still counted but never drawn, so iCount ends as the team's
            ' total row count.
            If iCount <= 5 Then
                p = PlayerList.Item(d("PlayerID"))
                sSQL = "disk://graphics/players/" & p.GetPhoto
                g_webUI.html("#imgrecruitmagpic" & CStr(iCount), "<img src='" & sSQL & "' style='max-width:185px; max-height:135px'>", False)
                '==============================================================


                Dim sRank As String = ""
                Dim sAward As String

                f = g_gameDB.loadDataListSQL("SELECT * FROM Awards WHERE PlayerID = " & p.UniquePID)

                ' Any award whose name starts with "Ranked" becomes the rank text with its last 19
                ' characters removed. If there are several such awards, the last one read wins.
                For Each fw In f
                    sAward = fw("AwardName")
                    If sAward.Substring(0, 6) = "Ranked" Then
                        sRank = sAward
                        sRank = sRank.Substring(0, sRank.Length - 19)
                    End If
                Next

                ' Only photos under "fac/" get a jersey image. It uses the team's jersey file,
                ' named after its logo path, if that file exists, and FA.png otherwise or when
                ' TeamID is 0. Any other photo gets an empty image source.
                If p.GetPhoto.Substring(0, 4) = "fac/" Then
                    If p.TeamID > 0 Then
                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & _
                                      TeamList.Item(p.TeamID).GetLogoPath) Then
                            sjerseypic = "disk://graphics/players/jerseys/" & TeamList.Item(p.TeamID).GetLogoPath
                        Else
                            sjerseypic = "disk://graphics/players/jerseys/FA.png"
                        End If
                    Else
                        sjerseypic = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    sjerseypic = ""
                End If
                g_webUI.html("#imgjerseypic" & CStr(iCount), "<img src='" & sjerseypic & "' style='max-width:185px; max-height:135px'>", False)

                '==============================================================
                g_webUI.html("#recruitmag" & CStr(iCount) & "name", "<a playerID=" & p.PlayerID & " class='player-link'>" & p.GetFirstName & " " & p.GetLastName & "</a>", False)

                Dim sHt As String
                Dim TColor As String
                ' Builds the info block under a position heading, with each label colored in the
                ' player's team primary color. When Country is 1 it shows both town and state;
                ' otherwise it shows only the state field.
                sHt = "<h3>" & ConvertFullPosition(p.Position) & "</h3>"
                TColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(p.TeamID).PrimeColor))
                sHt = sHt & "<div class='ui label' style='color:white; background-color:" & TColor & "'>" & "Bio" & "</div>" & p.GetDisplayHeight & "&nbsp;&nbsp;&nbsp;" & p.Weight & " lbs<br><br>"
                sHt = sHt & "<div class='ui label' style='color:white; background-color:" & TColor & "'>" & "High School" & "</div>" & p.GetHighSchool & "<br><br>"
                If p.Country = 1 Then
                    sHt = sHt & "<div class='ui label' style='color:white; background-color:" & TColor & "'>" & "Hometown" & "</div>" & _
                    p.GetHomeTown & ", " & p.GetHomeState & "<br><br>"
                Else
                    sHt = sHt & "<div class='ui label' style='color:white; background-color:" & TColor & "'>" & "Hometown" & "</div>" & p.GetHomeState & "<br><br>"
                End If
                sHt = sHt & "<div class='ui label' style='color:white; background-color:" & TColor & "'>" & "WSSN Rank" & "</div>" & sRank & "<br><br>"

                g_webUI.html("#recruitmag" & CStr(iCount) & "info", sHt & "", False)

                g_webUI.html("#recruitmag" & CStr(iCount) & "team", "<image src='disk://graphics/logos/" & TeamList(p.TeamID).GetLogoPath & "' height='20px' width='20px'>" & "&nbsp;&nbsp;" & TeamList(p.TeamID).GetSchoolName & " " & TeamList(p.TeamID).GetMascotName, False)

                p = Nothing
            End If
        Next

        ' Blanks slots iCount+1 to 5 so a team with fewer recruits does not keep the previous
        ' team's cards. For example, 3 rows clear slots 4 and 5.
        If iCount < 5 Then
            For i = iCount + 1 To 5
                g_webUI.html("#imgrecruitmagpic" & CStr(i), "", False)
                g_webUI.html("#imgjerseypic" & CStr(i), "", False)
                g_webUI.html("#recruitmag" & CStr(i) & "name", "", False)
                g_webUI.html("#recruitmag" & CStr(i) & "info", "", False)
                g_webUI.html("#recruitmag" & CStr(i) & "team", "", False)
            Next
        End If

        ' The header always shows the team in slot iCurrent, even when that team has no recruits.
        sSQL = "<img class='ui image' src='disk://graphics/logos/" & TeamList(iTeams(iCurrent)).GetLogoPath & "'>"
        sSQL = sSQL & "<div class='content'>" & TeamList(iTeams(iCurrent)).GetSchoolName & " " & _
                    TeamList(iTeams(iCurrent)).GetMascotName & "</div>"

        g_webUI.html("#teamheader", sSQL & "", False)

    End Sub

    Public Function loadLastTeam(webui As ElectricUI.WebUI, jsonObj As Object)
        ' Steps back one slot and wraps from slot 1 to slot 25, passing through empty slots as
        ' well.
        iCurrent = iCurrent - 1
        If iCurrent = 0 Then
            iCurrent = 25
        End If
        Call ShowTeam()
        Return Nothing
    End Function

    Public Function loadNextTeam(webui As ElectricUI.WebUI, jsonObj As Object)
        ' Steps forward one slot and wraps from slot 25 back to slot 1.
        iCurrent = iCurrent + 1
        If iCurrent > 25 Then
            iCurrent = 1
        End If
        Call ShowTeam()
        Return Nothing
    End Function

    Public Function loadShowMagTeam(webui As ElectricUI.WebUI, jsonObj As Object)
        ' ShowTeam reads iTeams(iCurrent), so this value is used as a slot position from 1 to 25,
        ' not as a TeamID.
        Dim iTeamID As Integer = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iTeam", Nothing)
        iCurrent = iTeamID
        Call ShowTeam()
        Return Nothing
    End Function

End Class
