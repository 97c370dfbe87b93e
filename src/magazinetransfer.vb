' Shows a paged "Transfer Guide" magazine of transfer players, up to five per page, using the rank
' bands in the TransferPrev table. OnLoadStart marks this form as active, and OnLoadEnd fills the
' header regions and the banner, then draws page 1. Script calls to loadMag switch pages: it
' blanks the five slots and draws again. ShowPlayers reads the shared page number in iCurrent to
' pick the rank band, then fills the slot elements suffixed 1 to 5 and the matching CardOrder
' entries.
Imports QlmLicenseLib
Imports ElectricUI

Public Class magazinetransfer
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Current page number; ShowPlayers maps 1 to 4 onto five-rank bands, 5 onto every rank above
    ''' 20, and any other value onto no rows.
    ''' </summary>
    Private iCurrent As Integer

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' The previous form must be saved before the active one is overwritten, or it is lost.
        sLastForm = sActiveForm
        sActiveForm = "Magazine_Transfer"
        ' ShowPlayers later fills CardOrder(1..n) with the IDs of the players it shows.
        UseCardOrder = True
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim leagueName As String
        Dim today As String

        leagueName = League.GetLeagueName

        ' The logo image is shown only if its file exists; otherwise the region gets the plain
        ' league name.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & leagueName)
        Else
            webui.setCenterWindowRegion(leagueName)
        End If

        today = GetToday()

        webui.setRightWindowRegion(today)

        ' Emptied before the first page fills it, so no IDs remain from an earlier screen.
        ClearCardOrder()
        ShowLeagueBanner(0, "Transfer Guide")

        ' Page 1 shows ranks up to 5.
        iCurrent = 1
        ShowPlayers()
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    Private Sub ShowPlayers()
        Dim html As String
        Dim rst As List(Of Dictionary(Of String, Object))
        Dim rst2 As List(Of Dictionary(Of String, Object))
        Dim i As Integer
        Dim player As clsPlayer
        Dim imgpath As String
        Dim color As String
        Dim imagesource As String
        Dim print As Boolean

        rst = New List(Of Dictionary(Of String, Object))
        rst2 = New List(Of Dictionary(Of String, Object))


        ' Past game date 53 nothing is drawn; after loadMag has cleared them, the slots stay
        ' blank.
        If League.GameDate > 53 Then Exit Sub

        i = 0

        ' Ordering by Rank keeps slot numbers in rank order within a band.
        rst = g_gameDB.loadDataListSQL("SELECT * FROM TransferPrev ORDER BY Rank")

        For Each row In rst
            print = False
            ' For example, on page 3 ranks 11 to 15 pass; if rank 11 is absent, rank 12 takes slot
            ' 1. Ranks of 5 or below, including zero, all land on page 1.
            If iCurrent = 1 And row("Rank") <= 5 Then
                print = True
            ElseIf iCurrent = 2 And row("Rank") > 5 And row("Rank") <= 10 Then
                print = True
            ElseIf iCurrent = 3 And row("Rank") > 10 And row("Rank") <= 15 Then
                print = True
            ElseIf iCurrent = 4 And row("Rank") > 15 And row("Rank") <= 20 Then
                print = True
            ElseIf iCurrent = 5 And row("Rank") > 20 Then
                print = True
            End If

            If print Then
                ' i counts only the rows that pass, so it is the slot number for every element ID
                ' and for CardOrder.
                i = i + 1
                ' PlayerList is indexed by the row's PlayerID.
                player = PlayerList.Item(row("PlayerID"))
                CardOrder(i) = player.PlayerID

                imgpath = "disk://graphics/players/" & player.GetPhoto
                g_webUI.html("#imgtransfermagpic" & i, "<img src='" & imgpath & "' style='max-width:185px; max-height:135px'>", False)

                ' A photo path starting with "fac/" gets the FA jersey image; any other path gets
                ' an img with an empty src. The path must be at least four characters long for
                ' Substring to work.
                If player.GetPhoto.Substring(0, 4) = "fac/" Then
                    imagesource = "disk://graphics/players/jerseys/FA.png"
                Else
                    imagesource = ""
                End If
                g_webUI.html("#imgjerseypic" & i, "<img src='" & imagesource & "' style='max-width:185px; max-height:135px'>", False)

                g_webUI.html("#transfermag" & i & "name", "<a playerID=" & player.PlayerID & " class='player-link'>" & player.GetFirstName & " " & player.GetLastName & "</a>", False)


                ' A positive TransferFrom is a team key. That team's OLE primary colour becomes an
                ' HTML colour for the tag and every label below; with no source team the labels
                ' are black.
                If row("TransferFrom") > 0 Then
                    color = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(row("TransferFrom")).PrimeColor))
                    html = "<h3>" & ConvertFullPosition(player.Position) & "</h3><br>" & "<div class='ui small tag label' style='color:white; background-color:" & color & "'>" & "Transfer from " & TeamList.Item(row("TransferFrom")).GetSchoolName & "</div><br><br>"

                Else
                    color = "#000000"
                    html = "<h3>" & ConvertFullPosition(player.Position) & "</h3>"
                End If
                ' # Bio #
                html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Bio</div>&nbsp;" & player.GetDisplayHeight & "&nbsp;&nbsp;&nbsp;" & player.Weight & " lbs<br><br>"

                html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Hometown</div>&nbsp;" & player.GetHomeTown & ", " & player.GetHomeState & "<br><br>"

                ' Last season's stats are keyed by UniquePID, not PlayerID, and only the first
                ' matching row is read.
                rst2 = g_gameDB.loadDataListSQL("SELECT * FROM LastSeason Where PlayerID = " & player.UniquePID)
                ' #stats #
                If rst2.Count > 0 Then
                    ' Format with "0.0" rounds to one decimal place, so 12.36 shows as "12.4".
                    html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Points Per Game</div>&nbsp;" & Format(rst2.Item(0).Item("PPG"), "0.0") & "<br><br>"
                    html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Assists Per Game</div>&nbsp;" & Format(rst2.Item(0).Item("APG"), "0.0") & "<br><br>"
                    html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Rebounds Per Game</div>&nbsp;" & Format(rst2.Item(0).Item("RPG"), "0.0") & "<br><br>"
                    html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Blocks Per Game</div>&nbsp;" & Format(rst2.Item(0).Item("BPG"), "0.0") & "<br><br>"
                    html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Steals Per Game</div>&nbsp;" & Format(rst2.Item(0).Item("SPG"), "0.0") & "<br><br>"
                Else
                    html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Points Per Game</div>&nbsp;0.0<br><br>"
                    html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Assists Per Game</div>&nbsp;0.0<br><br>"
                    html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Rebounds Per Game</div>&nbsp;0.0<br><br>"
                    html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Blocks Per Game</div>&nbsp;0.0<br><br>"
                    html = html & "<div class='ui label' style='color:white; background-color:" & color & "'>Steals Per Game</div>&nbsp;0.0<br><br>"
                End If
                ' Position, transfer tag, bio, hometown and stats go into the info element as one
                ' string.
                g_webUI.html("#transfermag" & i & "info", html & "", False)


                ' # Team Preferences #
                html = "<h5>Top School Preferences</h5>"

                ' Each preference is shown only when its team key is positive. Only School1 lacks
                ' a leading break, so if School1 is 0 the list starts with a blank line.
                If row("School1") > 0 Then html = html & "<image src='disk://graphics/logos/" & TeamList.Item(row("School1")).GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp;" & TeamList.Item(row("School1")).GetSchoolName & " " & TeamList.Item(row("School1")).GetMascotName

                If row("School2") > 0 Then html = html & "<br><image src='disk://graphics/logos/" & TeamList.Item(row("School2")).GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp;" & TeamList.Item(row("School2")).GetSchoolName & " " & TeamList.Item(row("School2")).GetMascotName

                If row("School3") > 0 Then html = html & "<br><image src='disk://graphics/logos/" & TeamList.Item(row("School3")).GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp;" & TeamList.Item(row("School3")).GetSchoolName & " " & TeamList.Item(row("School3")).GetMascotName

                If row("School4") > 0 Then html = html & "<br><image src='disk://graphics/logos/" & TeamList.Item(row("School4")).GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp;" & TeamList.Item(row("School4")).GetSchoolName & " " & TeamList.Item(row("School4")).GetMascotName

                If row("School5") > 0 Then html = html & "<br><image src='disk://graphics/logos/" & TeamList.Item(row("School5")).GetLogoPath & "' height='20px' width='20px'>&nbsp;&nbsp;" & TeamList.Item(row("School5")).GetSchoolName & " " & TeamList.Item(row("School5")).GetMascotName

                g_webUI.html("#transfermag" & i & "team", html & "", False)

                ' The player is released before the next row is handled.
                player = Nothing
            End If
        Next row
    End Sub

    ''' <summary>
    ''' Called from script with a data object whose "iPage" sets the page. A value outside 1 to 5
    ''' leaves all slots blank, and the function always returns Nothing.
    ''' </summary>
    Function loadMag(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        ' All five slots and CardOrder are emptied first, so a page with fewer rows leaves the
        ' later slots blank.
        iCurrent = HelperLib.getValueFromJSDataObject(jsonObj, "iPage", Nothing)
        ClearCardOrder()
        For slot As Integer = 1 To 5
            g_webUI.html("#imgtransfermagpic" & slot, "", False)
            g_webUI.html("#imgjerseypic" & slot, "", False)
            g_webUI.html("#transfermag" & slot & "name", "", False)
            g_webUI.html("#transfermag" & slot & "info", "", False)
            g_webUI.html("#transfermag" & slot & "team", "", False)
        Next slot
        ' Draws the new page into the cleared slots, using the iCurrent just set.
        ShowPlayers()
        Return Nothing
    End Function
End Class
