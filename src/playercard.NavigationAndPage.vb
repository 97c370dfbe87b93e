' Lets the user step through player cards and edits a team's practice time. The playercard part
' walks a 1-based CardOrder list of player IDs, up to 1800 slots with a zero ending the list. Each
' move sets g_SelectedPID, calls ShowPlayerCard, and then runs vbDisplayNewPlayerCard on the page.
' The practice handler sets the window title and caches a team colour. returnItems sends the
' practice sets to the page, and loadSaveChanges writes the page's values back into the same sets.
Option Explicit On
Option Strict Off
Imports EVVITO.ModGlobals
Imports System.Data.SQLite
Imports System.Text.Encoding
Imports Microsoft.VisualBasic.ControlChars
Imports ElectricUI
Imports Steamworks
Partial Public Class playercard
    Implements ElectricUI.IPageModal

    ''' <summary>
    ''' Moves back one card. From slot 1 it wraps to the last filled slot. It returns Nothing, as do
    ''' the other functions here that are not typed.
    ''' </summary>
    Function ShowLastPlayer()
        Dim LoopStart As Integer
        If CardLocation > 1 Then
            CardLocation = CardLocation - 1
            g_SelectedPID = CardOrder(CardLocation)
            Call ShowPlayerCard()
            g_webUI.executeJavaScript("vbDisplayNewPlayerCard()")
        Else
            ' Finds the first zero slot. For example, if slots 1 to 3 are filled and slot 4 is 0,
            ' CardLocation becomes 3. Setting LoopStart to 1800 ends the loop after that pass. If
            ' every slot is filled, the ElseIf picks slot 1800.
            For LoopStart = 1 To 1800
                If CardOrder(LoopStart) = 0 Then
                    CardLocation = LoopStart - 1
                    LoopStart = 1800
                ElseIf LoopStart = 1800 Then
                    CardLocation = 1800
                End If
            Next
            g_SelectedPID = CardOrder(CardLocation)
            Call ShowPlayerCard()
            g_webUI.executeJavaScript("vbDisplayNewPlayerCard()")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves forward one card. It wraps to slot 1 at slot 1800 or when the next slot is 0. The 1800
    ''' test comes first, so CardOrder(1801) is never read.
    ''' </summary>
    Function ShowNextPlayer()
        If CardLocation = 1800 Then
            CardLocation = 1
            g_SelectedPID = CardOrder(CardLocation)
            Call ShowPlayerCard()
            g_webUI.executeJavaScript("vbDisplayNewPlayerCard()")
        ElseIf CardOrder(CardLocation + 1) > 0 Then
            CardLocation = CardLocation + 1
            g_SelectedPID = CardOrder(CardLocation)
            Call ShowPlayerCard()
            g_webUI.executeJavaScript("vbDisplayNewPlayerCard()")
        Else
            CardLocation = 1
            g_SelectedPID = CardOrder(CardLocation)
            Call ShowPlayerCard()
            g_webUI.executeJavaScript("vbDisplayNewPlayerCard()")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Puts the retract button with a left caret into #dualbutton. Because this replaces the
    ''' container's content, only one of btnretractstats and btnexpandstats exists at a time.
    ''' </summary>
    Function HideExpandButton()
        Dim card As String = "<button type='button' class='ui icon button' id='btnretractstats'>"
        card &= "<i class='caret square left icon'></i>"
        card &= "</button>"
        g_webUI.html("#dualbutton", card & "", False)
        Return Nothing
    End Function

    ''' <summary>
    ''' The counterpart of HideExpandButton: it puts the expand button with a right caret into the
    ''' same container.
    ''' </summary>
    Function ShowExpandButton()
        Dim card As String = "<button type='button' class='ui icon button' id='btnexpandstats'>"
        card &= "<i class='caret square right icon'></i>"
        card &= "</button>"
        g_webUI.html("#dualbutton", card & "", False)
        Return Nothing
    End Function


End Class

