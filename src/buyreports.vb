' Drives a page where the loaded team buys scouting reports. OnLoadEnd picks the team to show and
' draws the header, budget, region label and the advance button. returnItems, loadSuggest,
' loadPurchases and loadAdvance each take a data object. The three that read selections use keys
' b1 through b14. All of them share bReport, one flag per report slot 1 to 14. OnLoadEnd must run
' before returnItems, because it sets iTeam. Slot prices, from loadPurchases: 1-5 cost 30,000
' each, 6 costs 100,000, 7 costs 80,000, 8-12 cost 5,000 each, 13 costs 15,000 and 14 costs
' 10,000.
Option Explicit On

Imports Steamworks
Imports ElectricUI
Imports QlmLicenseLib
Imports System.Drawing.ColorTranslator
Imports System.Media
Imports System.IO
Imports System.Windows.Forms

Public Class buyreports
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Private intPlayerChosen As Integer
    ''' <summary>
    ''' Team whose name and logo head the page; 0 means no team, which switches OnLoadEnd to the
    ''' league-logo header and makes returnItems report active as N.
    ''' </summary>
    Private iTeam As Integer
    ''' <summary>
    ''' Declared with upper bound 14 so slots can be indexed 1 to 14 directly; element 0 is never
    ''' read or written.
    ''' </summary>
    Private bReport(14) As Boolean
    ''' <summary>
    ''' Result of the last affordability check in loadPurchases; OnLoadEnd resets it to True.
    ''' </summary>
    Private bAdvance As Boolean

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        sActiveForm = "Buy Reports"

        UseCardOrder = True

    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim sHTML As String
        Dim sLogo As String
        Dim e As Integer
        Dim sRegion As String
        Dim sInvTeamLogo As String

        ' Clears any selection left from an earlier visit before the page is drawn.
        For e = 1 To 14
            bReport(e) = False
        Next

        'initialize user team if this is a MP classroom
        bAdvance = True

        ' With no user loaded the team is 0, so the else branch further down blanks the budget and
        ' region labels.
        If UserLoaded = 0 Then
            iTeam = 0
        Else
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                iTeam = CoachList.Item(UserLoaded).TeamID
            Else
                'change iTeam to be the campus team if user hasn't
                'saved a team for this campus
                iTeam = League.TeamLoaded
            End If
        End If

        If iTeam > 0 Then
            ' PrimeColor is held as an OLE colour and converted to an HTML colour string for the
            ' label background.
            sLogo = ColorTranslator.ToHtml(FromOle(TeamList.Item(iTeam).PrimeColor))

            sHTML = "<div class='ui huge label' style='background-color:" & sLogo & "; color:white;margin-top:3px'>" & UCase(TeamList.Item(iTeam).GetSchoolName) & " " & UCase(TeamList.Item(iTeam).GetMascotName) & "</div>"
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & TeamList.Item(iTeam).GetLogoPath & "> Purchase Scouting Reports")
            ' The budget always comes from League.TeamLoaded, even when iTeam came from the
            ' coach's saved team; for example, 250000 is shown as "$250,000".
            webui.html("#labBudget", "$" & Format(TeamList.Item(League.TeamLoaded).CurrentBudget, "0,000"), False)

            'Determine region or if we are at the CCR level
            sRegion = GetRegionByGroup(TeamList.Item(League.TeamLoaded).GetState)

            ' sRegion is a String compared with numbers, so VB converts it for each test; a value
            ' outside 1 to 5 writes nothing, and #labRegion keeps whatever it held.
            If sRegion = 1 Then
                webui.html("#labRegion", "<div class='ui big fluid label' style='color:white; background-color:#4298b5'>Atlantic East Region</div>", False)
            ElseIf sRegion = 2 Then
                webui.html("#labRegion", "<div class='ui big fluid label' style='color:white; background-color:#dd5f32'>Southeast Region</div>", False)
            ElseIf sRegion = 3 Then
                webui.html("#labRegion", "<div class='ui big fluid label' style='color:white; background-color:#e19d29'>Midwest Region</div>", False)
            ElseIf sRegion = 4 Then
                webui.html("#labRegion", "<div class='ui big fluid label' style='color:white; background-color:#92b06a'>Great Plains Region</div>", False)
            ElseIf sRegion = 5 Then
                webui.html("#labRegion", "<div class='ui big fluid label' style='color:white; background-color:#737495'>West Region</div>", False)
            End If
        Else
            sHTML = ""
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> Purchase Scouting Reports")
            webui.html("#labBudget", "", False)
            webui.html("#labRegion", "", False)
        End If

        webui.html("#invteamlogo", sHTML, False)

        ' Both variants use the id btnAdvance, so the same element id is used in both league
        ' types.
        If League.IsMPLeague Then
            sInvTeamLogo = "<button type='button' class='ui labeled icon fluid large green button' id='btnAdvance'>"
            sInvTeamLogo = sInvTeamLogo & "<i class='file export icon'></i>"
            sInvTeamLogo = sInvTeamLogo & "MP Export"
            sInvTeamLogo = sInvTeamLogo & "</button>"
        Else
            sInvTeamLogo = "<button type='button' class='ui labeled icon fluid large green button' id='btnAdvance'>"
            sInvTeamLogo = sInvTeamLogo & "<i class='angle double right icon'></i>"
            sInvTeamLogo = sInvTeamLogo & "Advance"
            sInvTeamLogo = sInvTeamLogo & "</button>"
        End If

        webui.html("#advancebutton", sInvTeamLogo, False)

        '****************************************
        'REGION: CALENDAR DATE BOX
        '****************************************

        Dim dToday As String

        dToday = GetToday()
        webui.setRightWindowRegion(dToday)

    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Reports page state as Y/N flags; advance is N only in an MP league with a user loaded.
    ''' </summary>
    Public Function returnItems(webui As WebUI, jsonObj As Object)
        Dim payload As New Dictionary(Of String, Object)

        If iTeam > 0 Then
            payload.Add("active", "Y")
        Else
            payload.Add("active", "N")
        End If

        If League.IsMPLeague Then
            payload.Add("isMP", "Y")
            If UserLoaded = 0 Then
                payload.Add("advance", "Y")
            Else
                payload.Add("advance", "N")
            End If
        Else
            payload.Add("isMP", "N")
            payload.Add("advance", "Y")
        End If

        Return payload

    End Function

    ''' <summary>
    ''' Reads the selected slots, prices them and checks the total against the loaded team's budget,
    ''' returning advance Y or N.
    ''' </summary>
    Public Function loadPurchases(webui As WebUI, jsonObj As Object)
        Dim payload As New Dictionary(Of String, Object)
        Dim e As Integer
        Dim iTotalBudgetCost As Integer
        Dim iCost As Integer

        For e = 1 To 14
            bReport(e) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "b" & e, Nothing)
        Next

        'get the sum total
        iTotalBudgetCost = 0
        For e = 1 To 14
            If bReport(e) Then

                ' The branch order makes e <= 12 apply only to slots 8-12, since 1 through 7 are
                ' caught first; for example, slots 1, 7 and 14 cost 30,000 + 80,000 + 10,000 =
                ' 120,000.
                If e <= 5 Then
                    iCost = 30000
                ElseIf e = 6 Then
                    iCost = 100000
                ElseIf e = 7 Then
                    iCost = 80000
                ElseIf e <= 12 Then
                    iCost = 5000
                ElseIf e = 13 Then
                    iCost = 15000
                ElseIf e = 14 Then
                    iCost = 10000
                End If

                iTotalBudgetCost = iTotalBudgetCost + iCost

            End If
        Next

        ' A total exactly equal to the budget is still allowed; with a 100,000 budget the 120,000
        ' example above sets advance to N and shows the toast.
        If iTotalBudgetCost > TeamList.Item(League.TeamLoaded).CurrentBudget Then
            bAdvance = False
            g_webUI.executeJavaScript("_e.include.msgboxToast('You have selected more reports than you can afford in your budget')")
        Else
            bAdvance = True
        End If

        If bAdvance Then
            payload.Add("advance", "Y")
        Else
            payload.Add("advance", "N")
        End If

        Return payload

    End Function

    ''' <summary>
    ''' Proposes a selection from the loaded team's budget and combined current plus historical
    ''' prestige; with no team loaded the payload is empty.
    ''' </summary>
    Public Function loadSuggest(webui As WebUI, jsonObj As Object)
        Dim payload As New Dictionary(Of String, Object)
        Dim iPres As Integer
        Dim e As Integer
        Dim iRegion As Integer

        If League.TeamLoaded > 0 Then
            With TeamList.Item(League.TeamLoaded)

                'Check budget level to determine report level
                'Get team prestige
                iPres = .CurrentPrestige + .HistoricalPrestige

                'if you can't afford anything but your regional report you have nothing to select
                'if you don't have enough to buy your regional report, no select
                For e = 1 To 14
                    bReport(e) = False
                Next

                'get region of team
                iRegion = GetRegionByGroup(.GetState)

                ' Only budgets strictly between 10,000 and 100,000 get the home regional slot,
                ' iRegion + 7; at 10,000 or less nothing is suggested. For example, a budget of
                ' 75,000 in region 3 suggests slots 10 and 14, costing 15,000.
                If .CurrentBudget < 100000 And .CurrentBudget > 10000 Then
                    'can afford regional report
                    bReport(iRegion + 7) = True
                    'check for 70% spending - will select CCR Report
                    If .CurrentBudget > 70000 Then
                        bReport(14) = True
                    End If
                ' At 100,000 or more, the prestige-based slot iRegion (1-5) replaces the regional
                ' slot. For example, prestige 85 with a 160,000 budget suggests slots 7, iRegion
                ' and the other four regional slots, which cost 80,000 + 30,000 + 20,000 = 130,000.
                ElseIf .CurrentBudget >= 100000 Then
                    'have enough to get national play ratings
                    If iPres >= 50 Then
                        ' Prestige of 50 or more marks all five regional slots 8 to 12; the
                        ' branches below then clear the home region's slot in favour of slot
                        ' iRegion.
                        For e = 1 To 5
                            bReport(e + 7) = True
                        Next
                    End If
                    'only select play ratings if Prestige >= 80 and enough to afford Play ratings and regional report
                    If iPres >= 80 And .CurrentBudget >= 160000 Then
                        bReport(7) = True
                        bReport(iRegion) = True
                        bReport(iRegion + 7) = False
                    ElseIf iPres >= 70 Then
                        bReport(14) = True
                        bReport(iRegion) = True
                        bReport(iRegion + 7) = False
                    Else
                        bReport(iRegion) = True
                        bReport(iRegion + 7) = False
                    End If
                End If

                'nonprestige reports are not included in suggested list
                'report 8 is a subset report so making sure it is deselected
                'is not required

                'report the values to this point
                For e = 1 To 14
                    ' Returned as keys report1 through report14 with Boolean values.
                    payload.Add("report" & e, bReport(e))
                Next

            End With

        End If

        Return payload

    End Function

    ''' <summary>
    ''' Saves the submitted selection onto the loaded team and returns Nothing.
    ''' </summary>
    Public Function loadAdvance(webui As WebUI, jsonObj As Object)
        Dim ir As New CRecruitReports
        Dim e As Integer

        For e = 1 To 14
            bReport(e) = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "b" & e, Nothing)
        Next

        'Mark team as reports bought
        For e = 1 To 14
            ' Every slot is written, so slots now unticked are set back to False rather than kept
            ' from an earlier save.
            If bReport(e) Then
                TeamList.Item(League.TeamLoaded).SetRecReport(True, e)
            Else
                TeamList.Item(League.TeamLoaded).SetRecReport(False, e)
            End If
        Next

        ' Outside MP leagues the report data is initialised right away through CRecruitReports; MP
        ' leagues skip this step.
        If Not League.IsMPLeague Then
            'initialize reports for user team
            ir.InitializeReports()
        End If

        Return Nothing

    End Function

End Class
