' Drives the day-schedule page's simulation controls. It turns the league game date into a season
' day, builds the sim-option and sim-to-date dropdowns, and records the span the user picks.
' Before a sim starts it checks every team's coaching staff, and it also flags single games to be
' watched. The handlers share class-level state: loadChooseSimTime reads the intDay4Sim left by
' loadSetupDay and re-syncs it to the game date if the two differ. A nonzero DaysToSim stops
' loadSetupDay from rebuilding the menus until loadCancelSim sets it back to 0.
Imports System.Text
Partial Public Class dayschedule
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Returns "playsim" (whether the Play/Sim button is enabled) and "showday" (the clamped season
    ''' day). While no span is pending, it also writes the sim-to-date list and the sim-option menu
    ''' into the page.
    ''' </summary>
    Public Function loadSetupDay(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object

        Dim DataArray As New Dictionary(Of String, Object)
        Dim iDay As Integer
        Dim dDay4Sim As Integer
        Dim dWeek As Integer
        Dim sel As New StringBuilder
        Dim playsim As Boolean
        StopAllLoopSounds()
        'get current day of schedule
        intDay4Sim = League.GameDate - 196
        If intDay4Sim > 143 Then
            intDay4Sim = 143
        ElseIf intDay4Sim < 1 Then
            intDay4Sim = 0
        End If
        intCurrentDay = intDay4Sim
        'get the week we are on
        dWeek = Int(League.GameDate / 7)
        dDay4Sim = League.GameDate - (7 * dWeek)
        'get what day to show
        If dDay4Sim = 0 Then
            dDay4Sim = 7
        End If
        'disable play game button if on post season or not schedule ready
        If League.GameDate < 197 Or League.GameDate > 338 Then
            playsim = False
        ElseIf League.IsMPLeague And UserLoaded > 0 Then
            playsim = False
        Else
            playsim = True
        End If
        If StopForSelectionShow Then playsim = False
        DataArray.Add("playsim", playsim)

        CheckForNextGames()
        'draw the rest of the section

        If DaysToSim = 0 Then
            Dim ssel As String = "<div class='ui search selection fluid inverted dropdown' id='simtodayselect'>"
            ssel += "<input type = 'hidden' name='selectedsimtoday'>"
            ssel += "<i class='dropdown icon'></i>"
            ssel += "<div class='default text'>Select Date</div>"
            ssel += "<div id = 'ddselectsimtoday' class='menu'>"

            ' Each later day becomes an item whose data-value is its offset from today. For
            ' example, on day 100, day 112 gets value 12 and is labelled with date 308. Days 112
            ' and 120 carry a phase note.
            For iDay = intDay4Sim + 1 To 143
                If iDay = 112 Then
                    ssel += "<div class='item' data-value='" & iDay - intDay4Sim & "'><span class='description'>" & iDay - intDay4Sim & " days</span><span class='text'>" & ConvertFullDate(iDay + 196, False) & " (Conference Play Ends)</span></div>"

                ElseIf iDay = 120 Then
                    ssel += "<div class='item' data-value='" & iDay - intDay4Sim & "'><span class='description'>" & iDay - intDay4Sim & " days</span><span class='text'>" & ConvertFullDate(iDay + 196, False) & " (Conference Tournaments End)</span></div>"
                Else
                    ssel += "<div class='item' data-value='" & iDay - intDay4Sim & "'><span class='description'>" & iDay - intDay4Sim & " days</span><span class='text'>" & ConvertFullDate(iDay + 196, False) & "</span></div>"
                End If
            Next
            ssel += "</div>"
            ssel += "</div>"

            g_webUI.html("#simtodatearea", ssel, False)

            ' The options narrow by phase. Before day 113 there are jumps to conference
            ' tournaments (113 - day) and post season (121 - day); before 121 only post season;
            ' before 137 a week jump is still offered; after that only day, to-date and season.
            ' Values 1000 and 2000 are markers, not day counts; 2000 is turned into a count by
            ' loadChooseSimTime.
            If intDay4Sim < 113 Then
                sel.Append("<div Class='item' data-value='0' style='color:gray'><i class='arrow alternate circle right icon'></i>Select Sim Option</div>")
                sel.Append("<div Class='item' data-value='1'><span class='description'>1 day</span><span class='text'>Sim Day</span></div>")
                sel.Append("<div Class='item' data-value='" & 8 - dDay4Sim & "'><span class='description'>" & 8 - dDay4Sim & " days</span><span class='text'>Sim Week</span></div>")
                sel.Append("<div Class='item' data-value='1000'><i class='dropdown icon'></i>Sim To Date</div></div>")
                sel.Append("<div Class='item' data-value='" & 113 - intDay4Sim & "'><span class='description'>" & 113 - intDay4Sim & " days</span><span class='text'>Sim To Conf. Tournaments</span></div>")
                sel.Append("<div Class='item' data-value='" & 121 - intDay4Sim & "'><span class='description'>" & 121 - intDay4Sim & " days</span><span class='text'>Sim To Post Season</span></div>")
                sel.Append("<div Class='item' data-value='2000'><span class='description'>" & 143 - intDay4Sim & " days</span><span class='text'>Sim Season</span></div>")
            ElseIf intDay4Sim < 121 Then ' return 121 is post season day x
                sel.Append("<div Class='item' data-value='0' style='color:gray'><i class='arrow alternate circle right icon'></i>Select Sim Option</div>")
                sel.Append("<div Class='item' data-value='1'><span class='description'>1 day</span><span class='text'>Sim Day</span></div>")
                sel.Append("<div Class='item' data-value='" & 8 - dDay4Sim & "'><span class='description'>" & 8 - dDay4Sim & " days</span><span class='text'>Sim Week</span></div>")
                sel.Append("<div Class='item' data-value='1000'><i class='dropdown icon'></i>Sim To Date</div></div>")
                sel.Append("<div Class='item' data-value='" & 121 - intDay4Sim & "'><span class='description'>" & 121 - intDay4Sim & " days</span><span class='text'>Sim To Post Season</span></div>")
                sel.Append("<div Class='item' data-value='2000'><span class='description'>" & 143 - intDay4Sim & " days</span><span class='text'>Sim Season</span></div>")
            ElseIf intDay4Sim < 137 Then
                sel.Append("<div Class='item' data-value='0' style='color:gray'><i class='arrow alternate circle right icon'></i>Select Sim Option</div>")
                sel.Append("<div Class='item' data-value='1'><span class='description'>1 day</span><span class='text'>Sim Day</span></div>")
                sel.Append("<div Class='item' data-value='" & 8 - dDay4Sim & "'><span class='description'>" & 8 - dDay4Sim & " days</span><span class='text'>Sim Week</span></div>")
                sel.Append("<div Class='item' data-value='1000'><i class='dropdown icon'></i>Sim To Date</div></div>")
                sel.Append("<div Class='item' data-value='2000'><span class='description'>" & 143 - intDay4Sim & " days</span><span class='text'>Sim Season</span></div>")
            Else
                sel.Append("<div Class='item' data-value='0' style='color:gray'><i class='arrow alternate circle right icon'></i>Select Sim Option</div>")
                sel.Append("<div Class='item' data-value='1'><span class='description'>1 day</span><span class='text'>Sim Day</span></div>")
                sel.Append("<div Class='item' data-value='1000'><i class='dropdown icon'></i>Sim To Date</div></div>")
                sel.Append("<div Class='item' data-value='2000'><span class='description'>" & 143 - intDay4Sim & " days</span><span class='text'>Sim Season</span></div>")
            End If
            webui.html("#ddselectdaystosim", sel.ToString, False)
        End If
        DataArray.Add("showday", intDay4Sim)
        Return DataArray

    End Function

    ''' <summary>
    ''' Stores the view index sent by the page in LastSchedView, for later use elsewhere; it returns
    ''' nothing.
    ''' </summary>
    Public Function loadSetView(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        LastSchedView = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iView", Nothing))
        Return Nothing
    End Function

    ''' <summary>
    ''' Records the chosen span in DaysToSim and tells the page whether its displayed day must be
    ''' reset to the current game day.
    ''' </summary>
    Public Function loadChooseSimTime(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim DataArray As New Dictionary(Of String, Object)
        DaysToSim = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iDaysToSim", Nothing))
        ' The Sim Season marker becomes the days left to day 143. For example, on day 100 it gives
        ' 43, and bSimAll records that the whole season was chosen.
        If DaysToSim = 2000 Then
            DaysToSim = 143 - intDay4Sim
            bSimAll = True
        Else
            bSimAll = False
        End If
        ' If the page is still on the current game day, a toast is shown only for spans longer
        ' than one day.
        If League.GameDate - 196 = intDay4Sim Then
            If DaysToSim > 1 Then
                Dim s As String = "Click Play/Sim and you will sim until " & ConvertDate(League.GameDate + DaysToSim)
                g_webUI.executeJavaScript("simtodatenotifyToast('" & s & "')")
            End If
            DataArray.Add("resetdisplay", False)
            DataArray.Add("daytoshow", intDay4Sim)
        Else
            ' If the page had moved to another day, intDay4Sim is re-synced to the game date,
            ' unclamped here. The toast is then always shown and the display is reset.
            intDay4Sim = League.GameDate - 196
            Dim s As String = "Click Play/Sim and you will sim until " & ConvertDate(League.GameDate + DaysToSim)
            g_webUI.executeJavaScript("simtodatenotifyToast('" & s & "')")
            DataArray.Add("resetdisplay", True)
            DataArray.Add("daytoshow", intDay4Sim)
        End If
        Return DataArray
    End Function

    ''' <summary>
    ''' b1 and b2 set the injury-stop and email-stop flags. The sim starts only if every team has a
    ''' nonzero coach ID in all four coach slots.
    ''' </summary>
    Public Function loadPlaySim(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        bInjuryStop = CBool(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "b1", Nothing))
        bEmailStop = CBool(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "b2", Nothing))
        Dim bPlay As Boolean = True
        For i As Integer = 1 To TeamList.Count()
            For coach As Integer = 1 To 4
                If TeamList.Item(i).GetCoachID(coach) = 0 Then
                    ' One toast is raised per empty slot. Backslashes and apostrophes in the
                    ' school name are escaped so the name cannot end the JavaScript string early.
                    g_webUI.executeJavaScript("_e.include.msgboxToast('" & TeamList.Item(i).GetSchoolName.Replace("\", "\\").Replace("'", "\'") & " needs to hire a coach')")
                    bPlay = False

                End If
            Next
        Next
        If bPlay = True Then
            PlaySimClick(webui)
        Else
            ' With a staff gap, PlaySimClick is not called and the schedule page is reloaded
            ' instead.
            MessagePumpSet(2000)
            g_webUI.GoToPage("dayschedule.html", True)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Clearing DaysToSim lets the next loadSetupDay rebuild the sim menus.
    ''' </summary>
    Public Sub loadCancelSim()
        DaysToSim = 0
    End Sub

    ''' <summary>
    ''' Sets PlayWatch on every game of the shown day whose GameNo equals iGames(iBox). It acts only
    ''' while g_iPageLoad is 1.
    ''' </summary>
    Public Function loadUpdatePlaySim(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim iBox As Integer = CInt(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "iBox", Nothing))
        Dim bPlay As Boolean = CBool(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "bPlay", Nothing))
        If g_iPageLoad = 1 Then
            For i As Integer = 1 To ScheduleList(intDay4Sim).Count
                If ScheduleList(intDay4Sim).Item(i).GameNo = iGames(iBox) Then
                    ScheduleList(intDay4Sim).Item(i).PlayWatch = bPlay
                End If
            Next

        End If
        Return Nothing
    End Function

End Class
