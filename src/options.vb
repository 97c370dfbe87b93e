' Runs the options page of the web UI. On load it marks itself as the active form and fills the
' header with the league name, an optional logo and today's date. loadPageItems sends the current
' League settings to the page and builds the tournament dropdown. The setter calls each read one
' value from the page's data object and write it straight to a League property. Editing a
' tournament depends on call order: loadCheckTournament or loadChangeLogo puts a logo file name in
' sLogo, and loadAcceptEditTournament later stores that field as the tournament's logo.
Imports System.IO
Imports ElectricUI
Imports System.Text
Imports EVVITO.ModGlobals
Imports ElectricUI.WebUI

Public Class options
    Inherits BasePageHandler
    Implements ICustomPageBackground

    'You must override these two functions so 
    'that the WebUI can find your background image on the hard drive.
    Private sLogo As String
    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        ' The previous active form is saved before this page claims the slot. Swapping the two
        ' lines would store "Options" as the last form.
        sLastForm = sActiveForm
        sActiveForm = "Options"

    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub

    ' This method is called once the ActionPane formObject has loaded all of its 
    ' HTML design file(s).
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As Specialized.NameValueCollection)
        Dim sLeagueName As String = League.GetLeagueName
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) Then
            webui.setCenterWindowRegion($"<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/{League.GetLeagueLogoPath}> {sLeagueName}")
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If
        Dim today As String = GetToday()
        webui.setRightWindowRegion(today)
    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    End Sub
    ''' <summary>
    ''' Return the background to display beneath this page.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function GetBackgroundURL() As String
        Return "app://backgrounds/bg.png"
    End Function
    ''' <summary>
    ''' The dictionary keys are the names the page script reads back. As side effects, this also
    ''' rebuilds the tournament dropdown HTML and shows the league banner.
    ''' </summary>
    Public Function loadPageItems(webui As WebUI, jsonObj As Object)
        Dim jsonDict = New Dictionary(Of String, Object)
        jsonDict.Add("injurystop", League.StopOnInjury)
        jsonDict.Add("emailstop", League.StopOnEmail)
        jsonDict.Add("autosim", League.AutoSim)
        jsonDict.Add("priorday", League.ShowPriorSimDay)
        jsonDict.Add("simstyle", League.SimStyle)
        jsonDict.Add("autosave", League.AutoSave)
        jsonDict.Add("gamelogs", League.MakeGameLogs)
        jsonDict.Add("autodepth", League.AutoDepth)
        jsonDict.Add("automanage", League.AutoManage)
        jsonDict.Add("autooffseason", League.AutoOffseason)
        jsonDict.Add("jobpressure", League.JobPressure)
        jsonDict.Add("recruitdiff", League.RecruitingDifficulty)
        jsonDict.Add("injuryfactor", League.InjuryFactor)
        jsonDict.Add("maxreqyears", League.MaxReqYears)
        jsonDict.Add("leaveearlylevel", League.LeaveEarlyLevel)
        jsonDict.Add("tickerlevel", League.TickerDisplay)
        jsonDict.Add("confmove", League.AllowConfMove)
        jsonDict.Add("transferportal", League.UseTransferPortal)
        jsonDict.Add("linkedleague", League.IsLinkedLeague)
        ' The three stage labels (16, 8 and 4 teams left) are the same values loadAcceptEditStages
        ' writes through s1, s2 and s3.
        jsonDict.Add("t16round", League.GetMainTourn16)
        jsonDict.Add("t8round", League.GetMainTourn8)
        jsonDict.Add("t4round", League.GetMainTourn4)
        webui.html("#ddtournamentselect", getTournaments(), False)
        ShowLeagueBanner(0, "Options")
        Return jsonDict
    End Function
    Private Function getTournaments()
        Dim sb As New StringBuilder
        ' Tournaments are numbered 1 to 19. Each dropdown item's data-value is its index, which
        ' the page sends back as "tourney". For example, picking the third item passes 3 to
        ' loadCheckTournament and loadAcceptEditTournament.
        For i = 1 To 19
            sb.Append($"<div Class='item' data-value='{i}'>{League.GetTournName(i)}</div>")
        Next i
        Return sb.ToString
    End Function
    Public Function loadUpdateInjuryStop(webui As WebUI, jsonObj As Object)
        ' Toggle setters all read the key "bVal", and the value is converted implicitly to
        ' Boolean.
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.StopOnInjury = bVal
        Return Nothing
    End Function
    Public Function loadUpdateEmailStop(webui As WebUI, jsonObj As Object)
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.StopOnEmail = bVal
        Return Nothing
    End Function
    Public Function loadUpdatePriorDay(webui As WebUI, jsonObj As Object)
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.ShowPriorSimDay = bVal
        Return Nothing
    End Function
    Public Function loadUpdateAutoSim(webui As WebUI, jsonObj As Object)
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.AutoSim = bVal
        Return Nothing
    End Function
    Public Function loadUpdateSimStyle(webui As WebUI, jsonObj As Object)
        ' SimStyle is the only integer setter that reads the generic "iVal" key. The other level
        ' setters below use their own named keys.
        Dim iVal As Integer = getValueFromJSDataObject(jsonObj, "iVal")
        League.SimStyle = iVal
        Return Nothing
    End Function
    Public Function loadUpdateAutoSave(webui As WebUI, jsonObj As Object)
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.AutoSave = bVal
        Return Nothing
    End Function
    Public Function loadUpdateGameLogs(webui As WebUI, jsonObj As Object)
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.MakeGameLogs = bVal
        Return Nothing
    End Function
    Public Function loadUpdateLinked(webui As WebUI, jsonObj As Object)
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.IsLinkedLeague = bVal
        Return Nothing
    End Function
    Public Function loadConfMove(webui As WebUI, jsonObj As Object)
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.AllowConfMove = bVal
        Return Nothing
    End Function
    Public Function loadUpdateAutoDepth(webui As WebUI, jsonObj As Object)
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.AutoDepth = bVal
        Return Nothing
    End Function
    Public Function loadTransferPortal(webui As WebUI, jsonObj As Object)
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.UseTransferPortal = bVal
        Return Nothing
    End Function
    Public Function loadUpdateAutoManage(webui As WebUI, jsonObj As Object)
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.AutoManage = bVal
        Return Nothing
    End Function
    Public Function loadUpdateAutoOffseason(webui As WebUI, jsonObj As Object)
        Dim bVal As Boolean = getValueFromJSDataObject(jsonObj, "bVal")
        League.AutoOffseason = bVal
        Return Nothing
    End Function
    Public Function loadUpdateInjuryFactor(webui As WebUI, jsonObj As Object)
        Dim iVal As Integer = getValueFromJSDataObject(jsonObj, "injuryfactor")
        League.InjuryFactor = iVal
        Return Nothing
    End Function
    Public Function loadUpdateJobPressure(webui As WebUI, jsonObj As Object)
        Dim iVal As Integer = getValueFromJSDataObject(jsonObj, "jobpressure")
        League.JobPressure = iVal
        Return Nothing
    End Function
    Public Function loadUpdateRecruitDiff(webui As WebUI, jsonObj As Object)
        Dim iVal As Integer = getValueFromJSDataObject(jsonObj, "recruitdiff")
        League.RecruitingDifficulty = iVal
        Return Nothing
    End Function
    Public Function loadUpdateMaxReqYears(webui As WebUI, jsonObj As Object)
        ' The incoming keys "maxreqfactor", "leaveearlyfactor" and "tickerfactor" differ from the
        ' keys loadPageItems sends for the same settings ("maxreqyears", "leaveearlylevel",
        ' "tickerlevel"). The page script has to use both sets of names.
        Dim iVal As Integer = getValueFromJSDataObject(jsonObj, "maxreqfactor")
        League.MaxReqYears = iVal
        Return Nothing
    End Function
    Public Function loadUpdateLeaveEarly(webui As WebUI, jsonObj As Object)
        Dim iVal As Integer = getValueFromJSDataObject(jsonObj, "leaveearlyfactor")
        League.LeaveEarlyLevel = iVal
        Return Nothing
    End Function
    Public Function loadUpdateTicker(webui As WebUI, jsonObj As Object)
        Dim iVal As Integer = getValueFromJSDataObject(jsonObj, "tickerfactor")
        League.TickerDisplay = iVal
        Return Nothing
    End Function
    Public Function loadCheckTournament(webui As WebUI, jsonObj As Object)
        Dim jsonDict = New Dictionary(Of String, Object)
        ' The dropdown is rebuilt here as well, so it reflects any names saved since the page
        ' loaded.
        webui.html("#ddtournamentselect", getTournaments(), False)
        Dim iVal As Integer = getValueFromJSDataObject(jsonObj, "tourney")
        ' Loading the stored logo first means that accepting an edit without picking a new file
        ' keeps the tournament's current logo.
        sLogo = League.GetTournLogo(iVal)
        ' The lock state goes back to the page as "locked", true or false, for the chosen
        ' tournament.
        If League.GetTournLocked(iVal) Then jsonDict.Add("locked", True) Else jsonDict.Add("locked", False)
        Return jsonDict
    End Function
    Public Function loadChangeLogo(webui As WebUI, jsonObj As Object)
        Dim sFileName As String = ""
        ' The file dialog is shown through runOnUIThread. Only SafeFileName, the name without its
        ' folder, is kept, so the chosen file is expected to sit in the assn logo folder that both
        ' logo paths use. Cancelling leaves sLogo as it was.
        webui.runOnUIThread(Sub()
                                Using FD As New OpenFileDialog
                                FD.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\logos\assn\"
                                FD.Title = "Available Files"
                                FD.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"
                                If FD.ShowDialog() <> DialogResult.Cancel Then
                                    sFileName = FD.SafeFileName
                                    sLogo = sFileName
                                End If
                                End Using
                            End Sub)

        Return Nothing
    End Function
    Public Function loadAcceptEditTournament(webui As WebUI, jsonObj As Object)
        Dim sText As String = getValueFromJSDataObject(jsonObj, "s1")
        Dim iVal As Integer = getValueFromJSDataObject(jsonObj, "tourney")
        ' The name comes from the page, but the logo comes from the shared sLogo field set by the
        ' earlier check or pick. The dropdown is then rebuilt so the new name appears.
        League.SetTournName(sText, iVal)
        League.SetTournLogo(sLogo, iVal)
        webui.html("#ddtournamentselect", getTournaments(), False)
        Return Nothing
    End Function
    Public Function loadAcceptEditStages(webui As WebUI, jsonObj As Object)
        Dim s1 As String = getValueFromJSDataObject(jsonObj, "s1")
        Dim s2 As String = getValueFromJSDataObject(jsonObj, "s2")
        Dim s3 As String = getValueFromJSDataObject(jsonObj, "s3")
        ' s1, s2 and s3 are the labels for the 16, 8 and 4 team rounds, in that order. They match
        ' the t16round, t8round and t4round values in loadPageItems.
        League.SetMainTourn16(s1)
        League.SetMainTourn8(s2)
        League.SetMainTourn4(s3)
        Return Nothing
    End Function

End Class