Partial Public Class practice
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground
    ''' <summary>
    ''' Cached HTML colour of the loaded team. It stays empty until OnLoadEnd or returnItems fills
    ''' it, and is then kept for as long as the handler lives.
    ''' </summary>
    Dim sColor As String

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        ' Saves the previous form name before marking Practice as active.
        sLastForm = sActiveForm
        sActiveForm = "Practice"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim title As String
        title = League.GetLeagueName()
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & title)
        Else
            webui.setCenterWindowRegion(title)
        End If
        Dim Today As String = GetToday()
        webui.setRightWindowRegion(Today)
        ' Converts the team's OLE PrimeColor to HTML hex. If no team is loaded, it uses black.
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            If League.TeamLoaded > 0 Then
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If
    End Sub

    Public Overrides Sub CloseDown(ByVal webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)
    End Sub

    Public Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    Function returnItems(ByVal webui As WebUI, ByVal jsonObj As Object)
        Dim Data As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        If sColor = "" Or sColor = " " Or sColor = Nothing Then
            If League.TeamLoaded > 0 Then
                sColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(TeamList.Item(League.TeamLoaded).PrimeColor))
            Else
                sColor = "#000000"
            End If
        End If
        Dim iCount As Integer
        Dim iTotal As Integer = 100
        ' Sends "N" only when UserLoaded is positive and matches neither coach ID 1 nor the coach
        ' that GetAssignedCoach(3) names.
        If UserLoaded <> TeamList.Item(League.TeamLoaded).GetCoachID(1) And UserLoaded <> TeamList.Item(League.TeamLoaded).GetCoachID(TeamList.Item(League.TeamLoaded).GetAssignedCoach(3)) And UserLoaded > 0 Then
            Data.Add("ishuman", "N")
        Else
            Data.Add("ishuman", "Y")
        End If
        ' off1 to off10 come from practice sets 1 to 10, and def1 to def10 from sets 11 to 20.
        ' Only offense labels 1 to 7 are written. iTotal is 100 minus all twenty sets: if they sum
        ' to 60, 40% is shown.
        For iCount = 1 To 10
            Data.Add("off" & iCount, TeamList.Item(League.TeamLoaded).GetPracticeSet(iCount))
            If iCount <= 7 Then
                webui.html("#off" & iCount, TeamList.Item(League.TeamLoaded).GetOffenseSets(iCount) & "%", False)
            End If
            Data.Add("def" & iCount, TeamList.Item(League.TeamLoaded).GetPracticeSet(iCount + 10))
            webui.html("#def" & iCount, TeamList.Item(League.TeamLoaded).GetDefenseSets(iCount) & "%", False)
            iTotal = iTotal - TeamList.Item(League.TeamLoaded).GetPracticeSet(iCount) - TeamList.Item(League.TeamLoaded).GetPracticeSet(iCount + 10)
        Next
        ' The panel background is the team colour lightened by 0.15. The value div gets the id
        ' timeleft, which loadUpdateTime later rewrites.
        Dim card As String = "<div class='ui column' style='width:486px; height:190px; border-radius: 10px; margin:-14px; background-color: " & LightenColor(sColor, 0.15) & "'>"
        card &= "<div class='ui massive inverted statistic' style='margin-left:130px; margin-top:35px'>"
        card &= "<div class='value' id='timeleft'>"
        card &= iTotal & "%"
        card &= "</div>"
        card &= "<div class='label'>"
        card &= "PRACTICE TIME REMAINING"
        card &= "</div>"
        card &= "</div>"
        card &= "</div>"
        webui.html("#practicetime", card & "", False)
        Data.Add("color", sColor)
        Return Data
    End Function

    Public Function loadUpdateTime(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        ' The page sends the total it has allotted, and 100 minus it is shown. For example, 85
        ' gives 15%.
        Dim iTotal As Integer = HelperLib.getValueFromJSDataObject(jsonObj, "iTotal", Nothing)
        webui.html("#timeleft", 100 - iTotal & "%", False)
        Return Nothing
    End Function

    Public Function loadSaveChanges(ByVal webui As WebUI, jsonObj As Object) As Object
        ' The arrays span indices 0 to 10, and index 0 is left unused.
        Dim Offense(10) As Integer
        Dim Defense(10) As Integer
        Dim iCount As Integer
        For iCount = 1 To 10
            Offense(iCount) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "off" & iCount, Nothing))
            Defense(iCount) = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "def" & iCount, Nothing))
        Next
        For iCount = 1 To 10
            ' Yields once, halfway through the writes.
            If iCount = 5 Then PSDoevents()
            ' Offense goes into set n and defense into set n+10, the same layout that returnItems
            ' reads.
            TeamList.Item(League.TeamLoaded).SetPracticeSet(Offense(iCount), iCount)
            TeamList.Item(League.TeamLoaded).SetPracticeSet(Defense(iCount), iCount + 10)
        Next
        Return Nothing
    End Function
End Class
