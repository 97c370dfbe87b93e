' Runs the summer travel page, where the loaded team picks recruiting camps to attend. OnLoadEnd
' works out the team and shows its budget, instructions and home-region panels. It then fills the
' per-camp cost table iCosts that later script callbacks read. The page script calls returnItems
' for page state, loadSuggest for a preset selection, loadCamps to total the ticked boxes against
' the budget, and loadAdvance to store the choices and move on. The fields are shared between
' these calls, so OnLoadEnd must fill iCosts on the same instance before loadCamps can total
' anything. Camp slots use indices 1 to 9: slots 1, 2, 3 and 9 are national camps, and slots 4 to
' 8 are regional camps, one per region.
Imports ElectricUI

Public Class summertravel : Inherits BasePageHandler : Implements ICustomPageBackground

    ''' <summary>
    ''' Team shown on the page, taken from the logged-in coach or the league's loaded team; 0 means
    ''' no team and switches the page to an empty view.
    ''' </summary>
    Private iTeam As Integer
    ''' <summary>
    ''' Selection flags indexed 1 to 9 to match the checkboxes b1 to b9; index 0 and indices above 9
    ''' are not touched here.
    ''' </summary>
    Private bCamps(14) As Boolean
    ''' <summary>
    ''' Dollar cost per camp with the same 1 to 9 indexing as bCamps; OnLoadEnd fills it and
    ''' loadCamps sums it.
    ''' </summary>
    Private iCosts(9) As Integer
    ''' <summary>
    ''' Whether the current selection fits the budget; loadCamps sets it and page load resets it to
    ''' True.
    ''' </summary>
    Private bAdvance As Boolean

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)

        ' The previous active form name is saved before this page claims the active form name.
        sLastForm = sActiveForm
        sActiveForm = "Summer Travel"
        UseCardOrder = True

    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)

        Dim html, schoolcolor As String

        Dim sList As New List(Of Dictionary(Of String, Object))
        Dim i As Integer
        Dim iReg As Integer

        ' Clears any selection left from an earlier visit; each callback re-reads the boxes from
        ' the page anyway.
        For i = 1 To 9
            bCamps(i) = False
        Next i

        bAdvance = True

        ' With no user loaded the page shows no team; otherwise the coach's own team is used, and
        ' a coach with TeamID 0 falls back to the league's loaded team.
        If UserLoaded = 0 Then iTeam = 0 Else iTeam = If(CoachList.Item(UserLoaded).TeamID > 0, CoachList.Item(UserLoaded).TeamID, League.TeamLoaded)

        If iTeam > 0 Then
            ' The primary color is stored as an OLE color value and converted to an HTML hex
            ' string for the label background.
            schoolcolor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(iTeam).PrimeColor))
            html = "<div class='ui huge label' style='background-color:" & schoolcolor & "; color:white;margin-top:3px'>" & UCase(TeamList.Item(iTeam).GetSchoolName) & " " &
                    UCase(TeamList.Item(iTeam).GetMascotName) & "</div>"

            ' Set the Header Region Label and Menu bar region
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & TeamList.Item(iTeam).GetLogoPath & "> Summer Travel Plans")

            ' The budget's left margin shrinks as the number gets wider: under 100,000 gets 30px,
            ' under 1,000,000 gets 15px, and larger amounts also drop the large size. The budget
            ' and all later costs use League.TeamLoaded, not iTeam.
            If TeamList.Item(League.TeamLoaded).CurrentBudget < 100000 Then
                html = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:30px'>"
            ElseIf TeamList.Item(League.TeamLoaded).CurrentBudget < 1000000 Then
                html = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:15px'>"
            Else
                html = "<div class='ui inverted statistic' style='margin-top:40px; margin-left:25px'>"
            End If
            ' The "0,000" format forces at least four digits with a thousands separator, so 85000
            ' shows as 85,000 and 500 as 0,500.
            html = html & "<div class='value' id='labBudget'>" &
                    "$" & Format(TeamList.Item(League.TeamLoaded).CurrentBudget, "0,000") & "</div>"
            html = html & "<div class='label'>AVAILABLE BUDGET</div>"
            g_webUI.html("#budgetarea", html, False)

            ' The instructions allow at most one national camp; loadSuggest follows that rule,
            ' while loadCamps only checks the total against the budget.
            html = "<div class='ui column' style='width:357px; height:200px; border-radius: 10px; margin:-14px'>"
            html = html & "<div class='ui one column grid'>"
            html = html & "<div class='ui column' style='width:95%'>"
            html = html & "<h2 class='ui center aligned icon mini header' style='color:white'>"
            html = html & "<i class='lightbulb outline icon'></i>" &
                    "Instructions" & "</h2>"
            html = html & "<h5 class='ui small header' style='color:white; margin-top:-5px; margin-left:3px; font-size:9pt'>"
            html = html & "<i class='flag usa icon'></i>"
            html = html & "<div class='content'>" & "National Camps" & "<div class='sub header' style='color:#f5f5f5'>" &
                    "You may attend one national camp or choose to not attend any." & "</div>"
            html = html & "</div>"
            html = html & "</h5>"
            html = html & "<h5 class='ui small header' style='color:white; margin-top:-3px; margin-left:3px; font-size:9pt'>"
            html = html & "<i class='compass icon'></i>"
            html = html & "<div class='content'>" & "Regional Camps" & "<div class='sub header' style='color:#f5f5f5'>" &
                    "You may attend as many regional camps as your budget will allow." & "</div>"
            html = html & "</div>"
            html = html & "</h5>"
            html = html & "</div>"
            html = html & "</div>" & "</div>"
            webui.html("#instructionarea", html, False)

            ' Region number 1 to 5, taken from the team's state, sets both this panel's color and
            ' name and the home-region camp discounts further down.
            iReg = GetRegionByGroup(TeamList.Item(League.TeamLoaded).GetState)

            If iReg = 1 Then
                html = "<div class='ui column' style='width:357px; height:200px; border-radius: 10px; margin:-14px; background-color:#4298b5 '>"
            ElseIf iReg = 2 Then
                html = "<div class='ui column' style='width:357px; height:200px; border-radius: 10px; margin:-14px; background-color:#dd5f32 '>"
            ElseIf iReg = 3 Then
                html = "<div class='ui column' style='width:357px; height:200px; border-radius: 10px; margin:-14px; background-color:#e19d29 '>"
            ElseIf iReg = 4 Then
                html = "<div class='ui column' style='width:357px; height:200px; border-radius: 10px; margin:-14px; background-color:#92b06a '>"
            ElseIf iReg = 5 Then
                html = "<div class='ui column' style='width:357px; height:200px; border-radius: 10px; margin:-14px; background-color:#737495 '>"
            End If

            html = html & "<div class='ui one column grid'>"
            html = html & "<div class='ui column'>"
            html = html & "<h5 class='ui header' style='color:#F2F2F4; margin-top:-5px; margin-left:10px'>"
            html = html & "<i class='compass icon'></i>"
            html = html & "<div class='content'>"
            html = html & "YOUR SCHOOL REGION"
            html = html & "</div>"
            html = html & "</h5>"
            html = html & "</div>"
            html = html & "<div class='ui column'>"
            html = html & "<center><div class='ui small statistic' style='margin-top:10px'>"
            If iReg = 1 Then
                html = html & "<div class='value' style='color:white'>" & "ATLANTIC EAST" & "</div>" & "<div class='label' style='color:white'>" & "Region" & "</div>"
            ElseIf iReg = 2 Then
                html = html & "<div class='value' style='color:white'>" & "SOUTHEAST" & "</div>" & "<div class='label' style='color:white'>" & "Region" & "</div>"
            ElseIf iReg = 3 Then
                html = html & "<div class='value' style='color:white'>" & "MIDWEST" & "</div>" & "<div class='label' style='color:white'>" & "Region" & "</div>"
            ElseIf iReg = 4 Then
                html = html & "<div class='value' style='color:white'>" & "GREAT PLAINS" & "</div>" & "<div class='label' style='color:white'>" & "Region" & "</div>"
            ElseIf iReg = 5 Then
                html = html & "<div class='value' style='color:white'>" & "WEST" & "</div>" & "<div class='label' style='color:white'>" & "Region" & "</div>"
            End If
            html = html & "</div></center>"
            html = html & "</div>"
            html = html & "</div>"
            html = html & "</div>"
            g_webUI.html("#regionarea", html, False)
        Else
            ' Without a team, the budget, region and instruction panels are emptied and the header
            ' shows the league logo instead.
            html = ""
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> Purchase Scouting Reports")
            webui.html("#budgetarea", "", False)
            webui.html("#regionarea", "", False)
            webui.html("#instructionarea", "", False)
        End If

        ' In a multiplayer league the same btnAdvance button exports a file instead of advancing;
        ' loadAdvance makes the matching split.
        If League.IsMPLeague Then
            html = "<button class='advancebutton' style='position: fixed; top: 57px; left: 1700px;' id='btnAdvance'>"
            html = html & "Export MP File" & "&nbsp;&nbsp;" & "<i class='arrow alternate circle right icon'></i>"
            html = html & "</button>"
        Else
            html = "<button class='advancebutton' style='position: fixed; top: 57px; left: 1700px;' id='btnAdvance'>"
            html = html & "Advance" & "&nbsp;&nbsp;" & "<i class='arrow alternate circle right icon'></i>"
            html = html & "</button>"
        End If

        webui.html("#advbutton", html, False)

        Dim today As String
        today = GetToday()
        webui.setRightWindowRegion(today)

        'Set camp costs
        If iTeam > 0 Then
            If iReg <> 3 Then
                iCosts(1) = 5000
            Else
                If TeamList.Item(League.TeamLoaded).GetState = "IN" Then
                    iCosts(1) = 2400
                Else
                    iCosts(1) = 4100
                End If
            End If
            If iReg <> 1 Then
                iCosts(2) = 4800
            Else
                If TeamList.Item(League.TeamLoaded).GetState = "NJ" Then
                    iCosts(2) = 2200
                Else
                    iCosts(2) = 3900
                End If
            End If
            If iReg <> 2 Then
                iCosts(3) = 4600
            Else
                If TeamList.Item(League.TeamLoaded).GetState = "GA" Then
                    iCosts(3) = 2000
                Else
                    iCosts(3) = 3700
                End If
            End If
            If iReg <> 2 Then
                iCosts(9) = 2500
            Else
                If TeamList.Item(League.TeamLoaded).GetState = "FL" Then
                    iCosts(9) = 1000
                Else
                    iCosts(9) = 1800
                End If
            End If
            ' Regional slots follow one pattern: slot r+3 is discounted for region r, with NY, TN,
            ' IL, TX and NV paying least. This lines up with the iReg+3 rule in loadSuggest.
            If iReg <> 1 Then
                iCosts(4) = 4600
            Else
                If TeamList.Item(League.TeamLoaded).GetState = "NY" Then
                    iCosts(4) = 2000
                Else
                    iCosts(4) = 3700
                End If
            End If
            If iReg <> 2 Then
                iCosts(5) = 4600
            Else
                If TeamList.Item(League.TeamLoaded).GetState = "TN" Then
                    iCosts(5) = 2000
                Else
                    iCosts(5) = 3700
                End If
            End If
            If iReg <> 3 Then
                iCosts(6) = 4600
            Else
                If TeamList.Item(League.TeamLoaded).GetState = "IL" Then
                    iCosts(6) = 2000
                Else
                    iCosts(6) = 3700
                End If
            End If
            If iReg <> 4 Then
                iCosts(7) = 4600
            Else
                If TeamList.Item(League.TeamLoaded).GetState = "TX" Then
                    iCosts(7) = 2000
                Else
                    iCosts(7) = 3700
                End If
            End If
            If iReg <> 5 Then
                iCosts(8) = 4600
            Else
                If TeamList.Item(League.TeamLoaded).GetState = "NV" Then
                    iCosts(8) = 2000
                Else
                    iCosts(8) = 3700
                End If
            End If
        Else
            ' Without a team, slots 1 to 8 are set to zero, which shows as $0,000 in their cost
            ' labels.
            For i = 1 To 8
                iCosts(i) = 0
            Next i
        End If

        ' Labels map to slots as follows: natcamp1 to natcamp3 show slots 1 to 3, natcamp4 shows
        ' slot 9, and regcamp1 to regcamp5 show slots 4 to 8.
        webui.html("#natcamp1", "<i class='money bill alternate outline icon'></i> " &
                     "$" & Format(iCosts(1), "0,000"), False)
        webui.html("#natcamp2", "<i class='money bill alternate outline icon'></i> " &
                     "$" & Format(iCosts(2), "0,000"), False)
        webui.html("#natcamp3", "<i class='money bill alternate outline icon'></i> " &
                     "$" & Format(iCosts(3), "0,000"), False)
        webui.html("#natcamp4", "<i class='money bill alternate outline icon'></i> " &
                     "$" & Format(iCosts(9), "0,000"), False)
        webui.html("#regcamp1", "<i class='money bill alternate outline icon'></i> " &
                    "$" & Format(iCosts(4), "0,000"), False)
        webui.html("#regcamp2", "<i class='money bill alternate outline icon'></i> " &
                    "$" & Format(iCosts(5), "0,000"), False)
        webui.html("#regcamp3", "<i class='money bill alternate outline icon'></i> " &
                    "$" & Format(iCosts(6), "0,000"), False)
        webui.html("#regcamp4", "<i class='money bill alternate outline icon'></i> " &
                    "$" & Format(iCosts(7), "0,000"), False)
        webui.html("#regcamp5", "<i class='money bill alternate outline icon'></i> " &
                    "$" & Format(iCosts(8), "0,000"), False)

        'Show Team Banner
        If iTeam = 0 Then
            ' With no team, a league banner is shown instead of a team banner.
            ShowLeagueBanner(1000, "Summer Travel Planning")
        Else
            ShowTeamBanner(iTeam, "Summer Travel Planning")
        End If

    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    REM *******************************************************************************************************
    REM  PAGE DATA LOADS
    REM *******************************************************************************************************
    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        ' Reports page state to the script: active says whether a team was found (same rule as
        ' OnLoadEnd), isMP says whether the league is multiplayer, and advance says whether
        ' advancing is offered.
        Dim returnVal As New Dictionary(Of String, Object)

        If UserLoaded = 0 Then iTeam = 0 Else iTeam = If(CoachList.Item(UserLoaded).TeamID > 0, CoachList.Item(UserLoaded).TeamID, League.TeamLoaded)
        If iTeam > 0 Then
            returnVal.Add("active", "Y")
        Else
            returnVal.Add("active", "N")
        End If

        If League.IsMPLeague Then
            returnVal.Add("isMP", "Y")
            ' In a multiplayer league advancing is offered only when no user is loaded; outside
            ' multiplayer it is always offered.
            If UserLoaded = 0 Then
                returnVal.Add("advance", "Y")
            Else
                returnVal.Add("advance", "N")
            End If
        Else
            returnVal.Add("isMP", "N")
            returnVal.Add("advance", "Y")
        End If

        Return returnVal

    End Function


    '********************************************************************************************************
    '* This function will return the total cost of the selected camps. If goes over, will show an error
    '* message and disable advancing to next week.
    '* @param webui The webui instance that is calling this method.
    '* @param jsonObj JS data
    '* @return Dictionary with "advance" set to "Y" or "N" depending on whether the budget is exceeded
    '********************************************************************************************************
    Public Function loadCamps(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        ' Called as boxes change; totals the ticked camps using the prices OnLoadEnd stored in
        ' iCosts.
        Dim returnVal As New Dictionary(Of String, Object)
        Dim iCurrentCost, i As Integer

        'Get the current state of the CHECKBOXES that have been set
        For i = 1 To 9
            ' Boxes arrive as b1 to b9; the Nothing default converts to False when stored in the
            ' Boolean array.
            bCamps(i) = HelperLib.getValueFromJSDataObject(jsonObj, "b" & CStr(i), Nothing)
        Next i

        iCurrentCost = 0        'Set current Cost to zero
        For i = 1 To 9
            If bCamps(i) = True Then
                iCurrentCost = iCurrentCost + iCosts(i)         'Total up the costs for the selected CHECKBOXES
            End If
        Next i

        ' Spending exactly the budget passes; only a total above it blocks advancing. Example:
        ' camps 1, 4 and 5 at 5000, 4600 and 4600 total 14200, so a 12000 budget shows the toast
        ' and returns advance N.
        If iCurrentCost > TeamList.Item(League.TeamLoaded).CurrentBudget Then       'Check to see if Current Budget is < Current Cost of Camps
            bAdvance = False
            g_webUI.executeJavaScript("_e.include.msgboxToast('You have selected more camps than you can afford in your budget')")
        Else
            bAdvance = True
        End If

        If bAdvance = True Then
            returnVal.Add("advance", "Y")
        Else
            returnVal.Add("advance", "N")
        End If

        Return returnVal

    End Function

    Public Function loadSuggest(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        ' Builds a suggested selection from prestige and budget and returns it as camp1 to camp9
        ' flags; with no loaded team the dictionary comes back empty. Prices are not checked here.
        Dim returnVal As New Dictionary(Of String, Object)
        Dim iPrestige, iReg, i, iArray As Integer

        If League.TeamLoaded > 0 Then
            With TeamList.Item(League.TeamLoaded)
                iPrestige = .CurrentPrestige + .HistoricalPrestige
                For i = 1 To 9
                    bCamps(i) = False
                Next i
                iReg = GetRegionByGroup(.GetState)
                ' The first matching tier picks a single national camp, from camp 1 down to camp
                ' 9; below every tier none is picked. Example: historical 45 and current 5 sum to
                ' 50; tier one fails (historical under 55, current under 12), and tier two passes
                ' on historical 40, so camp 2 is chosen.
                If .HistoricalPrestige >= 55 Or (.CurrentPrestige >= 12 And iPrestige >= 50) Then
                    bCamps(1) = True
                ElseIf .HistoricalPrestige >= 40 Or iPrestige >= 40 Then
                    bCamps(2) = True
                ElseIf .HistoricalPrestige >= 30 Or .CurrentPrestige >= 10 Or iPrestige >= 35 Then
                    bCamps(3) = True
                ElseIf .HistoricalPrestige >= 15 Or .CurrentPrestige >= 7 Or iPrestige >= 20 Then
                    bCamps(9) = True
                End If

                'Regional Camps
                If .CurrentBudget >= 90000 Then
                    For i = 4 To 8
                        bCamps(i) = True
                    Next i
                ElseIf .CurrentBudget >= 52000 Then
                    ' Region 1 always gets camps 4 to 6; in regions 2 and 3 the listed states get
                    ' 4 to 6 and all other states get 5 to 7.
                    If iReg = 1 Then
                        For i = 4 To 6
                            bCamps(i) = True
                        Next i
                    ElseIf iReg = 2 Then
                        If .GetState = "TN" Or .GetState = "KY" Or .GetState = "SC" Or .GetState = "GA" Or .GetState = "FL" Then
                            For i = 4 To 6
                                bCamps(i) = True
                            Next i
                        Else
                            For i = 5 To 7
                                bCamps(i) = True
                            Next i
                        End If
                    ElseIf iReg = 3 Then
                        If .GetState = "MI" Or .GetState = "IN" Or .GetState = "OH" Or .GetState = "IL" Then
                            For i = 4 To 6
                                bCamps(i) = True
                            Next i
                        Else
                            For i = 5 To 7
                                bCamps(i) = True
                            Next i
                        End If
                    ElseIf iReg = 4 Then
                        ' Region 4 teams in the listed states get camps 5, 7 and 8; the others get
                        ' 6 to 8.
                        If .GetState = "OK" Or .GetState = "TX" Or .GetState = "NE" Then
                            bCamps(5) = True
                            For i = 7 To 8
                                bCamps(i) = True
                            Next i
                        Else
                            For i = 6 To 8
                                bCamps(i) = True
                            Next i
                        End If
                    ElseIf iReg = 5 Then
                        ' Region 5 draws from RandomRange(1, 100): a value up to 20 adds camp 5,
                        ' up to 60 adds camp 4, and higher adds camp 6. Camps 7 and 8 are always
                        ' added, so repeated calls can suggest different sets.
                        iArray = RandomRange(1, 100)
                        If iArray <= 20 Then
                            bCamps(5) = True
                        ElseIf iArray <= 60 Then
                            bCamps(4) = True
                        Else
                            bCamps(6) = True
                        End If
                        For i = 7 To 8
                            bCamps(i) = True
                        Next i
                    End If
                ElseIf .CurrentBudget >= 10000 Then
                    ' Home region r maps to regional slot r+3, matching the cost table; for
                    ' example, a region 3 team gets slot 6.
                    bCamps(iReg + 3) = True
                End If
                For i = 1 To 9
                    returnVal.Add("camp" & i, bCamps(i))
                Next i
            End With
        End If

        Return returnVal

    End Function

    REM *******************************************************************************************************
    REM ON ADVANCING TO NEXT PAGE
    REM *******************************************************************************************************
    Public Function loadAdvance(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim i As Integer
        Dim ofile As New CSummerTravel

        ' Re-reads the boxes b1 to b9 sent with the advance request rather than using values kept
        ' from loadCamps.
        For i = 1 To 9
            bCamps(i) = HelperLib.getValueFromJSDataObject(jsonObj, "b" & CStr(i), Nothing)
        Next i

        ' Every slot from 1 to 9 is written, so camps unticked since an earlier visit are cleared
        ' on the team too.
        For i = 1 To 9
            If bCamps(i) = True Then
                TeamList.Item(League.TeamLoaded).SetCampVisit(True, i)
            Else
                TeamList.Item(League.TeamLoaded).SetCampVisit(False, i)
            End If
        Next i

        ' Multiplayer leagues write the travel binary; otherwise the active and last form names
        ' both become NO and CSummerTravel runs InitializeTravel after the camp visits are stored
        ' on the team.
        If League.IsMPLeague Then
            CreateTravelBinary()
        Else
            sActiveForm = "NO"

            sLastForm = sActiveForm
            ofile.InitializeTravel()
        End If

        ' The script gets no data back from this call.
        Return Nothing

    End Function

End Class
