' Drives the budgeting page. When the page finishes loading, OnLoadEnd resolves the team from the
' loaded user and renders the facilities grade, total budget, expected spend, coach salary total
' and three editable spend boxes. It also caches the coach cost and spendable amount in fields.
' The training, amenities and wellness handlers reuse those fields to cap each edit and redraw the
' allocated total and remaining balance, so OnLoadEnd must run before them. loadSuggest refills
' all three amounts from random percentages banded on the facilities rating, and loadAdvance
' either exports a multiplayer budget file or charges the amounts to the team's current budget and
' starts the recruit reports.
Imports ElectricUI
Public Class budgeting
    Inherits BasePageHandler
    Implements ICustomPageBackground

    Private intPlayerChosen As Integer
    Private iTeam As Integer
    Private bAdvance As Boolean
    ''' <summary>
    ''' Budget left after coach salaries, set in OnLoadEnd as OrigBudget minus lCoachCost; the three
    ''' update handlers treat it as the ceiling for the combined training, amenities and wellness
    ''' amounts.
    ''' </summary>
    Private iTotalAvailable As Integer
    ''' <summary>
    ''' Sum of ContractPerYear for coach slots 2 to 4, set in OnLoadEnd and reused by every handler
    ''' when it redraws the available balance, so it holds the value from the last page load.
    ''' </summary>
    Private lCoachCost As Integer

    ''' <summary>
    ''' The previous page name is saved before the active name is switched to Budgeting; swapping
    ''' these two assignments would leave sLastForm equal to Budgeting.
    ''' </summary>
    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "Budgeting"
        UseCardOrder = True
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)
    End Sub

    ''' <summary>
    ''' Builds the whole page from stored team data and sets lCoachCost and iTotalAvailable, which
    ''' the later handlers depend on; with no team it blanks the money areas and draws the league
    ''' header instead.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sHTML As String
        Dim sHex As String
        Dim sToday As String
        Dim lSpend As Integer

        bAdvance = True
        ' With UserLoaded at zero the team stays 0 and the league view is drawn; otherwise the
        ' coach's own TeamID wins and League.TeamLoaded is used only when that coach has no
        ' positive TeamID.
        If UserLoaded = 0 Then
            iTeam = 0
        Else
            'Get team of loaded user (if applicable)
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                iTeam = CoachList.Item(UserLoaded).TeamID
            Else
                iTeam = League.TeamLoaded
            End If
        End If

        'Set the header image and contents
        If iTeam > 0 Then
            With TeamList.Item(iTeam)
                'Build the facilities
                sHex = ColorTranslator.ToHtml(ColorTranslator.FromOle(.PrimeColor))
                sHTML = "<div class='ui column' style='width:350px; height:250px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sHex, 15 / 100) & "'>"
                sHTML = sHTML & "<div class='ui one column grid'>"
                sHTML = sHTML & "<div class='ui column'>"
                sHTML = sHTML & "<h5 class='ui header' style='color:#" & "F2F2F4; margin-top:-5px; margin-left:10px'>"
                sHTML = sHTML & "<i class='building icon'></i>"
                sHTML = sHTML & "<div class='content'>"
                sHTML = sHTML & "SCHOOL FACILITIES"
                sHTML = sHTML & "</div>"
                sHTML = sHTML & "</h5>"
                sHTML = sHTML & "</div>"
                sHTML = sHTML & "<div class='ui column'>"
                sHTML = sHTML & "<div class='ui massive statistic' style='margin-left:110px; margin-top:10px'>"
                sHTML = sHTML & "<div class='value' style='color:white'>" & ConvertToLetter(.Facilities) & "</div><div class='label' style='color:white'>Facilities Grade</div>"
                sHTML = sHTML & "</div>"
                sHTML = sHTML & "</div>"
                sHTML = sHTML & "</div>"
                sHTML = sHTML & "</div>"
                g_webUI.html("#facilities", sHTML & vbNullString)

                'Location and labels
                webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/" & .GetLogoPath() & "> Allocate Budget")

                'Total budget
                If .OrigBudget < 1000000 Then
                    sHTML = "<div class='ui large inverted statistic' style='margin-top:75px; margin-left:20px'>"
                Else
                    sHTML = "<div class='ui inverted statistic' style='margin-top:87px; margin-left:25px'>"
                End If
                ' The 0,000 pattern inserts thousands separators and pads to at least four digits,
                ' so 850000 is shown as $850,000.
                sHTML = sHTML & "<div class='value' id='labBudget'>$" & Format(.OrigBudget, "0,000") & "</div>"
                sHTML = sHTML & "<div class='label'>TOTAL BUDGET</div>"
                g_webUI.html("#budgetarea", sHTML & vbNullString)

                'Assume full facilities spend
                If GetFacilitySpend(.Facilities) < 100000 Then
                    sHTML = "<div class='ui large inverted statistic' style='margin-top:75px; margin-left:30px'>"
                ElseIf GetFacilitySpend(.Facilities) < 1000000 Then
                    sHTML = "<div class='ui large inverted statistic' style='margin-top:75px; margin-left:20px'>"
                Else
                    sHTML = "<div class='ui inverted statistic' style='margin-top:88px; margin-left:25px'>"
                End If
                sHTML = sHTML & "<div class='value' id='labSpend'>$" & Format(GetFacilitySpend(.Facilities), "0,000") & "</div>"
                sHTML = sHTML & "<div class='label'>EXPECTED TO SPEND</div>"
                g_webUI.html("#expspendarea", sHTML & vbNullString)

                ' Only slots 2 to 4 are summed, and a slot whose coach ID is 0 or less adds
                ' nothing.
                lCoachCost = 0
                For i = 2 To 4
                    If TeamList.Item(iTeam).GetCoachID(i) > 0 Then
                        lCoachCost = lCoachCost + CoachList.Item(.GetCoachID(i)).ContractPerYear
                    End If
                Next i
                ' Example: a 900,000 budget with 250,000 in those salaries sets iTotalAvailable to
                ' 650,000, the cap the update handlers enforce on the three amounts together.
                iTotalAvailable = .OrigBudget - lCoachCost

                ' The inputs are seeded with the amounts already stored on the team, so the last
                ' allocation reappears; the update handlers and loadSuggest rewrite these same
                ' container ids.
                webui.html("#inputtraining", "<div class='ui left icon input' style='background-color:#1B1C1D; color:#F3F4F4'><input type='text' style='background-color:#333333; color:white' value='" & .FacTrainSpend & "' id='txtfactrain'><i class='dollar sign icon'></i></div>")
                webui.html("#inputamenities", "<div class='ui left icon input' style='background-color:#1B1C1D; color:#F3F4F4'><input type='text' style='background-color:#333333; color:white' value='" & .FacAmenitySpend & "' id='txtfacamenities'><i class='dollar sign icon'></i></div>")
                webui.html("#inputwellness", "<div class='ui left icon input' style='background-color:#1B1C1D; color:#F3F4F4'><input type='text' style='background-color:#333333; color:white' value='" & .FacWellnessSpend & "' id='txtfacwellness'><i class='dollar sign icon'></i></div>")
                webui.html("#labStaff", "$" & Format(lCoachCost, "0,000"))
                ' Available is total budget minus the three stored amounts minus coach cost, e.g.
                ' 900,000 - 300,000 allocated - 250,000 staff shows $350,000.
                webui.html("#labAvailable", "$" & Format((.OrigBudget - .FacTrainSpend - .FacAmenitySpend - .FacWellnessSpend - lCoachCost), "0,000"))
                lSpend = .FacTrainSpend + .FacAmenitySpend + .FacWellnessSpend
                ' Totals of 1,000 or less get their own wider left margin here; the update
                ' handlers lack this band and use the 30px margin for all totals under 100,000.
                If lSpend <= 1000 Then
                    sHTML = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:50px'>"
                ElseIf lSpend < 100000 Then
                    sHTML = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:30px'>"
                ElseIf lSpend < 1000000 Then
                    sHTML = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:20px'>"
                Else
                    sHTML = "<div class='ui inverted statistic' style='margin-top:48px; margin-left:25px'>"
                End If
                'Be careful showing spend as green if balance is enough (editing dollar spend will change total spend and color)
                If lSpend >= GetFacilitySpend(.Facilities) Then
                    sHTML = sHTML & "<div class='value' id='labSpend' style='color:green'>$" & Format(lSpend, "0,000") & "</div>"
                Else
                    sHTML = sHTML & "<div class='value' id='labSpend' style='color:red'>$" & Format(lSpend, "0,000") & "</div>"
                End If
                sHTML = sHTML & "<div class='label'>ALLOCATED TO SPEND</div>"
                g_webUI.html("#actspendarea", sHTML & vbNullString)
            End With
        Else
            'Location and labels
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath() & "> Purchase Scouting Reports")
            ' With no team, the money areas are emptied and the staff, available and allocated
            ' spots show a dash.
            webui.html("#budgetarea", "")
            webui.html("#expspendarea", "")
            webui.html("#facilities", "")
            webui.html("#labStaff", "-")
            webui.html("#labAvailable", "-")
            webui.html("#actspendarea", "-")
        End If

        'Show an advance button
        If League.IsMPLeague Then
            sHTML = "<button class='advancebutton' style='position: fixed; top: 57px; left: 1700px;' id='btnAdvance'>"
            sHTML = sHTML & "Export MP File" & "&nbsp;&nbsp;<i class='arrow alternate circle right icon'></i>"
            sHTML = sHTML & "</button>"
        Else
            sHTML = "<button class='advancebutton' style='position: fixed; top: 57px; left: 1700px;' id='btnAdvance'>"
            sHTML = sHTML & "Advance" & "&nbsp;&nbsp;<i class='arrow alternate circle right icon'></i>"
            sHTML = sHTML & "</button>"
        End If
        webui.html("#advbutton", sHTML & vbNullString)

        'Set today's date
        sToday = GetToday()
        webui.setRightWindowRegion(sToday)

        ' Team 0 gets the league banner; any other team gets its own banner.
        If iTeam = 0 Then
            ShowLeagueBanner(1000, "Budgeting")
        Else
            ShowTeamBanner(iTeam, "Budgeting")
        End If
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub

    ''' <summary>
    ''' Supplies a fixed background image for the page through ICustomPageBackground.
    ''' </summary>
    Public Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Returns flags for the page script: active is Y when a team resolves by the same rule as
    ''' OnLoadEnd, isMP mirrors the league mode, and advance is N only in a multiplayer league with
    ''' no user loaded. It also rewrites iTeam as a side effect.
    ''' </summary>
    Public Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim items As Dictionary(Of String, Object)
        items = New Dictionary(Of String, Object)()

        If UserLoaded = 0 Then
            iTeam = 0
        Else
            'Get team of loaded user (if applicable)
            If CoachList.Item(UserLoaded).TeamID > 0 Then
                iTeam = CoachList.Item(UserLoaded).TeamID
            Else
                iTeam = League.TeamLoaded
            End If
        End If
        If iTeam > 0 Then
            items.Add("active", "Y")
        Else
            items.Add("active", "N")
        End If

        If League.IsMPLeague Then
            items.Add("isMP", "Y")
            If UserLoaded = 0 Then
                items.Add("advance", "N")
            Else
                items.Add("advance", "Y")
            End If
        Else
            items.Add("isMP", "N")
            items.Add("advance", "Y")
        End If

        Return items
    End Function

    ''' <summary>
    ''' Handles an edit of the training amount passed as i1. The amount is stored on the team,
    ''' lowered if needed so that training, amenities and wellness total at most iTotalAvailable,
    ''' and then the allocated total and available balance are redrawn. Example: with 650,000
    ''' available, amenities at 200,000 and wellness at 150,000, entering 400,000 is cut to 300,000.
    ''' </summary>
    Public Function loadUpdateTrain(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim iDollarSpend As Integer
        Dim sHTML As String
        Dim iTotalSpend As Integer

        ' A value in i1 that cannot convert to Integer raises an exception here, before anything
        ' on the team changes.
        iDollarSpend = CType(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1"), Integer)

        With TeamList.Item(League.TeamLoaded)
            If (.FacAmenitySpend + .FacWellnessSpend + iDollarSpend) > iTotalAvailable Then
                'Adjust to max spend left
                iDollarSpend = iTotalAvailable - .FacAmenitySpend - .FacWellnessSpend
                .FacTrainSpend = iDollarSpend
                ' Only the capped branch rewrites the input box, so the user sees the reduced
                ' amount; an accepted value is left as typed.
                webui.html("#inputtraining", "<div class='ui left icon input' style='background-color:#1B1C1D; color:#F3F4F4'><input type='text' style='background-color:#333333; color:white' value='" & .FacTrainSpend & "' id='txtfactrain'><i class='dollar sign icon'></i></div>")
            Else
                .FacTrainSpend = iDollarSpend
            End If
            iTotalSpend = .FacTrainSpend + .FacAmenitySpend + .FacWellnessSpend
            ' Same size bands and green or red rule as OnLoadEnd, recomputed from the stored
            ' amounts after this edit.
            If iTotalSpend < 100000 Then
                sHTML = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:30px'>"
            ElseIf iTotalSpend < 1000000 Then
                sHTML = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:20px'>"
            Else
                sHTML = "<div class='ui inverted statistic' style='margin-top:48px; margin-left:25px'>"
            End If
            'Be careful showing spend as green if balance is enough (editing dollar spend will change total spend and color)
            If iTotalSpend >= GetFacilitySpend(.Facilities) Then
                sHTML = sHTML & "<div class='value' id='labSpend' style='color:green'>$" & Format(iTotalSpend, "0,000") & "</div>"
            Else
                sHTML = sHTML & "<div class='value' id='labSpend' style='color:red'>$" & Format(iTotalSpend, "0,000") & "</div>"
            End If
            sHTML = sHTML & "<div class='label'>ALLOCATED TO SPEND</div>"
            g_webUI.html("#actspendarea", sHTML & vbNullString)
            ' Uses the lCoachCost cached by OnLoadEnd rather than summing salaries again, so the
            ' result matches the value shown in #labStaff.
            webui.html("#labAvailable", "$" & Format((.OrigBudget - .FacTrainSpend - .FacAmenitySpend - .FacWellnessSpend - lCoachCost), "0,000"))
        End With

        Return Nothing
    End Function

    ''' <summary>
    ''' Same flow as loadUpdateTrain for amenities: cap against iTotalAvailable using the training
    ''' and wellness amounts, store, rewrite the input only when capped, then redraw the totals.
    ''' </summary>
    Public Function loadUpdateAmenities(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim iDollarSpend As Integer
        Dim sHTML As String
        Dim iTotalSpend As Integer

        iDollarSpend = CType(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1"), Integer)

        With TeamList.Item(League.TeamLoaded)
            If (.FacTrainSpend + .FacWellnessSpend + iDollarSpend) > iTotalAvailable Then
                'Adjust to max spend left
                iDollarSpend = iTotalAvailable - .FacTrainSpend - .FacWellnessSpend
                .FacAmenitySpend = iDollarSpend
                webui.html("#inputamenities", "<div class='ui left icon input' style='background-color:#1B1C1D; color:#F3F4F4'><input type='text' style='background-color:#333333; color:white' value='" & .FacAmenitySpend & "' id='txtfacamenities'><i class='dollar sign icon'></i></div>")
            Else
                .FacAmenitySpend = iDollarSpend
            End If
            iTotalSpend = .FacTrainSpend + .FacAmenitySpend + .FacWellnessSpend
            If iTotalSpend < 100000 Then
                sHTML = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:30px'>"
            ElseIf iTotalSpend < 1000000 Then
                sHTML = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:20px'>"
            Else
                sHTML = "<div class='ui inverted statistic' style='margin-top:48px; margin-left:25px'>"
            End If
            'Be careful showing spend as green if balance is enough (editing dollar spend will change total spend and color)
            If iTotalSpend >= GetFacilitySpend(.Facilities) Then
                sHTML = sHTML & "<div class='value' id='labSpend' style='color:green'>$" & Format(iTotalSpend, "0,000") & "</div>"
            Else
                sHTML = sHTML & "<div class='value' id='labSpend' style='color:red'>$" & Format(iTotalSpend, "0,000") & "</div>"
            End If
            sHTML = sHTML & "<div class='label'>ALLOCATED TO SPEND</div>"
            g_webUI.html("#actspendarea", sHTML & vbNullString)
            webui.html("#labAvailable", "$" & Format((.OrigBudget - .FacTrainSpend - .FacAmenitySpend - .FacWellnessSpend - lCoachCost), "0,000"))
        End With

        Return Nothing
    End Function

    ''' <summary>
    ''' Same flow as loadUpdateTrain for wellness, with training and amenities as the fixed amounts
    ''' in the cap.
    ''' </summary>
    Public Function loadUpdateWellness(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim iDollarSpend As Integer
        Dim sHTML As String
        Dim iTotalSpend As Integer

        iDollarSpend = CType(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1"), Integer)

        With TeamList.Item(League.TeamLoaded)
            If (.FacAmenitySpend + .FacTrainSpend + iDollarSpend) > iTotalAvailable Then
                'Adjust to max spend left
                iDollarSpend = iTotalAvailable - .FacAmenitySpend - .FacTrainSpend
                .FacWellnessSpend = iDollarSpend
                webui.html("#inputwellness", "<div class='ui left icon input' style='background-color:#1B1C1D; color:#F3F4F4'><input type='text' style='background-color:#333333; color:white' value='" & .FacWellnessSpend & "' id='txtfacwellness'><i class='dollar sign icon'></i></div>")
            Else
                .FacWellnessSpend = iDollarSpend
            End If
            iTotalSpend = .FacTrainSpend + .FacAmenitySpend + .FacWellnessSpend
            If iTotalSpend < 100000 Then
                sHTML = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:30px'>"
            ElseIf iTotalSpend < 1000000 Then
                sHTML = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:20px'>"
            Else
                sHTML = "<div class='ui inverted statistic' style='margin-top:48px; margin-left:25px'>"
            End If
            'Be careful showing spend as green if balance is enough (editing dollar spend will change total spend and color)
            If iTotalSpend >= GetFacilitySpend(.Facilities) Then
                sHTML = sHTML & "<div class='value' id='labSpend' style='color:green'>$" & Format(iTotalSpend, "0,000") & "</div>"
            Else
                sHTML = sHTML & "<div class='value' id='labSpend' style='color:red'>$" & Format(iTotalSpend, "0,000") & "</div>"
            End If
            sHTML = sHTML & "<div class='label'>ALLOCATED TO SPEND</div>"
            g_webUI.html("#actspendarea", sHTML & vbNullString)
            webui.html("#labAvailable", "$" & Format((.OrigBudget - .FacTrainSpend - .FacAmenitySpend - .FacWellnessSpend - lCoachCost), "0,000"))
        End With

        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces all three amounts with a suggestion. A total iPay is picked from the money left
    ''' after coaches and split by random percentages banded on the facilities rating. Two parts are
    ''' rounded down to tens, and wellness takes the remainder so the parts add up to iPay. With no
    ''' loaded team nothing changes.
    ''' </summary>
    Public Function loadSuggest(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim iPay As Integer
        Dim lSpend As Integer
        Dim sHTML As String
        Dim iPercPayA As Integer
        Dim iPercPayD As Integer
        Dim iPercDev As Integer
        Dim iFacilitySpend As Integer

        If League.TeamLoaded > 0 Then
            With TeamList.Item(League.TeamLoaded)
                'Get total spend to use (100,000 default)
                If .OrigBudget - lCoachCost - GetFacilitySpend(.Facilities) >= 100000 Then
                    'Try default
                    iPay = .OrigBudget - lCoachCost - 100000
                ElseIf .OrigBudget - lCoachCost - GetFacilitySpend(.Facilities) >= 35000 Then
                    'Expected spend is enough
                    iPay = GetFacilitySpend(.Facilities)
                Else
                    'Spend everything above 35,000
                    iPay = .OrigBudget - lCoachCost - 35000
                End If

                ' When the budget cannot leave 35,000 after coaches, iPay is zero or less and the
                ' amounts and display are left untouched.
                If iPay > 0 Then
                    'Now allocate randomly depending on the school facility rating
                    If .Facilities >= 10 Then
                        'Generally spend more on facilities
                        iPercPayA = RandomRange(50, 70)
                        iPercPayD = RandomRange(40, 60)
                        ' Training here is a share of what amenities leave: with amenities at 60
                        ' and a split of 50, training is Int(40 * 50 / 100) = 20 percent, and
                        ' wellness gets the other 20.
                        iPercDev = Int((100 - iPercPayA) * iPercPayD / 100)
                    ' In the lower bands both percentages are drawn directly and wellness is what
                    ' remains; for ratings 4 to 7, draws of 35 and 30 leave wellness 35 percent.
                    ElseIf .Facilities >= 8 Then
                        iPercDev = RandomRange(20, 30)
                        iPercPayA = RandomRange(40, 60)
                    ElseIf .Facilities >= 4 Then
                        iPercDev = RandomRange(30, 40)
                        iPercPayA = RandomRange(25, 35)
                    Else
                        iPercDev = RandomRange(45, 55)
                        iPercPayA = RandomRange(10, 20)
                    End If

                    ' Example: iPay 550,000 at 20 percent gives 110,000; Int(x / 10) * 10 drops
                    ' the units digit, so 110,005 would become 110,000.
                    lSpend = Int(iPercDev / 100 * iPay)
                    .FacTrainSpend = Int(lSpend / 10) * 10

                    lSpend = Int(iPercPayA / 100 * iPay)
                    .FacAmenitySpend = Int(lSpend / 10) * 10

                    ' Subtracting the two rounded parts makes wellness absorb the rounding, so the
                    ' three amounts still sum exactly to iPay.
                    .FacWellnessSpend = iPay - .FacTrainSpend - .FacAmenitySpend

                    webui.html("#inputtraining", "<div class='ui left icon input' style='background-color:#1B1C1D; color:#F3F4F4'><input type='text' style='background-color:#333333; color:white' value='" & .FacTrainSpend & "' id='txtfactrain'><i class='dollar sign icon'></i></div>")
                    webui.html("#inputamenities", "<div class='ui left icon input' style='background-color:#1B1C1D; color:#F3F4F4'><input type='text' style='background-color:#333333; color:white' value='" & .FacAmenitySpend & "' id='txtfacamenities'><i class='dollar sign icon'></i></div>")
                    webui.html("#inputwellness", "<div class='ui left icon input' style='background-color:#1B1C1D; color:#F3F4F4'><input type='text' style='background-color:#333333; color:white' value='" & .FacWellnessSpend & "' id='txtfacwellness'><i class='dollar sign icon'></i></div>")

                    iFacilitySpend = .FacTrainSpend + .FacAmenitySpend + .FacWellnessSpend
                    If iFacilitySpend < 100000 Then
                        sHTML = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:30px'>"
                    ElseIf iFacilitySpend < 1000000 Then
                        sHTML = "<div class='ui large inverted statistic' style='margin-top:35px; margin-left:20px'>"
                    Else
                        sHTML = "<div class='ui inverted statistic' style='margin-top:48px; margin-left:25px'>"
                    End If
                    ' Same green or red rule as the other handlers, so a suggestion from the
                    ' expected-spend tier shows green.
                    If iFacilitySpend >= GetFacilitySpend(.Facilities) Then
                        sHTML = sHTML & "<div class='value' id='labSpend' style='color:green'>$" & Format(iFacilitySpend, "0,000") & "</div>"
                    Else
                        sHTML = sHTML & "<div class='value' id='labSpend' style='color:red'>$" & Format(iFacilitySpend, "0,000") & "</div>"
                    End If
                    sHTML = sHTML & "<div class='label'>ALLOCATED TO SPEND</div>"
                    g_webUI.html("#actspendarea", sHTML & vbNullString)
                    ' The available figure shown here is budget minus iPay minus coach cost, e.g.
                    ' 900,000 - 550,000 - 250,000 = 100,000 in the default tier.
                    webui.html("#labAvailable", "$" & Format((.OrigBudget - .FacTrainSpend - .FacAmenitySpend - .FacWellnessSpend - lCoachCost), "0,000"))
                End If
            End With
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' In a multiplayer league this only calls CreateBudgetBinary. Otherwise it charges the three
    ''' amounts against CurrentBudget, resets the form names and starts the recruit reports.
    ''' </summary>
    Public Function loadAdvance(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object)
        Dim report As CRecruitReports

        report = New CRecruitReports()

        If League.IsMPLeague Then
            'Export budget file to multiplayer
            CreateBudgetBinary()
            Return Nothing
        Else
            If League.TeamLoaded > 0 Then
                ' Example: CurrentBudget 900,000 with 150,000, 200,000 and 200,000 allocated
                ' leaves 350,000; the stored amounts themselves are not reset.
                TeamList.Item(League.TeamLoaded).CurrentBudget = TeamList.Item(League.TeamLoaded).CurrentBudget - TeamList.Item(League.TeamLoaded).FacTrainSpend - TeamList.Item(League.TeamLoaded).FacAmenitySpend - TeamList.Item(League.TeamLoaded).FacWellnessSpend
            End If
            ' sActiveForm is set to NO before it is copied, so sLastForm also becomes NO rather
            ' than Budgeting.
            sActiveForm = "NO"
            sLastForm = sActiveForm
            report.InitializeReports()
            Return Nothing
        End If
    End Function
End Class
