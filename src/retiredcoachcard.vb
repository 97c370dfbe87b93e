' Builds a modal card for one retired coach. Opening it from a link stores the coach ID from the
' query string in the shared global g_SelectedRCID. On show, the window's center region gets the
' league name, with the logo when its file exists, and the right region gets today's date, before
' the client script vbDisplayRetiredCoachCard is called. ShowRCCStats reads that coach's season
' history for the stored ID and returns the table's header and body markup. As a side effect it
' writes a career-totals banner into #retiredcoachcardheader. OnShowFromLink must therefore set
' the ID before ShowRCCStats runs, or the card shows whichever coach was selected last.
Imports EVVITO.ModGlobals
Imports ElectricUI

Public Class retiredcoachcard : Implements IPageModal

    ''' <summary>
    ''' Border and left-column color for the banner, set to black inside ShowRCCStats just before it
    ''' is used.
    ''' </summary>
    Private sColor As String

    Public Sub OnShowFromLink(ByVal webui As WebUI,
                              ByVal activePageHandler As IPageHandler,
                              ByVal queryStringParams As Dictionary(Of String, Object)) Implements IPageModal.OnShowFromLink
        ' The "retiredcoachID" key must be present, or the dictionary lookup throws, and its value
        ' must convert with CInt.
        g_SelectedRCID = CInt(queryStringParams("retiredcoachID"))
    End Sub
    Public Sub OnHostPageLoad(ByVal webui As WebUI,
                              ByVal activePageHandler As IPageHandler) Implements IPageModal.OnHostPageLoad



    End Sub
    Public Sub OnHostPageCloseDown(ByVal webui As WebUI) Implements IPageModal.OnHostPageCloseDown

    End Sub
    Public Sub OnShow(ByVal webui As WebUI,
                      ByVal activePageHandler As IPageHandler,
                      ByVal params As Object) Implements IPageModal.OnShow
        Dim lName As String
        Dim today As String

        lName = League.GetLeagueName

        If fileExists(League.GetLogoPath() & "assn/" & League.GetLeagueLogoPath()) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> " & lName)
        Else
            webui.setCenterWindowRegion(lName)
        End If

        today = GetToday()
        webui.setRightWindowRegion(today)

        ' Runs only after both window regions are filled, so the client script sees the finished
        ' header.
        g_webUI.executeJavaScript("vbDisplayRetiredCoachCard()")
    End Sub
    Public Sub OnClose(ByVal webui As WebUI,
                       ByVal activePageHandler As IPageHandler) Implements IPageModal.OnClose

    End Sub
    ''' <summary>
    ''' Returns only the table markup. The banner is pushed to the page directly, so calling this
    ''' also refreshes the header.
    ''' </summary>
    Function ShowRCCStats()
        Dim str As New System.Text.StringBuilder
        Dim rcList As New List(Of Dictionary(Of String, Object))
        Dim dict As Dictionary(Of String, Object)
        Dim fullName As String
        Dim record As String
        Dim total As Integer
        Dim postseason As String
        ' The global is read once, so every query and total in this call refers to the same coach.
        Dim rcID As Integer = g_SelectedRCID
        ' Career totals are summed across every returned season.
        Dim totalW As Long = 0
        Dim totalL As Long = 0
        Dim tWinPct As String
        Dim fstring As String


        str.Append("<thead><tr><th>Season</th><th>Team</th><th>Record</th><th>Postseason</th></tr></thead>")



        str.Append("<tbody>")

        ' Seasons come newest first, so table rows are in descending season order.
        rcList = g_gameDB.loadDataListSQL("SELECT * FROM CoachHistory WHERE CoachID = " & rcID & " ORDER BY Season DESC")
        For Each dict In rcList
            ' Overwritten on each row, so the banner shows the name from the last row, which is
            ' the oldest season. It stays unset when the coach has no rows.
            fullName = dict.Item("CoachName")
            totalW += dict.Item("Wins")
            totalL += dict.Item("Losses")
            record = dict.Item("Wins") & "-" & dict.Item("Losses")
            ' The percentage is wins over games played. For example, 9 wins and 3 losses gives
            ' "9-3 (.750)". A season with no games gives "0-0(.000)", with no space before the
            ' parenthesis.
            If dict.Item("Wins") + dict.Item("Losses") > 0 Then
                total = dict.Item("Wins") + dict.Item("Losses")
                record = record & " (" & Format(dict.Item("Wins") / total, ".000") & ")"
            Else
                record = record & "(.000)"
            End If


            ' A rank is appended only when it is positive, e.g. "9-3 (.750)[Rank #4]".
            If dict.Item("Rank") > 0 Then
                record = record & "[Rank #" & dict.Item("Rank") & "]"
            End If
            ' An empty postseason value becomes a single space, so the cell is never empty.
            If dict.Item("Postseason") <> "" Then
                postseason = dict.Item("Postseason")
            Else
                postseason = " "
            End If
            str.Append("<tr><td>" & dict.Item("Season") & "</td><td>" & dict.Item("Team") & "</td><td>" &
                            record & "</td><td>" & postseason & "</td></tr>")
        Next

        str.Append("</tbody>")
        ' The guard avoids dividing by zero when the coach has no games. For example, 120 wins and
        ' 80 losses gives .600.
        If totalW + totalL > 0 Then
            tWinPct = Format(totalW / (totalW + totalL), ".000")
        Else
            tWinPct = ".000"
        End If

        sColor = "#000000"
        fstring = "<div style = 'height:174px; border:10px solid" & sColor & "; padding:20px'>"
        ' page header
        fstring = fstring & "<div class='ui four column grid' style='height:140px; overflow:hidden; position:relative; background-color:black'>"

        ' The four banner column widths, 14%, 8%, 42% and 36%, add up to 100%.
        fstring = fstring & "<div class='ui column' style='width:14%; background-color:" & sColor & "'>"
        fstring = fstring & "</div>"
        ' 
        ' Empty space
        ' 
        fstring = fstring & "<div class='ui column' style='width:8%; margin-top:-15px'>"
        fstring = fstring & "</div>"


        '
        ' Coach name
        '
        fstring = fstring & "<div class='ui column' style='width:42%; margin-top:-15px'>"
        ' The name is upper-cased for display.
        fstring = fstring & "<label style='font-family:Oswald; font-size:65px; color:#D5D6D7; padding-top:-10px'>" & UCase(fullName) & "</label>"
        fstring = fstring & "</div>"
        ' 
        ' Coach's record
        ' 
        fstring = fstring & "<div class='ui column' style='width:36%; margin-top:20px'>"

        ' The record area is a five-column grid. Only the first three columns hold values (wins,
        ' losses and percentage). The last two keep the same structure with empty value and label.
        fstring = fstring & "<div class='ui five column grid'>"
        fstring = fstring & "<div class='ui column'>"

        fstring = fstring & "<div class='ui small inverted statistic'>"
        fstring = fstring & "<div class='value'>"

        fstring = fstring & totalW

        fstring = fstring & "</div>"
        fstring = fstring & "<div class='label' style='color:#A1A9A3'>"

        fstring = fstring & "Career<br />"
        fstring = fstring & "Wins"

        fstring = fstring & "</div>"
        fstring = fstring & "</div>"

        fstring = fstring & "</div>"
        fstring = fstring & "<div class='ui column'>"

        fstring = fstring & "<div class='ui small inverted statistic'>"
        fstring = fstring & "<div class='value'>"

        fstring = fstring & totalL

        fstring = fstring & "</div>"
        fstring = fstring & "<div class='label' style='color:#A1A9A3'>"

        fstring = fstring & "Career<br />"
        fstring = fstring & "Losses"

        fstring = fstring & "</div>"
        fstring = fstring & "</div>"

        fstring = fstring & "</div>"

        fstring = fstring & "<div class='ui column'>"

        fstring = fstring & "<div class='ui small inverted statistic'>"
        fstring = fstring & "<div class='value'>"

        fstring = fstring & tWinPct

        fstring = fstring & "</div>"
        fstring = fstring & "<div class='label' style='color:#A1A9A3'>"

        fstring = fstring & "Winning<br />"
        fstring = fstring & "Percentage"

        fstring = fstring & "</div>"
        fstring = fstring & "</div>"

        fstring = fstring & "</div>"
        fstring = fstring & "<div class='ui column'>"

        fstring = fstring & "<div class='ui small inverted statistic'>"
        fstring = fstring & "<div class='value'>"

        ' The fourth statistic slot is left blank.
        fstring = fstring & ""

        fstring = fstring & "</div>"
        fstring = fstring & "<div class='label' style='color:#A1A9A3'>"

        fstring = fstring & "<br />"
        fstring = fstring & ""

        fstring = fstring & "</div>"
        fstring = fstring & "</div>"

        fstring = fstring & "</div>"
        fstring = fstring & "<div class='ui column'>"

        fstring = fstring & "<div class='ui small inverted statistic'>"
        fstring = fstring & "<div class='value'>"

        ' The fifth statistic slot is left blank as well.
        fstring = fstring & ""

        fstring = fstring & "</div>"
        fstring = fstring & "<div class='label' style='color:#A1A9A3'>"

        fstring = fstring & "<br />"
        fstring = fstring & ""

        fstring = fstring & "</div>"
        fstring = fstring & "</div>"

        fstring = fstring & "</div>"
        fstring = fstring & "</div>"

        fstring = fstring & "</div>"
        fstring = fstring & "</div>"

        fstring = fstring & "</div>"
        ' The banner is written straight into the page element rather than returned to the caller.
        g_webUI.html("#retiredcoachcardheader", fstring, False)

        ' The returned string holds the thead and tbody only, so the caller supplies the
        ' surrounding table element.
        Return str.ToString
    End Function
End Class
