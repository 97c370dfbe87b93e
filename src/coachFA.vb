' Runs a page for filling the loaded team's empty assistant-coach slots 2 to 4 from unattached
' computer-run coaches. OnLoadEnd sets per-slot skill caps in iMax from the team's combined
' prestige. returnItems resets the selection state, records in bNeed whether any slot is open and
' fills the position dropdown. loadShowCoaches lists the candidates, loadShowCoachToHire prices
' the picked coach into lAmount, and loadHire checks slot, budget and cap before assigning him, so
' the shared fields must be set by the earlier calls first.
Imports ElectricUI

Public Class coachFA
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' CoachList index of the coach last picked; 0 means none.
    ''' </summary>
    Dim intSelectedCoach As Integer
    ''' <summary>
    ''' True when at least one of slots 2 to 4 has no coach; only returnItems sets it to true.
    ''' </summary>
    Dim bNeed As Boolean
    ''' <summary>
    ''' Yearly salary from the last loadShowCoachToHire call that had a level; loadHire charges
    ''' exactly this amount.
    ''' </summary>
    Dim lAmount As Integer
    ''' <summary>
    ''' Highest allowed skill total per slot; only indexes 2 to 4 are filled, and they stay 0 until
    ''' OnLoadEnd runs.
    ''' </summary>
    Dim iMax(4) As Integer
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        sActiveForm = "Staff"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim l As String
        Dim s As String
        Dim iPrestige As Integer

        l = League.GetLeagueName
        'set header
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & l)
        Else
            webui.setCenterWindowRegion(l)
        End If

        'set status line
        s = GetToday()
        webui.setRightWindowRegion(s)

        ' The tiers below use current plus historical prestige, so 40 + 30 = 70 falls in the 65
        ' tier and gives caps of 300, 250 and 200.
        iPrestige = TeamList.Item(League.TeamLoaded).CurrentPrestige + TeamList.Item(League.TeamLoaded).HistoricalPrestige
        If iPrestige >= 80 Then
            iMax(2) = 335
            iMax(3) = 285
            iMax(4) = 225
        ElseIf iPrestige >= 65 Then
            iMax(2) = 300
            iMax(3) = 250
            iMax(4) = 200
        ElseIf iPrestige >= 50 Then
            iMax(2) = 275
            iMax(3) = 225
            iMax(4) = 200
        ElseIf iPrestige >= 40 Then
            iMax(2) = 250
            iMax(3) = 200
            iMax(4) = 180
        ElseIf iPrestige >= 30 Then
            iMax(2) = 190
            iMax(3) = 155
            iMax(4) = 150
        Else
            iMax(2) = 150
            iMax(3) = 140
            iMax(4) = 125
        End If

    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"  'return the default background
    End Function

    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim ret As New Dictionary(Of String, Object)
        Dim i As Integer

        ' Clears state left from an earlier visit so a stale coach or salary cannot carry into a
        ' new hire.
        intSelectedCoach = 0
        bNeed = False
        lAmount = 0

        ' From game date 305 on, the page reports inactive and bNeed stays False, so
        ' loadShowCoachToHire will answer no interest.
        If League.GameDate >= 305 Then
            ret.Add("active", "N")
            Return ret
        End If

        'see if all posotions are filled
        For i = 2 To 4
            ' A coach ID of 0 marks an empty slot.
            If TeamList.Item(League.TeamLoaded).GetCoachID(i) = 0 Then
                bNeed = True
            End If
        Next

        If bNeed Then
            ' The dropdown lists only the open slots, so the player cannot pick a slot that is
            ' already filled.
            webui.html("#ddselectcoachpos", CStr(getNeeds()), False)
            ret.Add("active", "Y")
        Else
            ret.Add("active", "N")
        End If

        Return ret
    End Function

    Private Function getNeeds()
        Dim s As New System.Text.StringBuilder
        Dim i As Integer

        For i = 2 To 4
            If TeamList.Item(League.TeamLoaded).GetCoachID(i) = 0 Then
                ' data-value is the slot number that comes back later as "level" and indexes iMax.
                If i = 2 Then
                    s.Append("<div Class='item' data-value='2'> 1st Assistant</div>")
                ElseIf i = 3 Then
                    s.Append("<div Class='item' data-value='3'> 2nd Assistant</div>")
                ElseIf i = 4 Then
                    s.Append("<div Class='item' data-value='4'> 3rd Assistant</div>")
                End If
            End If
        Next
        Return s.ToString
    End Function

    Public Function loadShowCoaches(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iLev(4) As Boolean
        Dim s As New System.Text.StringBuilder
        Dim iCID As Integer
        Dim bfound As Boolean
        Dim i As Integer
        Dim total As Integer

        ' Each flag is true when that slot's box is ticked; if none is ticked, only proteges can
        ' pass.
        iLev(2) = HelperLib.getValueFromJSDataObject(jsonObj, "b2", Nothing)
        iLev(3) = HelperLib.getValueFromJSDataObject(jsonObj, "b3", Nothing)
        iLev(4) = HelperLib.getValueFromJSDataObject(jsonObj, "b4", Nothing)

        s.Append("<thead><tr><th>CID</th><th>Name</th><th>Age</th><th>Experience</th><th>Offense</th><th>Defense</th><th>Scouting</th><th>Recruiting</th><th>Player Dev</th><th>Reputation</th></tr></thead>")
        s.Append("<tbody>")

        For iCID = 1 To CoachList.Count
            ' Only coaches with no team who are not player-run are candidates.
            If CoachList.Item(iCID).TeamID = 0 And CoachList.Item(iCID).IsHuman = False Then

                ' The same five-skill sum is what loadShowCoachToHire prices and loadHire checks
                ' against iMax.
                total = CoachList.Item(iCID).GetOffSkill(1) + CoachList.Item(iCID).GetDefSkill(1) + CoachList.Item(iCID).GetDevPlayer(1) + CoachList.Item(iCID).GetRecruiting(1) + CoachList.Item(iCID).GetScouting(1)
                bfound = False
                ' A coach passes if his total fits the cap of any ticked slot, so the widest
                ' ticked cap decides.
                For i = 2 To 4
                    If iLev(i) Then
                        If total <= iMax(i) Then bfound = True
                    End If
                Next

                ' For a protege, the cap result is thrown away: he is shown only if his UniqueCID
                ' is in the first 100 protege entries of the head coach in slot 1, whatever his
                ' skills.
                If CoachList.Item(iCID).IsProtege Then
                    bfound = False
                    For i = 1 To 100
                        If CoachList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(1)).GetProteges(i) = CoachList.Item(iCID).UniqueCID Then
                            bfound = True
                        End If
                    Next
                End If

                If bfound Then
                    With CoachList.Item(iCID)

                        ' The coachID attribute on the link carries the CoachList index that the
                        ' page sends back as cID.
                        s.Append("<tr><td>" & .CoachID & "</td><td><a coachID=" & .CoachID & " class='coach-link'>" & .GetFirstName & " " & .GetLastName & "</a></td><td data-label='Age'>" & .CoachAge & "</td><td data-label='Experience'>" & .CoachExperience & "</td>")
                        s.Append("<td>" & .GetOffSkill(1) & "</td><td>" & .GetDefSkill(1) & "</td><td>" & .GetScouting(1) & "</td>")
                        ' Reputation is shown as current plus historical reputation.
                        s.Append("<td>" & .GetRecruiting(1) & "</td><td>" & .GetDevPlayer(1) & "</td><td>" & .CurrentRep + .HistoricalRep & "</td></tr>")


                    End With
                End If

            End If
        Next
        s.Append("</tbody>")

        Return s.ToString

    End Function

    Public Function loadShowCoachToHire(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim ret As New Dictionary(Of String, Object)
        Dim bInterest As Boolean
        Dim iLev As Integer
        Dim total As Integer
        Dim lBottom As Long, lTop As Long

        intSelectedCoach = HelperLib.getValueFromJSDataObject(jsonObj, "cID", Nothing)
        ' With no slot chosen, iLev is 0 and a salary range is shown instead of one asking price.
        If HelperLib.getValueFromJSDataObject(jsonObj, "level", Nothing) = "" Then
            iLev = 0
        Else
            iLev = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "level", Nothing))
        End If

        If intSelectedCoach > 0 Then
            bInterest = True
            With CoachList.Item(intSelectedCoach)
                total = .GetOffSkill(1) + .GetDefSkill(1) + .GetDevPlayer(1) + .GetRecruiting(1) + .GetScouting(1)
            End With
            If iLev = 2 Then
                If TeamList.Item(League.TeamLoaded).CurrentPrestige + TeamList.Item(League.TeamLoaded).HistoricalPrestige >= 80 Then
                    ' Salary is the skill total times a rate, divided by 1000, truncated, then
                    ' times 1000 plus a base: total 300 at prestige 80 or more gives 150 × 1000 +
                    ' 8000 = 158,000.
                    lAmount = Int(((total * 500L) / 1000)) * 1000 + 8000
                Else
                    lAmount = Int(((total * 350L) / 1000)) * 1000 + 8000
                End If

            ElseIf iLev = 3 Then
                ' Total 201 gives 50.25, truncated to 50, so 56,000.
                lAmount = Int(((total * 250L) / 1000)) * 1000 + 6000
            ElseIf iLev = 4 Then
                lAmount = Int(((total * 100L) / 1000)) * 1000 + 4000
            ElseIf iLev = 0 Then
                If TeamList.Item(League.TeamLoaded).CurrentPrestige + TeamList.Item(League.TeamLoaded).HistoricalPrestige >= 80 Then
                    ' The range runs from the slot-2 price down to the slot-4 price, and lAmount
                    ' is left as it was.
                    lTop = Int(((total * 500L) / 1000)) * 1000 + 8000
                Else
                    lTop = Int(((total * 350L) / 1000)) * 1000 + 8000
                End If
                lBottom = Int(((total * 100L) / 1000)) * 1000 + 4000
            End If

            ' A cID of 0 clears the offer box and sets interest to N.
            If iLev > 0 Then
                webui.html("#contractoffer", "<div classs='vertical-center'><h3>Asking : $" & Format(lAmount, "0,000") & " per year</h3></div>", False)
            Else
                webui.html("#contractoffer", "<div classs='vertical-center'><h3>Range : $" & Format(lBottom, "0,000") & " - $" & Format(lTop, "0,000") & " per year</h3></div>", False)
            End If
        Else
            bInterest = False
            lAmount = 0
            webui.html("#contractoffer", "<label></label>", False)
        End If

        ' Interest is Y only when a slot is open and a coach is picked.
        If Not bNeed Then
            ret.Add("interest", "N")

        ElseIf bInterest Then
            ret.Add("interest", "Y")
        Else
            ret.Add("interest", "N")
        End If

        Return ret
    End Function

    Public Function loadHire(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim iLev As Integer
        Dim bCanHire As Boolean

        intSelectedCoach = HelperLib.getValueFromJSDataObject(jsonObj, "cID", Nothing)
        ' An empty level stops here with a message and no page change.
        If HelperLib.getValueFromJSDataObject(jsonObj, "level", Nothing) = "" Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You did not select the position to hire this coach for!')")
            Exit Function
        End If
        iLev = HelperLib.getValueFromJSDataObject(jsonObj, "level", Nothing)

        ' This checks the lAmount priced by the latest loadShowCoachToHire; a salary equal to the
        ' remaining budget is still allowed.
        If lAmount > TeamList.Item(League.TeamLoaded).CurrentBudget Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You do not have enough left in your budget for his salary!')")
            Exit Function
        End If

        If intSelectedCoach > 0 Then
            Dim total As Integer
            With CoachList.Item(intSelectedCoach)
                total = .GetOffSkill(1) + .GetDefSkill(1) + .GetDevPlayer(1) + .GetRecruiting(1) + .GetScouting(1)
            End With

            ' The cap of the chosen slot decides, so a coach listed for a wider slot can still
            ' refuse a narrower one.
            If total <= iMax(iLev) Then
                bCanHire = True
            Else
                bCanHire = False
            End If

            ' Direct hiring happens only outside multiplayer leagues, when UserLoaded is 0, or
            ' when GameType is 3; otherwise the player only gets a message.
            If League.IsMPLeague = False Or UserLoaded = 0 Or League.GameType = 3 Then
                If bCanHire Then
                    CoachList.Item(intSelectedCoach).TeamID = League.TeamLoaded
                    CoachList.Item(intSelectedCoach).ContractPerYear = lAmount
                    CoachList.Item(intSelectedCoach).ContractYears = 1
                    CoachList.Item(intSelectedCoach).Level = iLev
                    ' The new assistant's mentor becomes the UniqueCID of the head coach in slot
                    ' 1, which is the list loadShowCoaches checks for proteges.
                    CoachList.Item(intSelectedCoach).Mentor = CoachList.Item(TeamList.Item(League.TeamLoaded).GetCoachID(1)).UniqueCID

                    TeamList.Item(League.TeamLoaded).SetCoachID(intSelectedCoach, iLev)
                    ' The salary is taken from the budget immediately, so a later hire sees the
                    ' smaller budget.
                    TeamList.Item(League.TeamLoaded).CurrentBudget = TeamList.Item(League.TeamLoaded).CurrentBudget - lAmount
                Else
                    g_webUI.executeJavaScript("_e.include.msgboxToast('Sorry but he is not interested in this position!')")
                    Exit Function
                End If
            Else
                If bCanHire Then
                    g_webUI.executeJavaScript("_e.include.msgboxToast('To hire this coach please email your commissioner')")
                Else
                    g_webUI.executeJavaScript("_e.include.msgboxToast('Sorry but he is not interested in this position!')")
                End If
                ' The player stays on this page without a hire in every multiplayer case.
                Exit Function
            End If

        End If
        ' Reached after a direct hire or when no coach was picked; it returns to the staff page.
        webui.GoToPage("html/staff.html", True)

    End Function

    ''' <summary>
    ''' Leaves without hiring; no shared state is changed.
    ''' </summary>
    Function loadCancelHire(ByVal webui As WebUI, ByVal jsonObj As Object)
        webui.GoToPage("html/staff.html", True)
        Return Nothing
    End Function

End Class
