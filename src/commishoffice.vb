Imports ElectricUI
Imports ElectricUI.Au.DataAccess
Imports ElectricUI.HelperLib
Imports System.IO
Imports System.Text
Imports EVVITO.ModGlobals
Imports EVVITO.modfrmMain
Imports Steamworks

Public Class commishoffice
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLastForm = sActiveForm
        sActiveForm = "CommishOffice"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        If EmptyBackStack = True Then
            sLastForm = "NO"
            webui.clearHistory()
            EmptyBackStack = False
        End If
        Dim caption As String
        Dim ltext As String
        caption = League.GetLeagueName
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            ltext = "<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & caption
        Else
            ltext = caption
        End If
        webui.setCenterWindowRegion(ltext)
        ltext = GetToday()
        webui.setRightWindowRegion(ltext)
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)


    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        GetBackgroundURL = "app://backgrounds/bg.png"
    End Function

    Public Function loadPageItems(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the UI page needs to load the initial data into HTML items.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        'ismplg - is this a multiplayer league
        'commishpw - commissioner password
        'ftpsite, ftpuser, ftppw, ftppath - ftp settings
        'canswap - can we swap teams?
        Dim returnObj As New Dictionary(Of String, Object)
        Dim row As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))
        Dim s As String = ""
        Dim lCtr As Integer
        If League.IsMPLeague Then
            row = g_commishDB.loadDataListSQL("SELECT Password FROM Commish")
            returnObj.Add("ismplg", True)
            returnObj.Add("commishpw", row(0).Item("Password"))
        Else
            returnObj.Add("ismplg", False)
            returnObj.Add("commishpw", "")
        End If
        returnObj.Add("ftpsite", League.GetFTPSite())
        returnObj.Add("ftpuser", League.GetFTPUser())
        returnObj.Add("ftppw", League.GetFTPPassword())
        returnObj.Add("ftppath", League.GetFTPPath())
        If League.IsMPLeague Then
            webui.html("#ddcoachselect", getCoaches(), False)
            webui.html("#ddchangeteamsselect", getTeams(), False)
        End If
        If League.GameDate = 1 Then
            returnObj.Add("canswap", True)
            webui.html("#ddswapteam1select", getTeams(), False)
            webui.html("#ddswapteam2select", getTeams(), False)
        Else
            returnObj.Add("canswap", False)
        End If
        ShowLeagueBanner(0, "Commissioners Office")
        Return returnObj
    End Function

    Private Function getCoaches()
        Dim s As StringBuilder = New StringBuilder
        Dim coachnames() As String = New String(CoachList.Count) {}
        Dim coachids() As Integer = New Integer(CoachList.Count) {}
        Dim ctr As Integer
        Dim ctr2 As Integer
        Dim tempString As String
        Dim tempInt As Integer
        Dim ddctr As Integer = 0
        For ctr = 1 To CoachList.Count
            If CoachList.Item(ctr).IsHuman = True Or CoachList.Item(ctr).VactionMode = True Then
                ddctr += 1
                coachnames(ddctr) = CoachList.Item(ctr).GetFirstName & " " & CoachList.Item(ctr).GetLastName
                coachids(ddctr) = CoachList.Item(ctr).CoachID
            End If
        Next
        For ctr = 1 To ddctr
            For ctr2 = 1 To ddctr - 1
                If coachnames(ctr2) > coachnames(ctr2 + 1) Then
                    tempString = coachnames(ctr2)
                    coachnames(ctr2) = coachnames(ctr2 + 1)
                    coachnames(ctr2 + 1) = tempString
                    tempInt = coachids(ctr2)
                    coachids(ctr2) = coachids(ctr2 + 1)
                    coachids(ctr2 + 1) = tempInt
                End If
            Next
        Next
        For ctr = 1 To ddctr
            s.Append("<div class='item' data-value='" & coachids(ctr) & "'>" & coachnames(ctr) & "</div>")
        Next ctr
        Return s.ToString
    End Function

    Private Function getTeams()
        Dim s As StringBuilder = New StringBuilder
        Dim teamnames(363) As String
        Dim teamids(363) As Integer
        Dim ctr As Integer
        Dim ctr2 As Integer
        Dim tempString As String
        Dim tempInt As Integer
        Dim ddctr As Integer = 0
        For ctr = 1 To League.NumTeams
            ddctr += 1
            teamnames(ctr) = TeamList.Item(ctr).GetSchoolName & " " & TeamList.Item(ctr).GetMascotName
            teamids(ctr) = TeamList.Item(ctr).TeamID
        Next
        For ctr = 1 To ddctr
            For ctr2 = 1 To ddctr - 1
                If teamnames(ctr2) > teamnames(ctr2 + 1) Then
                    tempString = teamnames(ctr2)
                    teamnames(ctr2) = teamnames(ctr2 + 1)
                    teamnames(ctr2 + 1) = tempString
                    tempInt = teamids(ctr2)
                    teamids(ctr2) = teamids(ctr2 + 1)
                    teamids(ctr2 + 1) = tempInt
                End If
            Next
        Next
        For ctr = 1 To ddctr
            s.Append("<div class='item' data-value='" & teamids(ctr) & "'>" & teamnames(ctr) & "</div>")
        Next ctr
        Return s.ToString
    End Function

    Public Function loadUpdateFTP(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        's1 - commissioner password
        's2 - ftp site
        's3 - ftp user
        's4 - ftp password
        's5 - ftp path
        Dim Params As New List(Of insertParameterSQLite)
        If League.IsMPLeague = True Then
            Params.Add(New insertParameterSQLite With {.name = "@Password", .value = getValueFromJSDataObject(jsonObj, "s1", Nothing)})
            Dim sSQL As String = "UPDATE Commish SET Password = @Password"
            g_commishDB.preparedInsert(sSQL, Params, Nothing)
        End If
        League.SetFTPSite(getValueFromJSDataObject(jsonObj, "s2", Nothing))
        League.SetFTPUser(getValueFromJSDataObject(jsonObj, "s3", Nothing))
        League.SetFTPPassword(getValueFromJSDataObject(jsonObj, "s4", Nothing))
        League.SetFTPPath(getValueFromJSDataObject(jsonObj, "s5", Nothing))
        Return Nothing
    End Function

    Public Function loadUpdateNewCoach(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        's1 - first name
        's2 - last name
        Dim tempCoach As New clsCoach
        Dim r As Integer
        Dim k As Integer
        Dim TempRatings(5) As Integer
        Dim MyIndex As Integer
        Dim FragIndex As Integer
        MyIndex = CoachList.Count + 1
        Dim sFirstName As String = getValueFromJSDataObject(jsonObj, "s1", Nothing)
        Dim sLastName As String = getValueFromJSDataObject(jsonObj, "s2", Nothing)
        Dim d As Integer
        Dim Penalties As Integer
        Dim oStyle As Integer
        Dim iChamp As Integer
        Dim CoachPP As Integer
        Dim str As String, coachstr As String
        Dim InitialFrags As Integer
        d = 1
        InitialFrags = RandomRange(250, 350)
        tempCoach = New clsCoach()
        With tempCoach
            .Academics = RandomRange(1, 5)
            .AllAmericanPlayers = 0
            .AlmaMater = 0
            .AllConfPlayers = 0
            .Ambition = RandomRange(1, 5)
            .CareerEarnings = 0
            .Championships = 0
            .CoachAge = RandomRange(35, 65)
            .CoachExperience = 0
            .CoachID = MyIndex
            .CoachLosses = 0
            .CoachWins = 0
            .ConfChamps = 0
            .ConfCOY = 0
            .ContractPerYear = 0
            .ContractYears = 0
            .CurrentRep = System.Math.Truncate(InitialFrags / 500.0 * 20)
            .CrashDefReb = RandomRange(2, 9)
            .CrashOffReb = RandomRange(2, 9)
            .DefIntensity = RandomRange(1, 10)
            .Destiny = RandomRange(1, 200)
            .DevPoints = 0
            .Discipline = RandomRange(1, 5)
            .DraftedPlayers = 0
            .Final4s = 0
            iChamp = RandomRange(1, 100)
            .FireRating = 10
            If InitialFrags <= 150 Then
                .HistoricalRep = 4
            ElseIf InitialFrags <= 200 Then
                .HistoricalRep = 12
            ElseIf InitialFrags <= 275 Then
                .HistoricalRep = 29
            ElseIf InitialFrags <= 325 Then
                .HistoricalRep = 37
            ElseIf InitialFrags <= 375 Then
                .HistoricalRep = 50
            ElseIf InitialFrags <= 425 Then
                .HistoricalRep = 63
            Else
                .HistoricalRep = 70
            End If
            iChamp = RandomRange(1, 100)
            If iChamp <= 2 Then
                .Integrity = 1
            ElseIf iChamp <= 7 Then
                .Integrity = 2
            ElseIf iChamp <= 70 Then
                .Integrity = 3
            ElseIf iChamp <= 90 Then
                .Integrity = 4
            Else
                .Integrity = 5
            End If
            .IsHuman = True
            .Level = 1
            iChamp = RandomRange(1, 100)
            If iChamp <= 80 Then
                .MainDef = 1
                .ZoneD = RandomRange(1, 4)
            ElseIf iChamp <= 90 Then
                .MainDef = 2
                .ZoneD = RandomRange(4, 10)
            ElseIf iChamp <= 94 Then
                .MainDef = 3
                .ZoneD = RandomRange(4, 10)
            ElseIf iChamp <= 97 Then
                .MainDef = 4
                .ZoneD = RandomRange(4, 10)
            ElseIf iChamp <= 100 Then
                .MainDef = 5
                .ZoneD = RandomRange(4, 10)
            End If
            iChamp = RandomRange(1, 100)
            If iChamp <= 80 Then
                .MainPress = 1
            ElseIf iChamp <= 90 Then
                .MainPress = 2
            ElseIf iChamp <= 94 Then
                .MainPress = 3
            ElseIf iChamp <= 97 Then
                .MainPress = 4
            ElseIf iChamp <= 100 Then
                .MainPress = 5
            End If
            .MainTournAppear = 0
            .Mentor = 0
            .NationalCOY = 0
            .NationalPOYs = 0
            iChamp = RandomRange(1, 100)
            If iChamp <= 80 Then
                .NormalOff = RandomRange(60, 75)
            ElseIf iChamp <= 90 Then
                .NormalOff = RandomRange(30, 60)
            ElseIf iChamp <= 95 Then
                .NormalOff = RandomRange(70, 100)
            ElseIf iChamp <= 100 Then
                .NormalOff = RandomRange(20, 40)
            End If
            .NormalOff = System.Math.Truncate(.NormalOff / 100 * 20) * 5
            iChamp = RandomRange(1, 100)
            If iChamp <= 70 Then
                .OffFocus = 3
            ElseIf iChamp <= 80 Then
                .OffFocus = 4
            ElseIf iChamp <= 90 Then
                .OffFocus = 2
            ElseIf iChamp <= 95 Then
                .OffFocus = 1
            Else
                .OffFocus = 5
            End If
            .OffPace = RandomRange(2, 9)
            .PlayerPref = RandomRange(2, 9)
            iChamp = RandomRange(1, 100)
            If iChamp <= 1 Then
                .FullCtD = 10
            ElseIf iChamp <= 3 Then
                .FullCtD = 9
            ElseIf iChamp <= 5 Then
                .FullCtD = 8
            ElseIf iChamp <= 10 Then
                .FullCtD = 7
            ElseIf iChamp <= 15 Then
                .FullCtD = 6
            ElseIf iChamp <= 25 Then
                .FullCtD = 5
            ElseIf iChamp <= 50 Then
                .FullCtD = 4
            ElseIf iChamp <= 80 Then
                .FullCtD = 3
            ElseIf iChamp <= 95 Then
                .FullCtD = 2
            Else
                .FullCtD = 1
            End If
            .RecPoints = 0
            .SecondTournAppear = 0
            .SecondTournChamps = 0
            .ThirdTournAppear = 0
            .ThirdTournChamps = 0
            .FourthTournAppear = 0
            .FourthTournChamps = 0
            .SetFirstName(sFirstName)
            .SetLastName(sLastName)
            .SetCoachPassword("password")
            iChamp = RandomRange(1, CoachEnd)
            .SetCoachPhoto(iChamp & ".png")
            .CoachStyle = RandomRange(1, ClothesEnd)
            .SetDefSkill(20, 1)
            .SetDevPlayer(20, 1)
            .SetOffSkill(20, 1)
            .SetRecruiting(20, 1)
            .SetScouting(20, 1)
            InitialFrags = InitialFrags - 100
            iChamp = RandomRange(1, 100)
            If iChamp <= 5 Then
                .SetDefSkill(.GetDefSkill(1) + System.Math.Truncate(InitialFrags * 0.2), 1)
                .SetDevPlayer(.GetDevPlayer(1) + System.Math.Truncate(InitialFrags * 0.2), 1)
                .SetOffSkill(.GetOffSkill(1) + System.Math.Truncate(InitialFrags * 0.2), 1)
                .SetRecruiting(.GetRecruiting(1) + System.Math.Truncate(InitialFrags * 0.2), 1)
                .SetScouting(.GetScouting(1) + System.Math.Truncate(InitialFrags * 0.2), 1)
                InitialFrags = 0
            ElseIf iChamp <= 10 Then
                If InitialFrags >= 40 Then
                    .SetDefSkill(.GetDefSkill(1) + 40, 1)
                    InitialFrags = InitialFrags - 40
                Else
                    .SetDefSkill(.GetDefSkill(1) + InitialFrags, 1)
                    InitialFrags = 0
                End If
            ElseIf iChamp <= 15 Then
                If InitialFrags >= 40 Then
                    .SetDevPlayer(.GetDevPlayer(1) + 40, 1)
                    InitialFrags = InitialFrags - 40
                Else
                    .SetDevPlayer(.GetDevPlayer(1) + InitialFrags, 1)
                    InitialFrags = 0
                End If
            ElseIf iChamp <= 20 Then
                If InitialFrags >= 40 Then
                    .SetOffSkill(.GetOffSkill(1) + 40, 1)
                    InitialFrags = InitialFrags - 40
                Else
                    .SetOffSkill(.GetOffSkill(1) + InitialFrags, 1)
                    InitialFrags = 0
                End If
            ElseIf iChamp <= 25 Then
                If InitialFrags >= 40 Then
                    .SetRecruiting(.GetRecruiting(1) + 40, 1)
                    InitialFrags = InitialFrags - 40
                Else
                    .SetRecruiting(.GetRecruiting(1) + InitialFrags, 1)
                    InitialFrags = 0
                End If
            ElseIf iChamp <= 30 Then
                If InitialFrags >= 40 Then
                    .SetScouting(.GetScouting(1) + 40, 1)
                    InitialFrags = InitialFrags - 40
                Else
                    .SetScouting(.GetScouting(1) + InitialFrags, 1)
                    InitialFrags = 0
                End If
            Else
                If InitialFrags >= 50 Then
                    .SetDefSkill(.GetDefSkill(1) + 10, 1)
                    .SetDevPlayer(.GetDevPlayer(1) + 10, 1)
                    .SetOffSkill(.GetOffSkill(1) + 10, 1)
                    .SetRecruiting(.GetRecruiting(1) + 10, 1)
                    .SetScouting(.GetScouting(1) + 10, 1)
                    InitialFrags = InitialFrags - 50
                Else
                    .SetDefSkill(.GetDefSkill(1) + System.Math.Truncate(InitialFrags * 0.1), 1)
                    .SetDevPlayer(.GetDevPlayer(1) + System.Math.Truncate(InitialFrags * 0.1), 1)
                    .SetOffSkill(.GetOffSkill(1) + System.Math.Truncate(InitialFrags * 0.1), 1)
                    .SetRecruiting(.GetRecruiting(1) + System.Math.Truncate(InitialFrags * 0.1), 1)
                    .SetScouting(.GetScouting(1) + System.Math.Truncate(InitialFrags * 0.1), 1)
                    InitialFrags = System.Math.Truncate(InitialFrags * 0.5)
                End If
            End If
            If InitialFrags >= 0 Then
                For r = 1 To 5
                    TempRatings(r) = 0
                Next r
                iChamp = RandomRange(15, 45)
                If .GetRecruiting(1) + (System.Math.Truncate(iChamp / 100 * InitialFrags)) <= 95 Then
                    TempRatings(1) = iChamp
                Else
                    TempRatings(1) = System.Math.Truncate(((95 - .GetRecruiting(1)) / InitialFrags) * 100)
                End If
                iChamp = RandomRange(1, 100)
                If iChamp <= 50 Then
                    iChamp = RandomRange(1, 100 - TempRatings(1) - 20)
                    If .GetOffSkill(1) + (System.Math.Truncate(iChamp / 100 * InitialFrags)) <= 95 Then
                        TempRatings(2) = iChamp
                    Else
                        TempRatings(2) = System.Math.Truncate(((95 - .GetOffSkill(1)) / InitialFrags) * 100)
                    End If
                    iChamp = RandomRange(1, 100 - TempRatings(1) - TempRatings(2) - 10)
                    If .GetDefSkill(1) + (System.Math.Truncate(iChamp / 100 * InitialFrags)) <= 95 Then
                        TempRatings(3) = iChamp
                    Else
                        TempRatings(3) = System.Math.Truncate(((95 - .GetDefSkill(1)) / InitialFrags) * 100)
                    End If
                Else
                    iChamp = RandomRange(1, 100 - TempRatings(1) - 20)
                    If .GetDefSkill(1) + (System.Math.Truncate(iChamp / 100 * InitialFrags)) <= 95 Then
                        TempRatings(3) = iChamp
                    Else
                        TempRatings(3) = System.Math.Truncate(((95 - .GetDefSkill(1)) / InitialFrags) * 100)
                    End If
                    iChamp = RandomRange(1, 100 - TempRatings(1) - TempRatings(3) - 10)
                    If .GetOffSkill(1) + (System.Math.Truncate(iChamp / 100 * InitialFrags)) <= 95 Then
                        TempRatings(2) = iChamp
                    Else
                        TempRatings(2) = System.Math.Truncate(((95 - .GetOffSkill(1)) / InitialFrags) * 100)
                    End If
                End If
                iChamp = RandomRange(1, 100 - TempRatings(1) - TempRatings(2) - TempRatings(3))
                If .GetDevPlayer(1) + (System.Math.Truncate(iChamp / 100 * InitialFrags)) <= 95 Then
                    TempRatings(4) = iChamp
                Else
                    TempRatings(4) = System.Math.Truncate(((95 - .GetDevPlayer(1)) / InitialFrags) * 100)
                End If
                iChamp = 100 - TempRatings(1) - TempRatings(2) - TempRatings(3) - TempRatings(4)
                If .GetScouting(1) + (System.Math.Truncate(iChamp / 100 * InitialFrags)) <= 95 Then
                    TempRatings(5) = iChamp
                Else
                    TempRatings(5) = System.Math.Truncate(((95 - .GetScouting(1)) / InitialFrags) * 100)
                End If
                iChamp = 100 - TempRatings(1) - TempRatings(2) - TempRatings(3) - TempRatings(4) - TempRatings(5)
                If iChamp > 0 Then
                    TempRatings(1) = TempRatings(1) + System.Math.Truncate(iChamp * 0.2)
                    TempRatings(2) = TempRatings(2) + System.Math.Truncate(iChamp * 0.2)
                    TempRatings(3) = TempRatings(3) + System.Math.Truncate(iChamp * 0.2)
                    TempRatings(4) = TempRatings(4) + System.Math.Truncate(iChamp * 0.2)
                    TempRatings(5) = TempRatings(5) + System.Math.Truncate(iChamp * 0.2)
                End If
                .SetDefSkill(System.Math.Truncate(.GetDefSkill(1) + System.Math.Truncate(InitialFrags * (TempRatings(3) / 100))), 1)
                .SetDevPlayer(System.Math.Truncate(.GetDevPlayer(1) + System.Math.Truncate(InitialFrags * (TempRatings(4) / 100))), 1)
                .SetOffSkill(System.Math.Truncate(.GetOffSkill(1) + System.Math.Truncate(InitialFrags * (TempRatings(2) / 100))), 1)
                .SetRecruiting(System.Math.Truncate(.GetRecruiting(1) + System.Math.Truncate(InitialFrags * (TempRatings(1) / 100))), 1)
                .SetScouting(System.Math.Truncate(.GetScouting(1) + System.Math.Truncate(InitialFrags * (TempRatings(5) / 100))), 1)
                InitialFrags = 0
            End If
            If .GetDefSkill(1) > 100 Then .SetDefSkill(100, 1)
            If .GetDevPlayer(1) > 100 Then .SetDevPlayer(100, 1)
            If .GetOffSkill(1) > 100 Then .SetOffSkill(100, 1)
            If .GetRecruiting(1) > 100 Then .SetRecruiting(100, 1)
            If .GetScouting(1) > 100 Then .SetScouting(100, 1)
            If d = 1 Then
                iChamp = RandomRange(0, 10)
                .SetDefSkill(System.Math.Truncate(.GetDefSkill(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(0, 10)
                .SetDevPlayer(System.Math.Truncate(.GetDevPlayer(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(0, 10)
                .SetOffSkill(System.Math.Truncate(.GetOffSkill(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(0, 10)
                .SetRecruiting(System.Math.Truncate(.GetRecruiting(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(0, 10)
                .SetScouting(System.Math.Truncate(.GetScouting(1) * (1 + iChamp / 100)), 2)
            ElseIf d = 2 Then
                iChamp = RandomRange(5, 15)
                .SetDefSkill(System.Math.Truncate(.GetDefSkill(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(5, 15)
                .SetDevPlayer(System.Math.Truncate(.GetDevPlayer(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(5, 15)
                .SetOffSkill(System.Math.Truncate(.GetOffSkill(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(5, 15)
                .SetRecruiting(System.Math.Truncate(.GetRecruiting(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(5, 15)
                .SetScouting(System.Math.Truncate(.GetScouting(1) * (1 + iChamp / 100)), 2)
            Else
                iChamp = RandomRange(0, 15)
                .SetDefSkill(System.Math.Truncate(.GetDefSkill(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(0, 15)
                .SetDevPlayer(System.Math.Truncate(.GetDevPlayer(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(0, 15)
                .SetOffSkill(System.Math.Truncate(.GetOffSkill(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(0, 15)
                .SetRecruiting(System.Math.Truncate(.GetRecruiting(1) * (1 + iChamp / 100)), 2)
                iChamp = RandomRange(0, 15)
                .SetScouting(System.Math.Truncate(.GetScouting(1) * (1 + iChamp / 100)), 2)
            End If
            If .GetDefSkill(2) > 100 Then .SetDefSkill(100, 2)
            If .GetDevPlayer(2) > 100 Then .SetDevPlayer(100, 2)
            If .GetOffSkill(2) > 100 Then .SetOffSkill(100, 2)
            If .GetRecruiting(2) > 100 Then .SetRecruiting(100, 2)
            If .GetScouting(2) > 100 Then .SetScouting(100, 2)
            For r = 1 To 50
                .SetPipeline(0, r)
            Next r
            .Rotation = RandomRange(2, 7)
            .ScoutPoints = 0
            .Sweet16s = 0
            .TeamID = 0
            iChamp = RandomRange(1, 100)
            If iChamp <= 1 Then
                .Temper = 10
            ElseIf iChamp <= 4 Then
                .Temper = 9
            ElseIf iChamp <= 10 Then
                .Temper = 8
            ElseIf iChamp <= 20 Then
                .Temper = 7
            ElseIf iChamp <= 40 Then
                .Temper = 6
            ElseIf iChamp <= 60 Then
                .Temper = 5
            ElseIf iChamp <= 75 Then
                .Temper = 4
            ElseIf iChamp <= 85 Then
                .Temper = 3
            ElseIf iChamp <= 95 Then
                .Temper = 2
            Else
                .Temper = 1
            End If
            .TransOff = 100 - .NormalOff
            .TwentyWinSeasons = 0
            .UniqueCID = League.TotalCIDs + 1
        End With
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/" & sFirstName & " " & sLastName & ".coa") = True Then Return Nothing
        CoachList.Add(tempCoach)
        League.TotalCIDs = League.TotalCIDs + 1
        FileSystem.FileCopy(My.Application.Info.DirectoryPath & "/app/data/user.db", My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/" & sFirstName & " " & sLastName & ".coa")
        coachstr = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/" & sFirstName & " " & sLastName & ".coa"
        g_ownerDB.Add(MyIndex, New SQLite(coachstr, True, False))
        webui.html("#ddcoachselect", getCoaches(), False)
        Return Nothing
    End Function

    Public Function loadHuman(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        'i1 - coach id

        'a1 - password
        'i1 - teamid
        Dim cid As Integer
        Dim returnObj As New Dictionary(Of String, Object)
        Dim s As String
        cid = getValueFromJSDataObject(jsonObj, "i1", Nothing)
        returnObj.Add("password", CoachList.Item(cid).GetCoachPassword)
        returnObj.Add("teamid", CoachList.Item(cid).TeamID)
        If CoachList.Item(cid).VactionMode = True Then
            s = "<button type = 'button' class='ui labeled fluid teal icon button' id='btnVacationModeOff'>"
            s &= "<i class='umbrella beach icon'></i>"
            s &= "Back From Vacation"
            s &= "</button>"
        Else
            s = "<button type = 'button' class='ui labeled fluid teal icon button' id='btnVacationModeOn'>"
            s &= "<i class='umbrella beach icon'></i>"
            s &= "Put On Vacation"
            s &= "</button>"
        End If
        g_webUI.html("#vacationmode", s, False)
        Return returnObj
    End Function

    Public Function loadUpdateHumanPW(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        'i1 - coach id
        's1 - new password
        Dim cid As Integer
        Dim newpw As String
        cid = getValueFromJSDataObject(jsonObj, "i1", Nothing)
        newpw = getValueFromJSDataObject(jsonObj, "s1", Nothing)
        CoachList.Item(cid).SetCoachPassword(newpw)
        Return Nothing
    End Function
    Public Function loadUpdateChangeTeam(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        'i1 - coach id
        'i2 - team id

        'a1 - ok
        'a2 - msg
        Dim cid As Integer
        Dim tid As Integer
        Dim ok As Boolean
        Dim msg As String
        Dim ictr As Integer
        Dim returnObj As New Dictionary(Of String, Object)
        cid = getValueFromJSDataObject(jsonObj, "i1", Nothing)
        tid = getValueFromJSDataObject(jsonObj, "i2", Nothing)
        If tid > 0 Then
            If CoachList.Item(cid).TeamID > 0 Then
                ok = False
                msg = CoachList.Item(cid).GetLastName & " is already the coach of " & TeamList.Item(CoachList.Item(cid).TeamID).GetSchoolName
            Else
                CoachList.Item(cid).TeamID = tid
                CoachList.Item(cid).ContractPerYear = CoachList.Item(TeamList.Item(tid).GetCoachID(1)).ContractPerYear
                CoachList.Item(cid).ContractYears = CoachList.Item(TeamList.Item(tid).GetCoachID(1)).ContractYears
                CoachList.Item(TeamList.Item(tid).GetCoachID(1)).TeamID = 0
                CoachList.Item(TeamList.Item(tid).GetCoachID(1)).ContractPerYear = 0
                CoachList.Item(TeamList.Item(tid).GetCoachID(1)).ContractYears = 0
                TeamList.Item(tid).SetCoachID(CoachList.Item(cid).CoachID, 1)
                TeamList.Item(tid).HumanOwned = True
                ok = True
                msg = CoachList.Item(cid).GetLastName & " has been assigned to  " & TeamList.Item(tid).GetSchoolName
            End If
        Else
            ok = False
            msg = "You did not select a team to assign this coach to!"
        End If
        returnObj.Add("ok", ok)
        returnObj.Add("msg", msg)
        Return returnObj
    End Function

    Public Function loadHumanOnVacation(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        'i1 - coach id
        Dim cid As Integer
        cid = getValueFromJSDataObject(jsonObj, "i1", Nothing)
        If CoachList.Item(cid).TeamID > 0 Then
            TeamList.Item(CoachList.Item(cid).TeamID).HumanOwned = False
        End If
        CoachList.Item(cid).IsHuman = False
        CoachList.Item(cid).VactionMode = True
        Return Nothing
    End Function

    Public Function loadHumanOffVacation(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        'i1 - coach id
        Dim cid As Integer
        cid = getValueFromJSDataObject(jsonObj, "i1", Nothing)
        If CoachList.Item(cid).TeamID > 0 Then
            TeamList.Item(CoachList.Item(cid).TeamID).HumanOwned = True
        End If
        CoachList.Item(cid).IsHuman = True
        CoachList.Item(cid).VactionMode = False
        Return Nothing
    End Function

    Public Function loadRemoveHuman(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        'i1 - coach id
        Dim cid As Integer
        cid = getValueFromJSDataObject(jsonObj, "i1", Nothing)
        If CoachList.Item(cid).TeamID > 0 Then
            TeamList.Item(CoachList.Item(cid).TeamID).HumanOwned = False
        End If
        CoachList.Item(cid).IsHuman = False
        CoachList.Item(cid).VactionMode = False
        CoachList.Item(cid).FireRating = 10
        webui.html("#ddcoachselect", getCoaches(), False)
        Return Nothing
    End Function

    Public Function loadMPExtras(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        'i1 - facilities publiclly owned
        'i2 - facilities publicly unowned
        'i3 - wellness budget for all teams
        Dim iOwnedFacilities As Integer
        Dim iUnownedFacilities As Integer
        Dim iFacilityBudget As Integer
        Dim ctr As Integer
        Dim totmoney As Integer
        Dim dSpendShare() As Double = New Double(3) {}
        Dim iFacRank() As Integer = New Integer(3) {}
        Dim bctr As Integer
        iOwnedFacilities = getValueFromJSDataObject(jsonObj, "i1", Nothing)
        iUnownedFacilities = getValueFromJSDataObject(jsonObj, "i2", Nothing)
        iFacilityBudget = getValueFromJSDataObject(jsonObj, "i3", Nothing)
        For ctr = 1 To TeamList.Count
            With TeamList.Item(ctr)
                If .HumanOwned = True Then
                    If iOwnedFacilities > -1 Then .Facilities = iOwnedFacilities
                Else
                    If iUnownedFacilities > -1 Then .Facilities = iUnownedFacilities
                End If
                If iFacilityBudget > 0 Then
                    'deduct wellness budget and set
                    totmoney = .FacTrainSpend + .FacAmenitySpend + .FacWellnessSpend
                    If totmoney > iFacilityBudget Then
                        dSpendShare(1) = .FacTrainSpend / totmoney
                        dSpendShare(2) = .FacAmenitySpend / totmoney
                        dSpendShare(3) = .FacWellnessSpend / totmoney
                        .FacTrainSpend = System.Math.Truncate(dSpendShare(1) * iFacilityBudget)
                        .FacWellnessSpend = System.Math.Truncate(dSpendShare(3) * iFacilityBudget)
                        .FacAmenitySpend = iFacilityBudget - .FacTrainSpend - .FacWellnessSpend
                        .CurrentBudget = .CurrentBudget + (totmoney - iFacilityBudget)
                    End If
                End If
            End With
        Next ctr
        If iFacilityBudget > 0 Then
            For bctr = 1 To TeamList.Count
                iFacRank(1) = 1
                iFacRank(2) = 1
                iFacRank(3) = 1
                For ctr = 1 To TeamList.Count
                    If bctr <> ctr Then
                        If TeamList.Item(ctr).FacTrainSpend > TeamList.Item(bctr).FacTrainSpend Then iFacRank(1) = iFacRank(1) + 1
                        If TeamList.Item(ctr).FacAmenitySpend > TeamList.Item(bctr).FacAmenitySpend Then iFacRank(2) = iFacRank(2) + 1
                        If TeamList.Item(ctr).FacWellnessSpend > TeamList.Item(bctr).FacWellnessSpend Then iFacRank(3) = iFacRank(3) + 1
                    End If
                    TeamList.Item(bctr).FacTrainRank = iFacRank(1)
                    TeamList.Item(bctr).FacAmenityRank = iFacRank(2)
                    TeamList.Item(bctr).FacWellnessRank = iFacRank(3)
                Next ctr
            Next bctr
        End If
        Return Nothing
    End Function

    Public Function loadHTML(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        'b1 - rtp
        'b2 - open rtp
        'b3 - owner rtp
        'b4 - short rtp
        'b5 - pnr rtp
        Dim s1 As Boolean
        Dim s2 As Boolean
        Dim s3 As Boolean
        Dim s4 As Boolean
        Dim s5 As Boolean
        s1 = getValueFromJSDataObject(jsonObj, "b1", Nothing)
        s2 = getValueFromJSDataObject(jsonObj, "b2", Nothing)
        s3 = getValueFromJSDataObject(jsonObj, "b3", Nothing)
        s4 = getValueFromJSDataObject(jsonObj, "b4", Nothing)
        s5 = getValueFromJSDataObject(jsonObj, "b5", Nothing)
        modHTMLReports.CreateWebPages(s1, s2, s3, s4, s5)
        League.LastHTML = League.GameDate
        Return Nothing
    End Function

    Public Function loadSwapTeams(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        'i1 - team 1
        'i2 - team 2

        'a1 - ok
        'a2 - msg
        Dim ok As Boolean
        Dim msg As String
        Dim returnObj As New Dictionary(Of String, Object)

        Dim t1 As Integer
        Dim t2 As Integer
        t1 = getValueFromJSDataObject(jsonObj, "i1", Nothing)
        t2 = getValueFromJSDataObject(jsonObj, "i2", Nothing)
        If t1 = t2 Then
            ok = False
            msg = "You cannot select the same team to swap"
        ElseIf t1 < 0 Or t2 < 0 Then
            ok = False
            msg = "You did not select two teams to swap"
        Else
            ok = True
            msg = "Swap successful"
            Dim T1Con As Integer = TeamList.Item(t1).ConferenceID
            Dim T2Con As Integer = TeamList.Item(t2).ConferenceID
            Dim T1Div As Integer = TeamList.Item(t1).DivisionID
            Dim T2Div As Integer = TeamList.Item(t2).DivisionID
            Dim cctr As Integer
            For cctr = 1 To ConferenceList.Item(T1Con).NumTeams
                If ConferenceList.Item(T1Con).GetTeams(cctr) = t1 Then
                    ConferenceList.Item(T1Con).SetTeams(t2, cctr)
                    cctr = ConferenceList.Item(T1Con).NumTeams
                End If
            Next cctr
            For cctr = 1 To ConferenceList.Item(T2Con).NumTeams
                If ConferenceList.Item(T2Con).GetTeams(cctr) = t2 Then
                    ConferenceList.Item(T2Con).SetTeams(t1, cctr)
                    cctr = ConferenceList.Item(T2Con).NumTeams
                End If
            Next cctr
            TeamList.Item(t1).ConferenceID = T2Con
            TeamList.Item(t2).ConferenceID = T1Con
            TeamList.Item(t1).DivisionID = T2Div
            TeamList.Item(t2).DivisionID = T1Div
        End If
        returnObj.Add("ok", ok)
        returnObj.Add("msg", msg)
        Return returnObj
    End Function

    Public Function loadEditCoach(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        webui.GoToPage("html/editcoach.html", True)
        Return Nothing
    End Function

    Public Function loadEditPlayer(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        webui.GoToPage("html/editplayer.html", True)
        Return Nothing
    End Function

    Public Function loadUpload(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        Dim ctr As Integer
        modMultiplayer.UploadGameFiles(League.GetSaveName & ".cbb", League.GetSaveName & ".cbb", 1)
        modMultiplayer.UploadGameFiles(League.GetSaveName & "\career.cbb", "career.cbb", 2)
        For ctr = 1 To CoachList.Count
            If CoachList.Item(ctr).IsHuman = True Then
                modMultiplayer.UploadGameFiles(League.GetSaveName & "\" & CoachList.Item(ctr).GetFirstName & " " & CoachList.Item(ctr).GetLastName & ".coa", CoachList.Item(ctr).GetFirstName & " " & CoachList.Item(ctr).GetLastName & ".coa", 3)
            End If
        Next ctr
        Return Nothing
    End Function

    Public Function loadDownload(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.

        'a1 - ok
        Dim ctr As Integer
        Dim returnObj As New Dictionary(Of String, Object)
        Dim newDB As String
        If League.GetFTPSite <> "none" Then
            modMultiplayer.DownloadFiles()
            modMultiplayer.DownloadGameFiles(3)
            g_ownerDB = Nothing
            g_ownerDB = New Dictionary(Of Short, ElectricUI.Au.DataAccess.SQLite)
            For ctr = 1 To CoachList.Count
                If CoachList.Item(ctr).IsHuman = True Then
                    newDB = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "/" & CoachList.Item(ctr).GetFirstName & " " & CoachList.Item(ctr).GetLastName & ".coa"
                    g_ownerDB.Add(CoachList.Item(ctr).CoachID, New SQLite(newDB, True, False))
                End If
            Next ctr
            returnObj.Add("ok", True)
        Else
            returnObj.Add("ok", False)
        End If
        Return returnObj
    End Function

    Public Function loadImportFiles(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        Dim pctr As Integer
        For pctr = 1 To TeamList.Count
            modMultiplayer.ReadAsstCoachBinary(TeamList.Item(pctr).TeamID)
            modMultiplayer.ReadTransfersBinary(TeamList.Item(pctr).TeamID)
            modMultiplayer.ReadBudgetBinary(TeamList.Item(pctr).TeamID)
            modMultiplayer.ReadTravelBinary(TeamList.Item(pctr).TeamID)
            modMultiplayer.ReadRosterBinary(TeamList.Item(pctr).TeamID)
            modMultiplayer.ReadMPSuggestionBinary(TeamList.Item(pctr).TeamID)
        Next pctr
        Return Nothing
    End Function

    Public Function loadExportDB(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        'a1 - msg
        'a2 - msg2
        Dim retval As New Dictionary(Of String, Object)
        Dim pSQLite As ElectricUI.Au.DataAccess.SQLite
        Dim params As New List(Of insertParameterSQLite)
        Dim ctr As Integer
        Dim r1 As Integer
        Dim r2 As Integer
        Dim sql As String
        If Dir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\DB\", FileAttribute.Directory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\DB\")
        End If
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\DB\" & League.GetSaveName & "edit.db") = True Then
            Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\DB\" & League.GetSaveName & "edit.db")
        End If

        FileSystem.FileCopy(My.Application.Info.DirectoryPath & "\app\data\editor.db", My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\DB\" & League.GetSaveName & "edit.db")
        pSQLite = New SQLite(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\DB\" & League.GetSaveName & "edit.db")
        For ctr = 1 To PlayerList.Count
            r1 = ModGlobals.GetRating(PlayerList.Item(ctr).PlayerID)
            r2 = ModGlobals.GetRatingPot(PlayerList.Item(ctr).PlayerID)
            If r1 > r2 Then r2 = r1
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite() With {.name = "@PlayerID", .value = PlayerList.Item(ctr).PlayerID})
            params.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = PlayerList.Item(ctr).TeamID})
            If PlayerList.Item(ctr).TeamID > 0 And PlayerList.Item(ctr).TeamID < 500 Then
                params.Add(New insertParameterSQLite() With {.name = "@Team", .value = TeamList.Item(PlayerList.Item(ctr).TeamID).GetTeamAbbrev})
            ElseIf PlayerList.Item(ctr).TeamID = 0 Then
                params.Add(New insertParameterSQLite() With {.name = "@Team", .value = "FA"})
            ElseIf PlayerList.Item(ctr).TeamID = 500 Then
                params.Add(New insertParameterSQLite() With {.name = "@Team", .value = "Draft"})
            Else
                params.Add(New insertParameterSQLite() With {.name = "@Team", .value = "FA"})
            End If
            params.Add(New insertParameterSQLite() With {.name = "@FirstName", .value = PlayerList.Item(ctr).GetFirstName})
            params.Add(New insertParameterSQLite() With {.name = "@LastName", .value = PlayerList.Item(ctr).GetLastName})
            params.Add(New insertParameterSQLite() With {.name = "@Country", .value = PlayerList.Item(ctr).Country})
            params.Add(New insertParameterSQLite() With {.name = "@Position", .value = PlayerList.Item(ctr).Position})
            params.Add(New insertParameterSQLite() With {.name = "@DepthPG", .value = PlayerList.Item(ctr).DepthPG})
            params.Add(New insertParameterSQLite() With {.name = "@DepthSG", .value = PlayerList.Item(ctr).DepthSG})
            params.Add(New insertParameterSQLite() With {.name = "@DepthSF", .value = PlayerList.Item(ctr).DepthSF})
            params.Add(New insertParameterSQLite() With {.name = "@DepthPF", .value = PlayerList.Item(ctr).DepthPF})
            params.Add(New insertParameterSQLite() With {.name = "@DepthC", .value = PlayerList.Item(ctr).DepthC})
            params.Add(New insertParameterSQLite() With {.name = "@Age", .value = PlayerList.Item(ctr).Age})
            params.Add(New insertParameterSQLite() With {.name = "@Experience", .value = PlayerList.Item(ctr).Experience})
            params.Add(New insertParameterSQLite() With {.name = "@JerseyNum", .value = PlayerList.Item(ctr).JerseyNum})
            params.Add(New insertParameterSQLite() With {.name = "@Feet", .value = Int(PlayerList.Item(ctr).Height / 12)})
            params.Add(New insertParameterSQLite() With {.name = "@Inches", .value = PlayerList.Item(ctr).Height - (Int(PlayerList.Item(ctr).Height / 12) * 12)})
            params.Add(New insertParameterSQLite() With {.name = "@Weight", .value = PlayerList.Item(ctr).Weight})
            params.Add(New insertParameterSQLite() With {.name = "@Redshirt", .value = PlayerList.Item(ctr).Redshirt})
            params.Add(New insertParameterSQLite() With {.name = "@RedshirtUsed", .value = PlayerList.Item(ctr).RedshirtUsed})
            params.Add(New insertParameterSQLite() With {.name = "@Scholarship", .value = PlayerList.Item(ctr).Scholarship})
            params.Add(New insertParameterSQLite() With {.name = "@HighSchool", .value = PlayerList.Item(ctr).GetHighSchool})
            params.Add(New insertParameterSQLite() With {.name = "@HomeTown", .value = PlayerList.Item(ctr).GetHomeTown})
            params.Add(New insertParameterSQLite() With {.name = "@HomeState", .value = PlayerList.Item(ctr).GetHomeState})
            params.Add(New insertParameterSQLite() With {.name = "@SAT", .value = PlayerList.Item(ctr).SAT})
            params.Add(New insertParameterSQLite() With {.name = "@GPA", .value = PlayerList.Item(ctr).GPA})
            params.Add(New insertParameterSQLite() With {.name = "@AttitudeC", .value = PlayerList.Item(ctr).AttitudeC})
            params.Add(New insertParameterSQLite() With {.name = "@AttitudeT", .value = PlayerList.Item(ctr).AttitudeT})
            params.Add(New insertParameterSQLite() With {.name = "@Consistency", .value = PlayerList.Item(ctr).Consistency})
            params.Add(New insertParameterSQLite() With {.name = "@PlayingTime", .value = PlayerList.Item(ctr).PlayingTime})
            params.Add(New insertParameterSQLite() With {.name = "@Personality", .value = PlayerList.Item(ctr).Personality})
            params.Add(New insertParameterSQLite() With {.name = "@Durability", .value = PlayerList.Item(ctr).Durability})
            params.Add(New insertParameterSQLite() With {.name = "@WorkEthic", .value = PlayerList.Item(ctr).WorkEthic})
            params.Add(New insertParameterSQLite() With {.name = "@Popularity", .value = PlayerList.Item(ctr).Popularity})
            params.Add(New insertParameterSQLite() With {.name = "@Dunk", .value = PlayerList.Item(ctr).PrefDunk})
            params.Add(New insertParameterSQLite() With {.name = "@Post", .value = PlayerList.Item(ctr).PrefPost})
            params.Add(New insertParameterSQLite() With {.name = "@Drive", .value = PlayerList.Item(ctr).PrefDrive})
            params.Add(New insertParameterSQLite() With {.name = "@Jumper", .value = PlayerList.Item(ctr).PrefJumper})
            params.Add(New insertParameterSQLite() With {.name = "@Three", .value = PlayerList.Item(ctr).PrefPerim})
            params.Add(New insertParameterSQLite() With {.name = "@FGJ", .value = PlayerList.Item(ctr).GetFGJ(1)})
            params.Add(New insertParameterSQLite() With {.name = "@FT", .value = PlayerList.Item(ctr).GetFT(1)})
            params.Add(New insertParameterSQLite() With {.name = "@FGI", .value = PlayerList.Item(ctr).GetFGI(1)})
            params.Add(New insertParameterSQLite() With {.name = "@FGD", .value = PlayerList.Item(ctr).GetFGD(1)})
            params.Add(New insertParameterSQLite() With {.name = "@FG3", .value = PlayerList.Item(ctr).GetFG3(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Scoring", .value = PlayerList.Item(ctr).GetScoring(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Passing", .value = PlayerList.Item(ctr).GetPassing(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Handling", .value = PlayerList.Item(ctr).GetHandling(1)})
            params.Add(New insertParameterSQLite() With {.name = "@OReb", .value = PlayerList.Item(ctr).GetOReb(1)})
            params.Add(New insertParameterSQLite() With {.name = "@DReb", .value = PlayerList.Item(ctr).GetDReb(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Block", .value = PlayerList.Item(ctr).GetBlock(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Steal", .value = PlayerList.Item(ctr).GetSteal(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Defender", .value = PlayerList.Item(ctr).GetDefender(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Discipline", .value = PlayerList.Item(ctr).GetDiscipline(1)})
            params.Add(New insertParameterSQLite() With {.name = "@DrawFoul", .value = PlayerList.Item(ctr).GetDrawFoul(1)})
            params.Add(New insertParameterSQLite() With {.name = "@BballIQ", .value = PlayerList.Item(ctr).GetBballIQ(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Endurance", .value = PlayerList.Item(ctr).Endurance})
            params.Add(New insertParameterSQLite() With {.name = "@Athletic", .value = PlayerList.Item(ctr).GetAthletic(1)})
            params.Add(New insertParameterSQLite() With {.name = "@FGJ_POT", .value = PlayerList.Item(ctr).GetFGJ(2)})
            params.Add(New insertParameterSQLite() With {.name = "@FT_POT", .value = PlayerList.Item(ctr).GetFT(2)})
            params.Add(New insertParameterSQLite() With {.name = "@FGI_POT", .value = PlayerList.Item(ctr).GetFGI(2)})
            params.Add(New insertParameterSQLite() With {.name = "@FGD_POT", .value = PlayerList.Item(ctr).GetFGD(2)})
            params.Add(New insertParameterSQLite() With {.name = "@FG3_POT", .value = PlayerList.Item(ctr).GetFG3(2)})
            params.Add(New insertParameterSQLite() With {.name = "@Scoring_POT", .value = PlayerList.Item(ctr).GetScoring(2)})
            params.Add(New insertParameterSQLite() With {.name = "@Passing_POT", .value = PlayerList.Item(ctr).GetPassing(2)})
            params.Add(New insertParameterSQLite() With {.name = "@Handling_POT", .value = PlayerList.Item(ctr).GetHandling(2)})
            params.Add(New insertParameterSQLite() With {.name = "@OReb_POT", .value = PlayerList.Item(ctr).GetOReb(2)})
            params.Add(New insertParameterSQLite() With {.name = "@DReb_POT", .value = PlayerList.Item(ctr).GetDReb(2)})
            params.Add(New insertParameterSQLite() With {.name = "@Block_POT", .value = PlayerList.Item(ctr).GetBlock(2)})
            params.Add(New insertParameterSQLite() With {.name = "@Steal_POT", .value = PlayerList.Item(ctr).GetSteal(2)})
            params.Add(New insertParameterSQLite() With {.name = "@Defender_POT", .value = PlayerList.Item(ctr).GetDefender(2)})
            params.Add(New insertParameterSQLite() With {.name = "@Discipline_POT", .value = PlayerList.Item(ctr).GetDiscipline(2)})
            params.Add(New insertParameterSQLite() With {.name = "@DrawFoul_POT", .value = PlayerList.Item(ctr).GetDrawFoul(2)})
            params.Add(New insertParameterSQLite() With {.name = "@BballIQ_POT", .value = PlayerList.Item(ctr).GetBballIQ(2)})
            params.Add(New insertParameterSQLite() With {.name = "@Athletic_POT", .value = PlayerList.Item(ctr).GetAthletic(2)})
            params.Add(New insertParameterSQLite() With {.name = "@TimeInjured", .value = PlayerList.Item(ctr).TimeInjured})
            params.Add(New insertParameterSQLite() With {.name = "@InjuryID", .value = PlayerList.Item(ctr).InjuryID})
            params.Add(New insertParameterSQLite() With {.name = "@Photo", .value = PlayerList.Item(ctr).GetPhoto})
            params.Add(New insertParameterSQLite() With {.name = "@CurrentStars", .value = r1 / 2})
            params.Add(New insertParameterSQLite() With {.name = "@PotentialStars", .value = r2 / 2})
            params.Add(New insertParameterSQLite() With {.name = "@Model", .value = PlayerList.Item(ctr).ModelNumber})
            sql = "INSERT INTO Players (PlayerID, TeamID, Team, FirstName, LastName, Country, Position, DepthPG, DepthSG, DepthSF, DepthPF, DepthC, Age, Experience, JerseyNum, Feet, Inches, Weight, Redshirt, RedshirtUsed, Scholarship, HighSchool, HomeTown, HomeState, SAT, GPA, AttitudeC, AttitudeT, Consistency, PlayingTime, Personality, Durability, WorkEthic, Popularity, Dunk, Post, Drive, Jumper, Three, FGJ, FT, FGI, FGD, FG3, Scoring, Passing, Handling, OReb, DReb, Block, Steal, Defender, Discipline, DrawFoul, BballIQ, Endurance, Athletic, FGJ_POT, FT_POT, FGI_POT, FGD_POT, FG3_POT, Scoring_POT, Passing_POT, Handling_POT, OReb_POT, DReb_POT, Block_POT, Steal_POT, Defender_POT, Discipline_POT, DrawFoul_POT, BballIQ_POT, Athletic_POT, TimeInjured, InjuryID, Photo, CurrentStars, PotentialStars, Model) VALUES (@PlayerID, @TeamID, @Team, @FirstName, @LastName, @Country, @Position, @DepthPG, @DepthSG, @DepthSF, @DepthPF, @DepthC, @Age, @Experience, @JerseyNum, @Feet, @Inches, @Weight, @Redshirt, @RedshirtUsed, @Scholarship, @HighSchool, @HomeTown, @HomeState, @SAT, @GPA, @AttitudeC, @AttitudeT, @Consistency, @PlayingTime, @Personality, @Durability, @WorkEthic, @Popularity, @Dunk, @Post, @Drive, @Jumper, @Three, @FGJ, @FT, @FGI, @FGD, @FG3, @Scoring, @Passing, @Handling, @OReb, @DReb, @Block, @Steal, @Defender, @Discipline, @DrawFoul, @BballIQ, @Endurance, @Athletic, @FGJ_POT, @FT_POT, @FGI_POT, @FGD_POT, @FG3_POT, @Scoring_POT, @Passing_POT, @Handling_POT, @OReb_POT, @DReb_POT, @Block_POT, @Steal_POT, @Defender_POT, @Discipline_POT, @DrawFoul_POT, @BballIQ_POT, @Athletic_POT, @TimeInjured, @InjuryID, @Photo, @CurrentStars, @PotentialStars, @Model)"
            pSQLite.preparedInsert(sql, params, Nothing)

        Next
        For ctr = 1 To CoachList.Count
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite() With {.name = "@CoachID", .value = CoachList.Item(ctr).CoachID})
            params.Add(New insertParameterSQLite() With {.name = "@FirstName", .value = CoachList.Item(ctr).GetFirstName})
            params.Add(New insertParameterSQLite() With {.name = "@LastName", .value = CoachList.Item(ctr).GetLastName})
            params.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = CoachList.Item(ctr).TeamID})
            params.Add(New insertParameterSQLite() With {.name = "@Level", .value = CoachList.Item(ctr).Level})
            params.Add(New insertParameterSQLite() With {.name = "@Age", .value = CoachList.Item(ctr).CoachAge})
            params.Add(New insertParameterSQLite() With {.name = "@Experience", .value = CoachList.Item(ctr).CoachExperience})
            params.Add(New insertParameterSQLite() With {.name = "@Wins", .value = CoachList.Item(ctr).CoachWins})
            params.Add(New insertParameterSQLite() With {.name = "@Losses", .value = CoachList.Item(ctr).CoachLosses})
            params.Add(New insertParameterSQLite() With {.name = "@CurrentRep", .value = CoachList.Item(ctr).CurrentRep})
            params.Add(New insertParameterSQLite() With {.name = "@HistoricalRep", .value = CoachList.Item(ctr).HistoricalRep})
            params.Add(New insertParameterSQLite() With {.name = "@Mentor", .value = CoachList.Item(ctr).Mentor})
            params.Add(New insertParameterSQLite() With {.name = "@ContractYears", .value = CoachList.Item(ctr).ContractYears})
            params.Add(New insertParameterSQLite() With {.name = "@ContractPer", .value = CoachList.Item(ctr).ContractPerYear})
            params.Add(New insertParameterSQLite() With {.name = "@MainDef", .value = CoachList.Item(ctr).MainDef})
            params.Add(New insertParameterSQLite() With {.name = "@MainPress", .value = CoachList.Item(ctr).MainPress})
            params.Add(New insertParameterSQLite() With {.name = "@FullCourtD", .value = CoachList.Item(ctr).FullCtD})
            params.Add(New insertParameterSQLite() With {.name = "@ZoneD", .value = CoachList.Item(ctr).ZoneD})
            params.Add(New insertParameterSQLite() With {.name = "@DefIntensity", .value = CoachList.Item(ctr).DefIntensity})
            params.Add(New insertParameterSQLite() With {.name = "@DefCrash", .value = CoachList.Item(ctr).CrashDefReb})
            params.Add(New insertParameterSQLite() With {.name = "@OffCrash", .value = CoachList.Item(ctr).CrashOffReb})
            params.Add(New insertParameterSQLite() With {.name = "@Rotation", .value = CoachList.Item(ctr).Rotation})
            params.Add(New insertParameterSQLite() With {.name = "@PlayerPref", .value = CoachList.Item(ctr).PlayerPref})
            params.Add(New insertParameterSQLite() With {.name = "@OffPace", .value = CoachList.Item(ctr).OffPace})
            params.Add(New insertParameterSQLite() With {.name = "@OffFreedom", .value = CoachList.Item(ctr).TransOff})
            params.Add(New insertParameterSQLite() With {.name = "@Temper", .value = CoachList.Item(ctr).Temper})
            params.Add(New insertParameterSQLite() With {.name = "@Ambition", .value = CoachList.Item(ctr).Ambition})
            params.Add(New insertParameterSQLite() With {.name = "@Academics", .value = CoachList.Item(ctr).Academics})
            params.Add(New insertParameterSQLite() With {.name = "@Integrity", .value = CoachList.Item(ctr).Integrity})
            params.Add(New insertParameterSQLite() With {.name = "@Discipline", .value = CoachList.Item(ctr).Discipline})
            params.Add(New insertParameterSQLite() With {.name = "@Goodwill", .value = CoachList.Item(ctr).FireRating})
            params.Add(New insertParameterSQLite() With {.name = "@Offense", .value = CoachList.Item(ctr).GetOffSkill(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Defense", .value = CoachList.Item(ctr).GetDefSkill(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Recruiting", .value = CoachList.Item(ctr).GetRecruiting(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Scouting", .value = CoachList.Item(ctr).GetScouting(1)})
            params.Add(New insertParameterSQLite() With {.name = "@DevPlayers", .value = CoachList.Item(ctr).GetDevPlayer(1)})
            params.Add(New insertParameterSQLite() With {.name = "@Offense_POT", .value = CoachList.Item(ctr).GetOffSkill(2)})
            params.Add(New insertParameterSQLite() With {.name = "@Defense_POT", .value = CoachList.Item(ctr).GetDefSkill(2)})
            params.Add(New insertParameterSQLite() With {.name = "@Recruiting_POT", .value = CoachList.Item(ctr).GetRecruiting(2)})
            params.Add(New insertParameterSQLite() With {.name = "@Scouting_POT", .value = CoachList.Item(ctr).GetScouting(2)})
            params.Add(New insertParameterSQLite() With {.name = "@DevPlayers_POT", .value = CoachList.Item(ctr).GetDevPlayer(2)})
            params.Add(New insertParameterSQLite() With {.name = "@ConfTourneyChamp", .value = CoachList.Item(ctr).ConfChamps})
            params.Add(New insertParameterSQLite() With {.name = "@MainTourneyAppear", .value = CoachList.Item(ctr).MainTournAppear})
            params.Add(New insertParameterSQLite() With {.name = "@SecondTourneyAppear", .value = CoachList.Item(ctr).SecondTournAppear})
            params.Add(New insertParameterSQLite() With {.name = "@ThirdTourneyAppear", .value = CoachList.Item(ctr).ThirdTournAppear})
            params.Add(New insertParameterSQLite() With {.name = "@FourthTourneyAppear", .value = CoachList.Item(ctr).FourthTournAppear})
            params.Add(New insertParameterSQLite() With {.name = "@Sweet16s", .value = CoachList.Item(ctr).Sweet16s})
            params.Add(New insertParameterSQLite() With {.name = "@Final4s", .value = CoachList.Item(ctr).Final4s})
            params.Add(New insertParameterSQLite() With {.name = "@MainTourneyChamps", .value = CoachList.Item(ctr).Championships})
            params.Add(New insertParameterSQLite() With {.name = "@SecondTourneyChamps", .value = CoachList.Item(ctr).SecondTournChamps})
            params.Add(New insertParameterSQLite() With {.name = "@ThirdTourneyChamps", .value = CoachList.Item(ctr).ThirdTournChamps})
            params.Add(New insertParameterSQLite() With {.name = "@FourthTourneyChamps", .value = CoachList.Item(ctr).FourthTournChamps})
            params.Add(New insertParameterSQLite() With {.name = "@TwentyWins", .value = CoachList.Item(ctr).TwentyWinSeasons})
            params.Add(New insertParameterSQLite() With {.name = "@ConfCOY", .value = CoachList.Item(ctr).ConfCOY})
            params.Add(New insertParameterSQLite() With {.name = "@NationalCOY", .value = CoachList.Item(ctr).NationalCOY})
            params.Add(New insertParameterSQLite() With {.name = "@AllConfPlayers", .value = CoachList.Item(ctr).AllConfPlayers})
            params.Add(New insertParameterSQLite() With {.name = "@AllAmericanPlayers", .value = CoachList.Item(ctr).AllAmericanPlayers})
            params.Add(New insertParameterSQLite() With {.name = "@NationalPOYs", .value = CoachList.Item(ctr).NationalPOYs})
            params.Add(New insertParameterSQLite() With {.name = "@ProPlayers", .value = CoachList.Item(ctr).DraftedPlayers})
            params.Add(New insertParameterSQLite() With {.name = "@Photo", .value = CoachList.Item(ctr).GetCoachPhoto})
            params.Add(New insertParameterSQLite() With {.name = "@Clothing", .value = CoachList.Item(ctr).CoachStyle})
            sql = "INSERT INTO Coaches (CoachID, FirstName, LastName, TeamID, Level, Age, Experience, Wins, Losses, CurrentRep, HistoricalRep, Mentor, ContractYears, ContractPer, MainDef, MainPress, FullCourtD, ZoneD, DefIntensity, DefCrash, OffCrash, Rotation, PlayerPref, OffPace, OffFreedom, Temper, Ambition, Academics, Integrity, Discipline, Goodwill, Offense, Defense, Recruiting, Scouting, DevPlayers, Offense_POT, Defense_POT, Recruiting_POT, Scouting_POT, DevPlayers_POT, ConfTourneyChamp, MainTourneyAppear, SecondTourneyAppear, ThirdTourneyAppear, FourthTourneyAppear, Sweet16s, Final4s, MainTourneyChamps, SecondTourneyChamps, ThirdTourneyChamps, FourthTourneyChamps, TwentyWins, ConfCOY, NationalCOY, AllConfPlayers, AllAmericanPlayers, NationalPOYs, ProPlayers, Photo, Clothing) VALUES (@CoachID, @FirstName, @LastName, @TeamID, @Level, @Age, @Experience, @Wins, @Losses, @CurrentRep, @HistoricalRep, @Mentor, @ContractYears, @ContractPer, @MainDef, @MainPress, @FullCourtD, @ZoneD, @DefIntensity, @DefCrash, @OffCrash, @Rotation, @PlayerPref, @OffPace, @OffFreedom, @Temper, @Ambition, @Academics, @Integrity, @Discipline, @Goodwill, @Offense, @Defense, @Recruiting, @Scouting, @DevPlayers, @Offense_POT, @Defense_POT, @Recruiting_POT, @Scouting_POT, @DevPlayers_POT, @ConfTourneyChamp, @MainTourneyAppear, @SecondTourneyAppear, @ThirdTourneyAppear, @FourthTourneyAppear, @Sweet16s, @Final4s, @MainTourneyChamps, @SecondTourneyChamps, @ThirdTourneyChamps, @FourthTourneyChamps, @TwentyWins, @ConfCOY, @NationalCOY, @AllConfPlayers, @AllAmericanPlayers, @NationalPOYs, @ProPlayers, @Photo, @Clothing)"
            pSQLite.preparedInsert(sql, params, Nothing)
        Next
        For ctr = 1 To TeamList.Count
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite() With {.name = "@TeamID", .value = TeamList.Item(ctr).TeamID})
            params.Add(New insertParameterSQLite() With {.name = "@SchoolName", .value = TeamList.Item(ctr).GetSchoolName})
            params.Add(New insertParameterSQLite() With {.name = "@MascotName", .value = TeamList.Item(ctr).GetMascotName})
            params.Add(New insertParameterSQLite() With {.name = "@Abbrev", .value = TeamList.Item(ctr).GetTeamAbbrev})
            params.Add(New insertParameterSQLite() With {.name = "@City", .value = TeamList.Item(ctr).GetCityName})
            params.Add(New insertParameterSQLite() With {.name = "@State", .value = TeamList.Item(ctr).GetState})
            params.Add(New insertParameterSQLite() With {.name = "@CurrentPrestige", .value = TeamList.Item(ctr).CurrentPrestige})
            params.Add(New insertParameterSQLite() With {.name = "@HistoricalPrestige", .value = TeamList.Item(ctr).HistoricalPrestige})
            params.Add(New insertParameterSQLite() With {.name = "@Arena", .value = TeamList.Item(ctr).GetArena})
            params.Add(New insertParameterSQLite() With {.name = "@Capacity", .value = TeamList.Item(ctr).Capacity})
            params.Add(New insertParameterSQLite() With {.name = "@Academics", .value = TeamList.Item(ctr).Academics})
            params.Add(New insertParameterSQLite() With {.name = "@Facilities", .value = TeamList.Item(ctr).Facilities})
            params.Add(New insertParameterSQLite() With {.name = "@TeamWins", .value = TeamList.Item(ctr).TeamWins})
            params.Add(New insertParameterSQLite() With {.name = "@TeamLosses", .value = TeamList.Item(ctr).TeamLosses})
            params.Add(New insertParameterSQLite() With {.name = "@TeamChampionships", .value = TeamList.Item(ctr).TeamChampionships})
            params.Add(New insertParameterSQLite() With {.name = "@TeamFinalFours", .value = TeamList.Item(ctr).TeamFinal4s})
            params.Add(New insertParameterSQLite() With {.name = "@TeamSweetSixteens", .value = TeamList.Item(ctr).TeamSweet16s})
            params.Add(New insertParameterSQLite() With {.name = "@TeamConfChamps", .value = TeamList.Item(ctr).TeamConfChamp})
            params.Add(New insertParameterSQLite() With {.name = "@TeamMainTournAppear", .value = TeamList.Item(ctr).TeamMainTournAppear})
            params.Add(New insertParameterSQLite() With {.name = "@TeamSecondTournAppear", .value = TeamList.Item(ctr).TeamSecondTournAppear})
            params.Add(New insertParameterSQLite() With {.name = "@TeamSecondTournChamps", .value = TeamList.Item(ctr).TeamSecondTournChamps})
            params.Add(New insertParameterSQLite() With {.name = "@TeamThirdTournAppear", .value = TeamList.Item(ctr).TeamThirdTournAppear})
            params.Add(New insertParameterSQLite() With {.name = "@TeamThirdTournChamps", .value = TeamList.Item(ctr).TeamThirdTournChamps})
            params.Add(New insertParameterSQLite() With {.name = "@TeamFourthTournAppear", .value = TeamList.Item(ctr).TeamFourthTournAppear})
            params.Add(New insertParameterSQLite() With {.name = "@TeamFourthTournChamps", .value = TeamList.Item(ctr).TeamFourthTournChamps})
            sql = "INSERT INTO Teams (TeamID, SchoolName, MascotName, Abbrev, City, State, CurrentPrestige, HistoricalPrestige, Arena, Capacity, Academics, Facilities, TeamWins, TeamLosses, TeamChampionships, TeamFinalFours, TeamSweetSixteens, TeamConfChamps, TeamMainTournAppear, TeamSecondTournAppear, TeamSecondTournChamps, TeamThirdTournAppear, TeamThirdTournChamps, TeamFourthTournAppear, TeamFourthTournChamps) VALUES (@TeamID, @SchoolName, @MascotName, @Abbrev, @City, @State, @CurrentPrestige, @HistoricalPrestige, @Arena, @Capacity, @Academics, @Facilities, @TeamWins, @TeamLosses, @TeamChampionships, @TeamFinalFours, @TeamSweetSixteens, @TeamConfChamps, @TeamMainTournAppear, @TeamSecondTournAppear, @TeamSecondTournChamps, @TeamThirdTournAppear, @TeamThirdTournChamps, @TeamFourthTournAppear, @TeamFourthTournChamps)"
            pSQLite.preparedInsert(sql, params, Nothing)
        Next
        pSQLite.Dispose()
        retval.Add("msg", "Your export is complete and can be found at " & My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\DB\" & League.GetSaveName & "edit.db")
        retval.Add("msg2", "WARNING: DO NOT ADD OR DELETE ENTRIES IF YOU PLAN ON IMPORTING YOUR CHANGES. Simply edit the info that is there or else your file will become corrupt. Also, do not edit the first ID column for any table - you may edit other IDs in the tables in order to reference the proper field of another table.")
        Return retval
    End Function

    Public Function loadImportDB(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        'This event is triggered when the user needs to update the data in the code.
        'Parameters:
        'jsonObj - an object that contains the passed data from JavaScript.
        'Returns:
        'Any information to be passed to JavaScript.
        Dim row As New List(Of Dictionary(Of String, Object))
        Dim retval As New Dictionary(Of String, Object)
        Dim bEditFileFound As Boolean
        Dim pSQLite As ElectricUI.Au.DataAccess.SQLite
        If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\DB\" & League.GetSaveName & "edit.db") = True Then
            bEditFileFound = True
        Else
            bEditFileFound = False
        End If
        If bEditFileFound = False Then
            retval.Add("msg", "Cannot find the file " & My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\DB\" & League.GetSaveName & "edit.db")
            retval.Add("ok", False)
            Return retval
        End If
        retval.Add("msg", "Your league data has been imported!")
        retval.Add("ok", True)

        pSQLite = New SQLite(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & "\DB\" & League.GetSaveName & "edit.db")
        Try
        row = pSQLite.loadDataListSQL("SELECT * FROM Players ORDER BY PlayerID")
        For Each r In row
            With PlayerList.Item(r.Item("PlayerID"))
                .PlayerID = r.Item("PlayerID")
                .SetFirstName(r.Item("FirstName"))
                .SetLastName(r.Item("LastName"))
                .Position = r.Item("Position")
                .DepthPG = r.Item("DepthPG")
                .DepthSG = r.Item("DepthSG")
                .DepthSF = r.Item("DepthSF")
                .DepthPF = r.Item("DepthPF")
                .DepthC = r.Item("DepthC")
                .Age = r.Item("Age")
                .Country = r.Item("Country")
                .Experience = r.Item("Experience")
                .JerseyNum = r.Item("JerseyNum")
                .Height = (r.Item("Feet") * 12) + r.Item("Inches")
                .SetDisplayHeight(r.Item("Feet") & "-" & r.Item("Inches"))
                .Weight = r.Item("Weight")
                .Redshirt = r.Item("Redshirt")
                .RedshirtUsed = r.Item("RedshirtUsed")
                .Scholarship = r.Item("Scholarship")
                .SetHighSchool(r.Item("HighSchool"))
                .SetHomeTown(r.Item("HomeTown"))
                .SetHomeState(r.Item("HomeState"))
                .SAT = r.Item("SAT")
                .GPA = r.Item("GPA")
                .AttitudeC = r.Item("AttitudeC")
                .AttitudeT = r.Item("AttitudeT")
                .Consistency = r.Item("Consistency")
                .PlayingTime = r.Item("PlayingTime")
                .Personality = r.Item("Personality")
                .Durability = r.Item("Durability")
                .WorkEthic = r.Item("WorkEthic")
                .Popularity = r.Item("Popularity")
                .PrefDunk = r.Item("Dunk")
                .PrefPost = r.Item("Post")
                .PrefDrive = r.Item("Drive")
                .PrefJumper = r.Item("Jumper")
                .PrefPerim = r.Item("Three")
                .SetFGJ(r.Item("FGJ"), 1)
                .SetFT(r.Item("FT"), 1)
                .SetFGI(r.Item("FGI"), 1)
                .SetFGD(r.Item("FGD"), 1)
                .SetFG3(r.Item("FG3"), 1)
                .SetScoring(r.Item("Scoring"), 1)
                .SetPassing(r.Item("Passing"), 1)
                .SetHandling(r.Item("Handling"), 1)
                .SetOReb(r.Item("OReb"), 1)
                .SetDReb(r.Item("DReb"), 1)
                .SetBlock(r.Item("Block"), 1)
                .SetSteal(r.Item("Steal"), 1)
                .SetDefender(r.Item("Defender"), 1)
                .SetDiscipline(r.Item("Discipline"), 1)
                .SetDrawFoul(r.Item("DrawFoul"), 1)
                .SetBballIQ(r.Item("BBallIQ"), 1)
                .Endurance = r.Item("Endurance")
                .SetAthletic(r.Item("Athletic"), 1)
                .SetFGJ(r.Item("FGJ_POT"), 2)
                .SetFT(r.Item("FT_POT"), 2)
                .SetFGI(r.Item("FGI_POT"), 2)
                .SetFGD(r.Item("FGD_POT"), 2)
                .SetFG3(r.Item("FG3_POT"), 2)
                .SetScoring(r.Item("Scoring_POT"), 2)
                .SetPassing(r.Item("Passing_POT"), 2)
                .SetHandling(r.Item("Handling_POT"), 2)
                .SetOReb(r.Item("OReb_POT"), 2)
                .SetDReb(r.Item("DReb_POT"), 2)
                .SetBlock(r.Item("Block_POT"), 2)
                .SetSteal(r.Item("Steal_POT"), 2)
                .SetDefender(r.Item("Defender_POT"), 2)
                .SetDiscipline(r.Item("Discipline_POT"), 2)
                .SetDrawFoul(r.Item("DrawFoul_POT"), 2)
                .SetBballIQ(r.Item("BBallIQ_POT"), 2)
                .SetAthletic(r.Item("Athletic_POT"), 2)
                If r.Item("Photo").substring(0, 4) = "fac/" Then
                    .SetPhoto(r.Item("Photo").substring(4))
                Else
                    .SetPhoto(r.Item("Photo"))
                End If
                .ModelNumber = r.Item("Model")
            End With
        Next
        row = pSQLite.loadDataListSQL("SELECT * FROM Coaches ORDER BY CoachID")
        For Each r In row
            With CoachList.Item(r.Item("CoachID"))
                .SetFirstName(r.Item("FirstName"))
                .SetLastName(r.Item("LastName"))
                .Level = r.Item("Level")
                .CoachAge = r.Item("Age")
                .CoachExperience = r.Item("Experience")
                .CoachWins = r.Item("Wins")
                .CoachLosses = r.Item("Losses")
                .CurrentRep = r.Item("CurrentRep")
                .HistoricalRep = r.Item("HistoricalRep")
                .Mentor = r.Item("Mentor")
                .ContractYears = r.Item("ContractYears")
                .ContractPerYear = r.Item("ContractPer")
                .MainDef = r.Item("MainDef")
                .MainPress = r.Item("MainPress")
                .FullCtD = r.Item("FullCourtD")
                .ZoneD = r.Item("ZoneD")
                .DefIntensity = r.Item("DefIntensity")
                .CrashDefReb = r.Item("DefCrash")
                .CrashOffReb = r.Item("OffCrash")
                .Rotation = r.Item("Rotation")
                .PlayerPref = r.Item("PlayerPref")
                .OffPace = r.Item("OffPace")
                .TransOff = r.Item("OffFreedom")
                .NormalOff = 100 - .TransOff
                .Temper = r.Item("Temper")
                .Ambition = r.Item("Ambition")
                .Academics = r.Item("Academics")
                .Integrity = r.Item("Integrity")
                .Discipline = r.Item("Discipline")
                .FireRating = r.Item("Goodwill")
                .SetOffSkill(r.Item("Offense"), 1)
                .SetDefSkill(r.Item("Defense"), 1)
                .SetRecruiting(r.Item("Recruiting"), 1)
                .SetScouting(r.Item("Scouting"), 1)
                .SetDevPlayer(r.Item("DevPlayers"), 1)
                .SetOffSkill(r.Item("Offense_POT"), 2)
                .SetDefSkill(r.Item("Defense_POT"), 2)
                .SetRecruiting(r.Item("Recruiting_POT"), 2)
                .SetScouting(r.Item("Scouting_POT"), 2)
                .SetDevPlayer(r.Item("DevPlayers_POT"), 2)
                .ConfChamps = r.Item("ConfTourneyChamp")
                .MainTournAppear = r.Item("MainTourneyAppear")
                .SecondTournAppear = r.Item("SecondTourneyAppear")
                .ThirdTournAppear = r.Item("ThirdTourneyAppear")
                .FourthTournAppear = r.Item("FourthTourneyAppear")
                .Sweet16s = r.Item("Sweet16s")
                .Final4s = r.Item("Final4s")
                .Championships = r.Item("MainTourneyChamps")
                .SecondTournChamps = r.Item("SecondTourneyChamps")
                .ThirdTournChamps = r.Item("ThirdTourneyChamps")
                .FourthTournChamps = r.Item("FourthTourneyChamps")
                .TwentyWinSeasons = r.Item("TwentyWins")
                .ConfCOY = r.Item("ConfCOY")
                .NationalCOY = r.Item("NationalCOY")
                .AllConfPlayers = r.Item("AllConfPlayers")
                .AllAmericanPlayers = r.Item("AllAmericanPlayers")
                .NationalPOYs = r.Item("NationalPOYs")
                .DraftedPlayers = r.Item("ProPlayers")
                .SetCoachPhoto(r.Item("Photo"))
                .CoachStyle = r.Item("Clothing")
            End With
        Next
        row = pSQLite.loadDataListSQL("SELECT * FROM Teams ORDER BY TeamID")
        For Each r In row
            With TeamList.Item(r.Item("TeamID"))
                .SetSchoolName(r.Item("SchoolName"))
                .SetMascotName(r.Item("MascotName"))
                .SetTeamAbbrev(r.Item("Abbrev"))
                .SetCityName(r.Item("City"))
                .SetState(r.Item("State"))
                .CurrentPrestige = r.Item("CurrentPrestige")
                .HistoricalPrestige = r.Item("HistoricalPrestige")
                .SetArena(r.Item("Arena"))
                .Capacity = r.Item("Capacity")
                .Academics = r.Item("Academics")
                .Facilities = r.Item("Facilities")
                .TeamWins = r.Item("TeamWins")
                .TeamLosses = r.Item("TeamLosses")
                .TeamChampionships = r.Item("TeamChampionships")
                .TeamFinal4s = r.Item("TeamFinalFours")
                .TeamSweet16s = r.Item("TeamSweetSixteens")
                .TeamConfChamp = r.Item("TeamConfChamps")
                .TeamMainTournAppear = r.Item("TeamMainTournAppear")
                .TeamSecondTournAppear = r.Item("TeamSecondTournAppear")
                .TeamSecondTournChamps = r.Item("TeamSecondTournChamps")
                .TeamThirdTournAppear = r.Item("TeamThirdTournAppear")
                .TeamThirdTournChamps = r.Item("TeamThirdTournChamps")
                .TeamFourthTournAppear = r.Item("TeamFourthTournAppear")
                .TeamFourthTournChamps = r.Item("TeamFourthTournChamps")
            End With
        Next
        Finally
            pSQLite.Dispose()
        End Try
        Return retval
    End Function

End Class
