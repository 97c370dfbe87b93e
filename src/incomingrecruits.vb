' Builds a recruiting summary page for the loaded team, showing three count panels (commitments,
' open scholarship offers, and recruits on the interest list who rank the team in their top ten)
' plus a sortable recruit table for whichever panel is chosen. OnLoadEnd sets the header, fills
' the three count fields in one pass over RecruitList, and draws the panels with ShowCounts. Each
' loadShow function redraws the panels with its own panel highlighted and returns the table's
' thead and tbody markup as a string. The counts are only recomputed in OnLoadEnd, so later
' redraws show the values from the last load. The team colour in sColor is worked out on first use
' by ShowCounts or returnItems and reused after that.
Imports System.Text
Imports ElectricUI

Public Class incomingrecruits
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' The team's primary colour as an HTML colour string. It stays empty until ShowCounts or
    ''' returnItems first needs it, is then kept for the life of the instance, and falls back to
    ''' "#000000" when no team is loaded.
    ''' </summary>
    Private sColor As String
    Private bAllowCoach As Boolean
    Private intPIDs(15) As Integer
    Private intPos(15) As Integer
    Private iTotalPlayers As Integer
    Private sTransaction As String
    Private CurrentID As Integer
    Private intPlayerToCut As Integer
    Private intPlayerToRedshirt As Integer
    ''' <summary>
    ''' iCount1, iCount2 and iCount3 hold the commitments, open offers and known-interest totals.
    ''' OnLoadEnd writes them and ShowCounts reads them.
    ''' </summary>
    Private iCount1 As Integer
    Private iCount2 As Integer
    Private iCount3 As Integer

    ''' <summary>
    ''' sLastForm must be set before sActiveForm is overwritten, so that it keeps the name of the
    ''' page that was showing before this one.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "IncomingRecruits"
        UseCardOrder = False

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
    End Sub

    ''' <summary>
    ''' Fills the header regions, computes the three counts, and draws the panels with the
    ''' commitments panel highlighted.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim strWindow As String
        Dim strName As String

        Dim sDate As String

        Dim iRegion As Integer
        Dim i As Integer
        Dim j As Integer
        Dim bListed As Boolean

        Dim bCheck As Boolean

        strName = League.GetLeagueName()
        ' The logo image is only added when the logo file exists under the league logo path plus
        ' "assn/". Otherwise the header shows the league name alone.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            strWindow = "<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & strName
        Else
            strWindow = strName
        End If
        webui.setCenterWindowRegion(strWindow)

        sDate = GetToday()
        webui.setRightWindowRegion(sDate)

        ' The counters are fields that are only ever incremented, so they are cleared here to stop
        ' totals adding up across repeated loads of the page.
        Me.iCount1 = 0
        Me.iCount2 = 0
        Me.iCount3 = 0
        ' With no team loaded (TeamLoaded is 0), all three counts stay at zero, but the panels are
        ' still drawn.
        If League.TeamLoaded > 0 Then
        For i = 1 To RecruitList.Count
            ' Because of the ElseIf, a recruit counts as either a commitment or an offer, never
            ' both. An offer only counts while the recruit is uncommitted to any team.
            If RecruitList.Item(i).CommittedTeam = League.TeamLoaded Then
                'commitments
                iCount1 += 1
            ElseIf RecruitList.Item(i).GetScholarshipOffer(League.TeamLoaded) And RecruitList.Item(i).CommittedTeam = 0 Then
                'current scholarship offers
                iCount2 += 1
            End If

            'interest list - only determine it for players not yet committed and only count them if they are on the interest list
            iRegion = GetRegionByGroup(RecruitList.Item(i).GetHomeState)
            ' A recruit is on the list if it is in the first 200 entries of its home region's
            ' report, or in the first 150 entries of report 7 (Country 1) or report 6 (any other
            ' country), or if the team has spent points on it. A match anywhere sets the flag, and
            ' nothing clears it again for that recruit.
            bListed = False
            For j = 1 To 200
                If RecruitReportList.Item(iRegion).GetPlayer(j) = RecruitList.Item(i).RecruitID Then
                    bListed = True
                End If
            Next j
            If RecruitList.Item(i).Country = 1 Then
                'U.S. recruit - check US
                For j = 1 To 150
                    If RecruitReportList.Item(7).GetPlayer(j) = RecruitList.Item(i).RecruitID Then
                        bListed = True
                    End If
                Next j
            Else
                For j = 1 To 150
                    If RecruitReportList.Item(6).GetPlayer(j) = RecruitList.Item(i).RecruitID Then
                        bListed = True
                    End If
                Next j
            End If
            ' Spending any recruiting points on a recruit puts it on the list even if no report
            ' names it.
            If RecruitList.Item(i).GetPointsSpent(League.TeamLoaded) > 0 Then bListed = True
            If bListed Then
                ' A listed recruit adds to iCount3 only when the team is in one of its ten top
                ' slots and it is still uncommitted. Because a flag is used, a team that fills two
                ' slots still adds one, not two.
                bCheck = False
                For j = 1 To 10
                    If RecruitList.Item(i).GetPlayerTop(j) = League.TeamLoaded And RecruitList.Item(i).CommittedTeam = 0 Then
                        bCheck = True
                    End If
                Next j
                If bCheck Then Me.iCount3 += 1
            End If


        Next i
        End If

        ' Panel 1 (commitments) is highlighted by default when the page opens.
        ShowCounts(1)
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function


    ''' <summary>
    ''' iShow chooses which panel gets the lightened team-colour background: 1 for commitments, 2
    ''' for offers, 3 for interest. The other panels are transparent, and any other value leaves all
    ''' three transparent. Output goes through the global g_webUI into #numcommits, #numoffers and
    ''' #numinterest, each of which is replaced whole.
    ''' </summary>
    Private Sub ShowCounts(ByVal iShow As Integer)
        Dim strHTML As String

        ' ColorTranslator.FromOle reads the team's OLE colour integer, and ToHtml turns it into an
        ' HTML colour string for use in CSS. The blank check means this lookup happens only once
        ' per instance.
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            If League.TeamLoaded > 0 Then
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If

        If iShow = 1 Then
            ' The highlighted panel uses the team colour lightened by a factor of 0.15.
            strHTML = "<div class='ui column' style='width:486px; height:150px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sColor, 0.15) & "'>"
        Else
            strHTML = "<div class='ui column' style='width:486px; height:150px; border-radius: 10px; margin:-14px; background-color: transparent'>"
        End If
        strHTML &= "<div class='ui huge inverted statistic' style='margin-left:160px; margin-top:10px'>"
        strHTML &= "<div class='value'>"
        ' The integer count is joined into the markup by implicit string conversion.
        strHTML &= iCount1
        strHTML &= "</div>"
        strHTML &= "<div class='label'>"
        strHTML &= "COMMITMENTS"
        strHTML &= "</div>"
        strHTML &= "</div>"
        strHTML &= "<div class='ui column'>"
        ' Each panel's button has its own id: btnshowcommits, btnshowoffers or btnshowinterest.
        strHTML &= "<button class='ui right labeled right floated icon inverted mini button' style='margin-top:-15px; margin-right:10px' id='btnshowcommits'><i class='arrow alternate circle right icon'></i>Show Commitments</button>"
        strHTML &= "</div>"
        strHTML &= "</div>"
        g_webUI.html("#numcommits", strHTML, False)

        If iShow = 2 Then
            strHTML = "<div class='ui column' style='width:486px; height:150px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sColor, 0.15) & "'>"
        Else
            strHTML = "<div class='ui column' style='width:486px; height:150px; border-radius: 10px; margin:-14px; background-color: transparent'>"
        End If
        strHTML &= "<div class='ui huge inverted statistic' style='margin-left:160px; margin-top:10px'>"
        strHTML &= "<div class='value'>"
        strHTML &= iCount2
        strHTML &= "</div>"
        strHTML &= "<div class='label'>"
        strHTML &= "CURRENT OFFERS"
        strHTML &= "</div>"
        strHTML &= "</div>"
        strHTML &= "<div class='ui column'>"
        strHTML &= "<button class='ui right labeled right floated icon inverted mini button' style='margin-top:-15px; margin-right:10px' id='btnshowoffers'><i class='arrow alternate circle right icon'></i>Show Offers</button>"
        strHTML &= "</div>"
        strHTML &= "</div>"
        g_webUI.html("#numoffers", strHTML, False)

        If iShow = 3 Then
            strHTML = "<div class='ui column' style='width:486px; height:150px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sColor, 0.15) & "'>"
        Else
            strHTML = "<div class='ui column' style='width:486px; height:150px; border-radius: 10px; margin:-14px; background-color: transparent'>"
        End If
        strHTML &= "<div class='ui huge inverted statistic' style='margin-left:160px; margin-top:10px'>"
        strHTML &= "<div class='value'>"
        strHTML &= iCount3
        strHTML &= "</div>"
        strHTML &= "<div class='label'>"
        strHTML &= "KNOWN INTEREST"
        strHTML &= "</div>"
        strHTML &= "</div>"
        strHTML &= "<div class='ui column'>"
        strHTML &= "<button class='ui right labeled right floated icon inverted mini button' style='margin-top:-15px; margin-right:10px' id='btnshowinterest'><i class='arrow alternate circle right icon'></i>Show Interested</button>"
        strHTML &= "</div>"
        strHTML &= "</div>"
        g_webUI.html("#numinterest", strHTML, False)
    End Sub

    ''' <summary>
    ''' Returns a dictionary whose only key, "color", holds the team colour. It repeats the lazy
    ''' setup from ShowCounts so it works whichever of the two runs first. Its parameters are not
    ''' read.
    ''' </summary>
    Function returnItems(webui As WebUI, ByVal jsonObj As Object)
        Dim hashes = New Dictionary(Of String, Object)


        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            If League.TeamLoaded > 0 Then
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If
        hashes.Add("color", sColor)

        Return hashes

    End Function

    ''' <summary>
    ''' Highlights panel 1 and returns table head and body markup with one row per recruit committed
    ''' to the loaded team, with a Verbal or Signed label.
    ''' </summary>
    Function loadShowCommits(webui As WebUI, ByVal jsonObj As Object)
        Dim strBody As New StringBuilder
        Dim strScholarship As String

        Dim sHomeString As String

        Dim Signings As New List(Of Dictionary(Of String, Object))

        Dim i As Integer

        Dim strPhoto As String
        Dim strJPhoto As String
        Dim iStars As Integer

        ShowCounts(1)

        strBody.Append("<thead><tr><th></th><th>PLAYER</th><th>HIGH SCHOOL & HOME TOWN</th><th>POS</th><th>HT/WT</th><th>NATIONAL RANK</th><th>POSITION RANK</th><th>WSSN RATING</th><th>STATUS</th></tr></thead>")

        strBody.Append("<tbody>")
        For i = 1 To RecruitList.Count
            ' The TeamLoaded > 0 test matters: with no team loaded, CommittedTeam = 0 would
            ' otherwise match every uncommitted recruit.
            If League.TeamLoaded > 0 And RecruitList.Item(i).CommittedTeam = League.TeamLoaded Then
                'commitments
                Signings = g_gameDB.loadDataListSQL("SELECT * FROM Signings WHERE Recruit = " & i)
                ' The status comes from the Type column of the first Signings row returned for
                ' position i: "V" gives an olive Verbal label, "S" a green Signed label, and
                ' anything else an empty cell.
                If Signings(0).Item("Type") = "V" Then
                    'verbal
                    strScholarship = "<div class='ui olive horizontal label'>Verbal</div>"
                ElseIf Signings(0).Item("Type") = "S" Then
                    'signed
                    strScholarship = "<div class='ui green horizontal label'>Signed</div>"
                Else
                    strScholarship = ""
                End If

                ' Generated ("fac/" prefix) or default photos get a jersey overlay: the committed
                ' team's jersey file if it exists under the app's disk folder, otherwise FA.png.
                ' Real photos get an empty jersey source. The Substring call needs the photo name
                ' to be at least four characters long.
                If RecruitList.Item(i).GetPhoto.Substring(0, 4) = "fac/" Or RecruitList.Item(i).GetPhoto = "default.png" Then
                    If RecruitList.Item(i).CommittedTeam > 0 Then
                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & TeamList.Item(RecruitList.Item(i).CommittedTeam).GetLogoPath) Then
                            strJPhoto = "disk://graphics/players/jerseys/" & TeamList.Item(RecruitList.Item(i).CommittedTeam).GetLogoPath
                        Else
                            strJPhoto = "disk://graphics/players/jerseys/FA.png"
                        End If
                    Else
                        strJPhoto = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    strJPhoto = ""
                End If
                ' The cell stacks two images inside a parent div, the photo and the jersey
                ' overlay, each capped at 56 by 41 pixels.
                strPhoto = ""
                strPhoto &= "<div class='image'>"
                strPhoto &= "<div class='parent'>"
                strPhoto &= "<div class='imgPhoto'>"
                strPhoto &= "<image src='disk://graphics/players/" & RecruitList.Item(i).GetPhoto & "' style='max-width:56px; max-height:41px';>"
                strPhoto &= "</div>"
                strPhoto &= "<div class='imgJersey'>"
                strPhoto &= "<image src='" & strJPhoto & "' style='max-width:56px; max-height:41px'>"
                strPhoto &= "</div>"
                strPhoto &= "</div>"
                strPhoto &= "</div>"

                ' Country 1 recruits show high school, town and state. Others show only the
                ' home-state value in parentheses.
                If RecruitList.Item(i).Country = 1 Then
                    sHomeString = RecruitList.Item(i).GetHighSchool & " (" & RecruitList.Item(i).GetHomeTown & ", " & RecruitList.Item(i).GetHomeState & ")"
                Else
                    sHomeString = "(" & RecruitList.Item(i).GetHomeState & ")"
                End If

                ' Stars come from national rank GetWSSNRank(1): 1–25 gives 10, 26–125 gives 8,
                ' 126–400 gives 6, 401–800 gives 4, and 801–1800 gives 2. Anything else, including
                ' 0 or ranks above 1800, gives 0. For example, rank 130 gives 6 stars.
                If RecruitList.Item(i).GetWSSNRank(1) > 0 And RecruitList.Item(i).GetWSSNRank(1) <= 25 Then
                    iStars = 10
                ElseIf RecruitList.Item(i).GetWSSNRank(1) > 25 And RecruitList.Item(i).GetWSSNRank(1) <= 125 Then
                    iStars = 8
                ElseIf RecruitList.Item(i).GetWSSNRank(1) > 125 And RecruitList.Item(i).GetWSSNRank(1) <= 400 Then
                    iStars = 6
                ElseIf RecruitList.Item(i).GetWSSNRank(1) > 400 And RecruitList.Item(i).GetWSSNRank(1) <= 800 Then
                    iStars = 4
                ElseIf RecruitList.Item(i).GetWSSNRank(1) > 800 And RecruitList.Item(i).GetWSSNRank(1) <= 1800 Then
                    iStars = 2
                Else
                    iStars = 0
                End If
                ' The data-sort attributes give the table raw sort keys: last name, position code,
                ' height before display formatting, and star count. The name link carries the
                ' recruit's RecruitID in a recruitID attribute with class recruit-link.
                strBody.Append("<tr><td>" & strPhoto & "</td><td data-sort=" & RecruitList.Item(i).GetLastName & "><a recruitID=" & CStr(RecruitList.Item(i).RecruitID) & " class='recruit-link'>" & RecruitList.Item(i).GetFirstName & " " & RecruitList.Item(i).GetLastName & "</a></td><td>" & sHomeString & "</td><td data-sort=" & RecruitList.Item(i).Position & ">" & ConvertPosition(RecruitList.Item(i).Position) & "</td><td data-sort=" & RecruitList.Item(i).Height & ">" & RecruitList.Item(i).GetDisplayHeight() & " / " & RecruitList.Item(i).Weight & " lbs</td><td>" & CStr(RecruitList.Item(i).GetWSSNRank(1)) & "</td><td>" & CStr(RecruitList.Item(i).GetWSSNRank(2)) & "</td><td data-sort=" & CStr(iStars) & ">" & GetRatingStarCode(iStars) & "</td><td>" & strScholarship & "</td></tr>")
            End If
        Next
        strBody.Append("</tbody>")
        Return strBody.ToString

    End Function

    ''' <summary>
    ''' Highlights panel 2 and returns rows for uncommitted recruits holding a scholarship offer
    ''' from the loaded team. Each row gets a Hot, Warm or Cool status based on interest and
    ''' top-five placement.
    ''' </summary>
    Function loadShowOffers(webui As WebUI, ByVal jsonObj As Object)
        Dim strBody As New StringBuilder
        Dim j As Integer

        Dim sHomeString As String
        Dim iTotal As Integer
        Dim iTeamTop As Integer
        Dim iPct As Double
        Dim iStatus As Integer

        Dim i As Integer
        Dim strStatus As String

        Dim strPhoto As String
        Dim strJPhoto As String
        Dim iStars As Integer

        ShowCounts(2)

        strBody.Append("<thead><tr><th></th><th>PLAYER</th><th>HIGH SCHOOL & HOME TOWN</th><th>POS</th><th>HT/WT</th><th>NATIONAL RANK</th><th>POSITION RANK</th><th>WSSN RATING</th><th>STATUS</th></tr></thead>")

        strBody.Append("<tbody>")
        For i = 1 To RecruitList.Count
            If RecruitList.Item(i).GetScholarshipOffer(League.TeamLoaded) And RecruitList.Item(i).CommittedTeam = 0 Then
                'current scholarship offers
                If League.GameDate <= 281 Then
                    ' iTotal is the amount interest is measured against, and it shrinks as
                    ' GameDate advances: up to 281 it is 110, up to 302 it is 90, up to 316 it is
                    ' 70, up to 330 it is 50, and after that 30. The same interest level therefore
                    ' reads hotter later in the calendar.
                    iTotal = 110
                ElseIf League.GameDate <= 302 Then
                    iTotal = 90
                ElseIf League.GameDate <= 316 Then
                    iTotal = 70
                ElseIf League.GameDate <= 330 Then
                    iTotal = 50
                Else
                    iTotal = 30
                End If
                ' iTeamTop is the loaded team's slot (1–10) in the recruit's top list, or 0 if the
                ' team is not there. If the team fills more than one slot, the last one checked
                ' wins.
                iTeamTop = 0
                For j = 1 To 10
                    If RecruitList.Item(i).GetPlayerTop(j) > 0 And RecruitList.Item(i).GetPlayerTop(j) = League.TeamLoaded Then
                        iTeamTop = j
                    End If
                Next j
                ' The status depends on interest divided by iTotal. For example, at GameDate 300
                ' iTotal is 90: interest 72 gives 0.8 (Hot), 45 gives 0.5 (Warm), and 44 gives
                ' Cool. A top-five slot gives the plain label with an odd iStatus (1, 3, 5);
                ' otherwise a darker custom-coloured label with an even iStatus (2, 4, 6). Sorting
                ' on iStatus therefore runs from top-five Hot down to Cool outside the top five.
                iPct = CDbl(RecruitList.Item(i).GetInterest(League.TeamLoaded)) / CDbl(iTotal)
                If iPct >= 0.8 Then
                    'hot
                    If iTeamTop > 0 And iTeamTop <= 5 Then
                        iStatus = 1
                        strStatus = "<div class='ui orange horizontal label'>Hot</div>"
                    Else
                        iStatus = 2
                        strStatus = "<div class='ui orange horizontal label' style='background-color:#A8561A; color:white'>Hot</div>"
                    End If
                ElseIf iPct >= 0.5 Then
                    'warm
                    If iTeamTop > 0 And iTeamTop <= 5 Then
                        iStatus = 3
                        strStatus = "<div class='ui yellow horizontal label'>Warm</div>"
                    Else
                        iStatus = 4
                        strStatus = "<div class='ui yellow horizontal label' style='background-color:#D79F0F; color:white'>Warm</div>"
                    End If
                Else
                    'cool
                    If iTeamTop > 0 And iTeamTop <= 5 Then
                        iStatus = 5
                        strStatus = "<div class='ui blue horizontal label'>Cool</div>"
                    Else
                        iStatus = 6
                        strStatus = "<div class='ui blue horizontal label' style='background-color:#2D64A2; color:white'>Cool</div>"
                    End If
                End If

                ' Generated or default photos always get the FA.png jersey overlay here, with no
                ' team jersey lookup.
                If RecruitList.Item(i).GetPhoto.Substring(0, 4) = "fac/" Or RecruitList.Item(i).GetPhoto = "default.png" Then
                    strJPhoto = "disk://graphics/players/jerseys/FA.png"
                Else
                    strJPhoto = ""
                End If
                strPhoto = ""
                strPhoto &= "<div class='image'>"
                strPhoto &= "<div class='parent'>"
                strPhoto &= "<div class='imgPhoto'>"
                strPhoto &= "<image src='disk://graphics/players/" & RecruitList.Item(i).GetPhoto & "' style='max-width:56px; max-height:41px';>"
                strPhoto &= "</div>"
                strPhoto &= "<div class='imgJersey'>"
                strPhoto &= "<image src='" & strJPhoto & "' style='max-width:56px; max-height:41px'>"
                strPhoto &= "</div>"
                strPhoto &= "</div>"
                strPhoto &= "</div>"

                If RecruitList.Item(i).Country = 1 Then
                    sHomeString = RecruitList.Item(i).GetHighSchool & " (" & RecruitList.Item(i).GetHomeTown & ", " & RecruitList.Item(i).GetHomeState & ")"
                Else
                    sHomeString = "(" & RecruitList.Item(i).GetHomeState & ")"
                End If

                If RecruitList.Item(i).GetWSSNRank(1) > 0 And RecruitList.Item(i).GetWSSNRank(1) <= 25 Then
                    iStars = 10
                ElseIf RecruitList.Item(i).GetWSSNRank(1) > 25 And RecruitList.Item(i).GetWSSNRank(1) <= 125 Then
                    iStars = 8
                ElseIf RecruitList.Item(i).GetWSSNRank(1) > 125 And RecruitList.Item(i).GetWSSNRank(1) <= 400 Then
                    iStars = 6
                ElseIf RecruitList.Item(i).GetWSSNRank(1) > 400 And RecruitList.Item(i).GetWSSNRank(1) <= 800 Then
                    iStars = 4
                ElseIf RecruitList.Item(i).GetWSSNRank(1) > 800 And RecruitList.Item(i).GetWSSNRank(1) <= 1800 Then
                    iStars = 2
                Else
                    iStars = 0
                End If
                ' The row matches the commitments table, except the status cell sorts by iStatus
                ' rather than by its label text.
                strBody.Append("<tr><td>" & strPhoto & "</td><td data-sort=" & RecruitList.Item(i).GetLastName & "><a recruitID=" & CStr(RecruitList.Item(i).RecruitID) & " class='recruit-link'>" & RecruitList.Item(i).GetFirstName & " " & RecruitList.Item(i).GetLastName & "</a></td><td>" & sHomeString & "</td><td data-sort=" & RecruitList.Item(i).Position & ">" & ConvertPosition(RecruitList.Item(i).Position) & "</td><td data-sort=" & RecruitList.Item(i).Height & ">" & RecruitList.Item(i).GetDisplayHeight() & " / " & RecruitList.Item(i).Weight & " lbs</td><td>" & CStr(RecruitList.Item(i).GetWSSNRank(1)) & "</td><td>" & CStr(RecruitList.Item(i).GetWSSNRank(2)) & "</td><td data-sort=" & CStr(iStars) & ">" & GetRatingStarCode(iStars) & "</td><td data-sort=" & CStr(iStatus) & ">" & strStatus & "</td></tr>")
            End If
        Next
        strBody.Append("</tbody>")
        Return strBody.ToString
    End Function

    ''' <summary>
    ''' Highlights panel 3 and, for each recruit, repeats the OnLoadEnd listing test. Listed,
    ''' uncommitted recruits that rank the team in their top ten get a row with the same Hot, Warm
    ''' or Cool scheme used for offers. With no team loaded, the body is empty.
    ''' </summary>
    Function loadShowInterest(webui As WebUI, ByVal jsonObj As Object)
        Dim strBody As New StringBuilder
        Dim j As Integer

        Dim sHomeString As String
        Dim iTotal As Integer
        Dim iPct As Double
        Dim iStatus As Integer
        Dim iPlayerTop As Integer

        Dim iRegion As Integer
        Dim i As Integer
        Dim bListed As Boolean
        Dim strStatus As String

        Dim strPhoto As String
        Dim strJPhoto As String
        Dim iStars As Integer
        Dim bFound As Boolean

        Dim iTeam As Integer

        ShowCounts(3)

        ' iTeam is used for the guard and the points check. Other calls read League.TeamLoaded
        ' directly, which has the same value.
        iTeam = League.TeamLoaded

        strBody.Append("<thead><tr><th></th><th>PLAYER</th><th>HIGH SCHOOL & HOME TOWN</th><th>POS</th><th>HT/WT</th><th>NATIONAL RANK</th><th>POSITION RANK</th><th>WSSN RATING</th><th>STATUS</th></tr></thead>")

        strBody.Append("<tbody>")

        If iTeam > 0 Then
            For i = 1 To RecruitList.Count

                'interest list - only determine it for players not yet committed and only count them if they are on the interest list
                bListed = False
                ' The listing test matches OnLoadEnd: the first 200 entries of the home region's
                ' report, then the first 150 of report 7 or report 6 depending on Country, then
                ' any points spent.
                iRegion = GetRegionByGroup(RecruitList.Item(i).GetHomeState)
                For j = 1 To 200
                    If RecruitReportList.Item(iRegion).GetPlayer(j) = RecruitList.Item(i).RecruitID Then
                        bListed = True
                    End If
                Next j
                If RecruitList.Item(i).Country = 1 Then
                    'U.S. recruit - check US
                    For j = 1 To 150
                        If RecruitReportList.Item(7).GetPlayer(j) = RecruitList.Item(i).RecruitID Then
                            bListed = True

                        End If
                    Next j
                Else
                    For j = 1 To 150
                        If RecruitReportList.Item(6).GetPlayer(j) = RecruitList.Item(i).RecruitID Then
                            bListed = True
                        End If
                    Next j
                End If
                If RecruitList.Item(i).GetPointsSpent(iTeam) > 0 Then bListed = True

                If bListed Then
                    ' iPlayerTop is not reset for each recruit, but it is only read when bFound is
                    ' true, and the same loop sets it whenever bFound becomes true. The value used
                    ' therefore always belongs to the current recruit, and if the team fills more
                    ' than one slot, the last slot wins.
                    bFound = False
                    For j = 1 To 10
                        If RecruitList.Item(i).GetPlayerTop(j) = League.TeamLoaded And RecruitList.Item(i).CommittedTeam = 0 Then
                            bFound = True
                            iPlayerTop = j
                        End If
                    Next j

                    If bFound Then
                        'interest list
                        If League.GameDate <= 281 Then
                            ' The same GameDate schedule as the offers table sets iTotal: 110, 90,
                            ' 70, 50, then 30.
                            iTotal = 110
                        ElseIf League.GameDate <= 302 Then
                            iTotal = 90
                        ElseIf League.GameDate <= 316 Then
                            iTotal = 70
                        ElseIf League.GameDate <= 330 Then
                            iTotal = 50
                        Else
                            iTotal = 30
                        End If
                        ' The same ratio and 0.8 and 0.5 cut-offs as the offers table, with
                        ' iPlayerTop deciding between the plain and darker label.
                        iPct = CDbl(RecruitList.Item(i).GetInterest(League.TeamLoaded)) / CDbl(iTotal)
                        If iPct >= 0.8 Then
                            'hot
                            If iPlayerTop > 0 And iPlayerTop <= 5 Then
                                iStatus = 1
                                strStatus = "<div class='ui orange horizontal label'>Hot</div>"
                            Else
                                iStatus = 2
                                strStatus = "<div class='ui orange horizontal label' style='background-color:#A8561A; color:white'>Hot</div>"
                            End If
                        ElseIf iPct >= 0.5 Then
                            'warm
                            If iPlayerTop > 0 And iPlayerTop <= 5 Then
                                iStatus = 3
                                strStatus = "<div class='ui yellow horizontal label'>Warm</div>"
                            Else
                                iStatus = 4
                                strStatus = "<div class='ui yellow horizontal label' style='background-color:#D79F0F; color:white'>Warm</div>"
                            End If
                        Else
                            'cool
                            If iPlayerTop > 0 And iPlayerTop <= 5 Then
                                iStatus = 5
                                strStatus = "<div class='ui blue horizontal label'>Cool</div>"
                            Else
                                iStatus = 6
                                strStatus = "<div class='ui blue horizontal label' style='background-color:#2D64A2; color:white'>Cool</div>"
                            End If
                        End If

                        ' Generated or default photos get the FA.png jersey overlay, the same as
                        ' in the offers table.
                        If RecruitList.Item(i).GetPhoto.Substring(0, 4) = "fac/" Or RecruitList.Item(i).GetPhoto = "default.png" Then
                            strJPhoto = "disk://graphics/players/jerseys/FA.png"
                        Else
                            strJPhoto = ""
                        End If
                        strPhoto = ""
                        strPhoto &= "<div class='image'>"
                        strPhoto &= "<div class='parent'>"
                        strPhoto &= "<div class='imgPhoto'>"
                        strPhoto &= "<image src='disk://graphics/players/" & RecruitList.Item(i).GetPhoto & "' style='max-width:56px; max-height:41px';>"
                        strPhoto &= "</div>"
                        strPhoto &= "<div class='imgJersey'>"
                        strPhoto &= "<image src='" & strJPhoto & "' style='max-width:56px; max-height:41px'>"
                        strPhoto &= "</div>"
                        strPhoto &= "</div>"
                        strPhoto &= "</div>"

                        If RecruitList.Item(i).Country = 1 Then
                            sHomeString = RecruitList.Item(i).GetHighSchool & " (" & RecruitList.Item(i).GetHomeTown & ", " & RecruitList.Item(i).GetHomeState & ")"
                        Else
                            sHomeString = "(" & RecruitList.Item(i).GetHomeState & ")"
                        End If

                        If RecruitList.Item(i).GetWSSNRank(1) > 0 And RecruitList.Item(i).GetWSSNRank(1) <= 25 Then
                            iStars = 10
                        ElseIf RecruitList.Item(i).GetWSSNRank(1) > 25 And RecruitList.Item(i).GetWSSNRank(1) <= 125 Then
                            iStars = 8
                        ElseIf RecruitList.Item(i).GetWSSNRank(1) > 125 And RecruitList.Item(i).GetWSSNRank(1) <= 400 Then
                            iStars = 6
                        ElseIf RecruitList.Item(i).GetWSSNRank(1) > 400 And RecruitList.Item(i).GetWSSNRank(1) <= 800 Then
                            iStars = 4
                        ElseIf RecruitList.Item(i).GetWSSNRank(1) > 800 And RecruitList.Item(i).GetWSSNRank(1) <= 1800 Then
                            iStars = 2
                        Else
                            iStars = 0
                        End If
                        ' The row layout matches the offers table, including the iStatus sort key
                        ' on the status cell.
                        strBody.Append("<tr><td>" & strPhoto & "</td><td data-sort=" & RecruitList.Item(i).GetLastName & "><a recruitID=" & CStr(RecruitList.Item(i).RecruitID) & " class='recruit-link'>" & RecruitList.Item(i).GetFirstName & " " & RecruitList.Item(i).GetLastName & "</a></td><td>" & sHomeString & "</td><td data-sort=" & RecruitList.Item(i).Position & ">" & ConvertPosition(RecruitList.Item(i).Position) & "</td><td data-sort=" & RecruitList.Item(i).Height & ">" & RecruitList.Item(i).GetDisplayHeight() & " / " & RecruitList.Item(i).Weight & " lbs</td><td>" & CStr(RecruitList.Item(i).GetWSSNRank(1)) & "</td><td>" & CStr(RecruitList.Item(i).GetWSSNRank(2)) & "</td><td data-sort=" & CStr(iStars) & ">" & GetRatingStarCode(iStars) & "</td><td data-sort=" & CStr(iStatus) & ">" & strStatus & "</td></tr>")
                    End If
                End If
            Next i
        End If
        ' The returned markup contains only thead and tbody, with no table element of its own.
        strBody.Append("</tbody>")
        Return strBody.ToString
    End Function

End Class
