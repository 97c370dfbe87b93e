' Two handlers, called with a JSON object from the offensive and defensive strategy pages, either
' fill those pages from the game's current settings or save the page's choices back. Each side is
' handled only when HomeControl or VisitorControl equals 1; home maps to mTeam(0) and mCoach(0),
' visitor to mTeam(1) and mCoach(1). An empty key field ("hOffFocus", "vPressSet" and so on) means
' the page is asking for data, so both teams' current values are pushed to a JavaScript function.
' A non-empty field means the page is submitting, so the JSON values overwrite the settings. Any
' push also triggers loadUpdateMatchupBoxes.
Imports ElectricUI.HelperLib

Partial Public Class gamescreen2d
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Handles the offensive strategy page, with home fields prefixed "h" and visitor fields
    ''' prefixed "v".
    ''' </summary>
    Public Function loadUpdateFromStrategyOffPage(webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        Dim doRefresh As Boolean

        ' Set to True only when settings are pushed to the page, not when they are saved from it.
        doRefresh = False

        If HomeControl = 1 Then
            With mTeam(0)
                ' An empty focus value is treated as a load request, so nothing is written back
                ' and the current settings are sent instead.
                If getValueFromJSDataObject(jsonObj, "hOffFocus") = "" Then
                    ' vbUpdateOffStrat takes 20 positional arguments, the ten home values followed
                    ' by the same ten for the visitor. Changing the order or count here must match
                    ' the JavaScript side.
                    g_webUI.executeJavaScript("vbUpdateOffStrat('" & mTeam(0).OffSetInUse & "', '" & mTeam(0).OffFocus & "', '" & mTeam(0).OffPace & "', '" & mTeam(0).TransOff & "', '" & mCoach(0).CrashOffReb & "', '" & mTeam(0).ShootThrees & "', '" & mTeam(0).TwoForOne & "', '" & mTeam(0).LastShot & "', '" & mTeam(0).TOFonScore & "', '" & mTeam(0).TO30onScore & "', '" & mTeam(1).OffSetInUse & "', '" & mTeam(1).OffFocus & "', '" & mTeam(1).OffPace & "', '" & mTeam(1).TransOff & "', '" & mCoach(1).CrashOffReb & "', '" & mTeam(1).ShootThrees & "', '" & mTeam(1).TwoForOne & "', '" & mTeam(1).LastShot & "', '" & mTeam(1).TOFonScore & "', '" & mTeam(1).TO30onScore & "')")
                    doRefresh = True
                Else
                    ' Although the load or save choice depends only on hOffFocus, every other
                    ' field is read and assigned as well.
                    .OffSetInUse = getValueFromJSDataObject(jsonObj, "hOffSet")
                    .OffFocus = getValueFromJSDataObject(jsonObj, "hOffFocus")
                    .OffPace = getValueFromJSDataObject(jsonObj, "hPace")
                    .TransOff = getValueFromJSDataObject(jsonObj, "hTransition")
                    ' Crashing the offensive boards is held on the coach record, not the team, so
                    ' it is written outside the With target.
                    mCoach(0).CrashOffReb = getValueFromJSDataObject(jsonObj, "hCrash")
                    .ShootThrees = getValueFromJSDataObject(jsonObj, "h3s")
                    .TwoForOne = getValueFromJSDataObject(jsonObj, "h2for1")
                    .LastShot = getValueFromJSDataObject(jsonObj, "hLastShot")
                    .TOFonScore = getValueFromJSDataObject(jsonObj, "hTOFonScore")
                    .TO30onScore = getValueFromJSDataObject(jsonObj, "hTO30onScore")
                End If
            End With
        End If

        If VisitorControl = 1 Then
            With mTeam(1)
                If getValueFromJSDataObject(jsonObj, "vOffFocus") = "" Then
                    ' This sends the same snapshot of both teams as the home branch. If both sides
                    ' are user-controlled and both key fields are empty, the page receives it
                    ' twice.
                    g_webUI.executeJavaScript("vbUpdateOffStrat('" & mTeam(0).OffSetInUse & "', '" & mTeam(0).OffFocus & "', '" & mTeam(0).OffPace & "', '" & mTeam(0).TransOff & "', '" & mCoach(0).CrashOffReb & "', '" & mTeam(0).ShootThrees & "', '" & mTeam(0).TwoForOne & "', '" & mTeam(0).LastShot & "', '" & mTeam(0).TOFonScore & "', '" & mTeam(0).TO30onScore & "', '" & mTeam(1).OffSetInUse & "', '" & mTeam(1).OffFocus & "', '" & mTeam(1).OffPace & "', '" & mTeam(1).TransOff & "', '" & mCoach(1).CrashOffReb & "', '" & mTeam(1).ShootThrees & "', '" & mTeam(1).TwoForOne & "', '" & mTeam(1).LastShot & "', '" & mTeam(1).TOFonScore & "', '" & mTeam(1).TO30onScore & "')")
                    doRefresh = True
                Else
                    .OffSetInUse = getValueFromJSDataObject(jsonObj, "vOffSet")
                    .OffFocus = getValueFromJSDataObject(jsonObj, "vOffFocus")
                    .OffPace = getValueFromJSDataObject(jsonObj, "vPace")
                    .TransOff = getValueFromJSDataObject(jsonObj, "vTransition")
                    mCoach(1).CrashOffReb = getValueFromJSDataObject(jsonObj, "vCrash")
                    .ShootThrees = getValueFromJSDataObject(jsonObj, "v3s")
                    .TwoForOne = getValueFromJSDataObject(jsonObj, "v2for1")
                    .LastShot = getValueFromJSDataObject(jsonObj, "vLastShot")
                    .TOFonScore = getValueFromJSDataObject(jsonObj, "vTOFonScore")
                    .TO30onScore = getValueFromJSDataObject(jsonObj, "vTO30onScore")
                End If
            End With
        End If

        ' Do we need to refresh?
        If doRefresh Then
            ' Runs once per call, even when both branches pushed data.
            Me.loadUpdateMatchupBoxes()
        End If

        ' Both handlers return Nothing whether they loaded or saved.
        Return Nothing

    End Function

    ''' <summary>
    ''' Handles the defensive page with the same load-or-save pattern, keyed on the press set field.
    ''' </summary>
    Public Function loadUpdateFromStrategyDefPage(webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        Dim doRefresh As Boolean

        doRefresh = False

        If HomeControl = 1 Then
            With mTeam(0)
                If getValueFromJSDataObject(jsonObj, "hPressSet") = "" Then
                    ' vbUpdateDefStrat takes 12 positional arguments: home defense set, press set,
                    ' crash, full-court option, intensity and intentional foul, then the same six
                    ' for the visitor.
                    g_webUI.executeJavaScript("vbUpdateDefStrat('" & mTeam(0).DefSetInUse & "', '" & mTeam(0).PressSetInUse & "', '" & mCoach(0).CrashDefReb & "', '" & mTeam(0).PressOpt & "', '" & mCoach(0).DefIntensity & "', '" & mTeam(0).IntFoul & "', '" & mTeam(1).DefSetInUse & "', '" & mTeam(1).PressSetInUse & "', '" & mCoach(1).CrashDefReb & "', '" & mTeam(1).PressOpt & "', '" & mCoach(1).DefIntensity & "', '" & mTeam(1).IntFoul & "')")
                    doRefresh = True
                Else
                    .DefSetInUse = getValueFromJSDataObject(jsonObj, "hDefSet")
                    .PressSetInUse = getValueFromJSDataObject(jsonObj, "hPressSet")
                    ' "hCrash" is the same key the offensive page uses, but here it sets the
                    ' coach's defensive rebounding setting.
                    mCoach(0).CrashDefReb = getValueFromJSDataObject(jsonObj, "hCrash")
                    .PressOpt = getValueFromJSDataObject(jsonObj, "hFullCt")
                    ' Defensive intensity is stored on the coach, like both crash settings.
                    mCoach(0).DefIntensity = getValueFromJSDataObject(jsonObj, "hIntensity")
                    .IntFoul = getValueFromJSDataObject(jsonObj, "hIntFoul")
                End If
            End With
        End If

        If VisitorControl = 1 Then
            With mTeam(1)
                If getValueFromJSDataObject(jsonObj, "vPressSet") = "" Then
                    ' Same 12-value payload as the home branch, always ordered home first.
                    g_webUI.executeJavaScript("vbUpdateDefStrat('" & mTeam(0).DefSetInUse & "', '" & mTeam(0).PressSetInUse & "', '" & mCoach(0).CrashDefReb & "', '" & mTeam(0).PressOpt & "', '" & mCoach(0).DefIntensity & "', '" & mTeam(0).IntFoul & "', '" & mTeam(1).DefSetInUse & "', '" & mTeam(1).PressSetInUse & "', '" & mCoach(1).CrashDefReb & "', '" & mTeam(1).PressOpt & "', '" & mCoach(1).DefIntensity & "', '" & mTeam(1).IntFoul & "')")
                    doRefresh = True
                Else
                    .DefSetInUse = getValueFromJSDataObject(jsonObj, "vDefSet")
                    .PressSetInUse = getValueFromJSDataObject(jsonObj, "vPressSet")
                    mCoach(1).CrashDefReb = getValueFromJSDataObject(jsonObj, "vCrash")
                    .PressOpt = getValueFromJSDataObject(jsonObj, "vFullCt")
                    mCoach(1).DefIntensity = getValueFromJSDataObject(jsonObj, "vIntensity")
                    .IntFoul = getValueFromJSDataObject(jsonObj, "vIntFoul")
                End If
            End With
        End If

        ' Do we need to refresh?
        If doRefresh Then
            ' Refreshes the matchup boxes only when a load request was answered.
            Me.loadUpdateMatchupBoxes()
        End If

        Return Nothing

    End Function

End Class
