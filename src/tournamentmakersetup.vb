' Runs the setup screen where a seeded tournament bracket is built from a saved league and written
' to its own tournament database file. The usual path starts with loadPickLg, which picks the
' league save. loadCreateTM then copies the template database and calls SetupTournament to load
' that league and draw the controls. loadAutoFill, loadSetSeed and loadResetTM change the seed
' state, and ShowingBracket and LoadingTeams redraw it. loadMakeTM writes the seeds and empty game
' rows into the file. iSeeds, sSeedTeam and bTeamUsed are shared by all of these and are always
' updated together, so a placed team is shown in the bracket and left out of the team list.
Imports ElectricUI
Imports System.Text
Imports ElectricUI.Au.DataAccess
Imports System.IO
Imports System.Xml.Serialization
Public Class tournamentmakersetup
Inherits BasePageHandler
Implements ICustomPageBackground

    ''' <summary>
    ''' Full path of the tournament file, set by loadLoadTM when it opens one and by loadMakeTM when
    ''' it writes one.
    ''' </summary>
    Dim sFile As String
    ''' <summary>
    ''' Tournament file name without the .trn extension, as typed by the user. loadMakeTM rebuilds
    ''' the file path from it, so loadCreateTM must have run first.
    ''' </summary>
    Dim sSave As String
    ''' <summary>
    ''' Bracket size taken from the page. SetupTournament handles 64 and 32 specially, loadAutoFill
    ''' places this many teams, and loadMakeTM checks iTeams / 16 regions for empty seeds.
    ''' OnLoadStart resets it to 0.
    ''' </summary>
    Dim iTeams As Integer
    ''' <summary>
    ''' Bare file name of the chosen league save. It is shown on the page, stored in the FileName
    ''' table, and later joined to the saves folder by loadLoadTM.
    ''' </summary>
    Dim sLgChosen As String
    ''' <summary>
    ''' Full path of the chosen league save, which SetupTournament passes to LoadGameBinary.
    ''' </summary>
    Dim strFileName As String
    ''' <summary>
    ''' Indexed by team position from 1 to 363, with index 0 unused. A True entry means the team
    ''' holds a seed, so LoadingTeams leaves it off the dropdown and loadAutoFill will not draw it
    ''' again.
    ''' </summary>
    Dim bTeamUsed(363) As Boolean
    ''' <summary>
    ''' Team index for each region (1-4) and seed (1-16), where 0 means the slot is empty. Row and
    ''' column 0 are unused.
    ''' </summary>
    Dim iSeeds(4, 16) As Integer
    ''' <summary>
    ''' School name for each slot, kept in step with iSeeds so ShowingBracket can print names
    ''' without going back to TeamList.
    ''' </summary>
    Dim sSeedTeam(4, 16) As String
    ''' <summary>
    ''' LoadingTeams appends one value/description pair per listed team each time it runs.
    ''' </summary>
    Dim Team_Array As New ArrayList()
    Dim Hjerseys(3) As String
    Dim Ajerseys(3) As String
    Dim sHomeLogo As String
    Dim sAwayLogo As String
    Dim sHome As String
    Dim sAway As String
    Dim iHome As Integer
    Dim iAway As Integer
    Dim iHomeSeed As Integer
    Dim iAwaySeed As Integer
    Dim iGameNumber As Integer


    ''' <summary>
    ''' Clears the league choice and the bracket size, so a fresh visit starts at size 0 with no
    ''' league until the user picks one.
    ''' </summary>
    Public Overrides Sub OnLoadStart(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        sLgChosen = ""
        iTeams = 0
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(webui As ElectricUI.WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        webui.setCenterWindowRegion("")
    End Sub

    Public Overrides Sub CloseDown(webui As ElectricUI.WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As ElectricUI.WebUI, ByRef cancel As Boolean)
    End Sub

    ''' <summary>
    ''' Gives this page a fixed background image from the app's own resource scheme.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function

    ''' <summary>
    ''' Called from loadCreateTM after the template copy. CleanStructure runs before LoadGameBinary
    ''' so TeamList holds only the league from strFileName, which must be loaded before the loops
    ''' below count it.
    ''' </summary>
    Private Sub SetupTournament()
        Dim html As String
        Dim htmlBuild As StringBuilder = New StringBuilder()

        CleanStructure()

        LoadGameBinary(strFileName)

        ' Each of the three blocks below writes one button's markup into its slot at the top of
        ' the page.
        html = "<button type='button' class='ui labeled icon fluid green button' id='btnCreateTournament'>"
        html = html + "<i class='save right icon'></i>"
        html = html + "Save Bracket"
        html = html + "</button>"
        g_webUI.html("#topbutton1", html & "", False)

        html = "<button type='button' class='ui labeled icon fluid red button' id='btnCancelTournament'>"
        html = html + "<i class='times right icon'></i>"
        html = html + "Cancel Tournament"
        html = html + "</button>"
        g_webUI.html("#topbutton2", html & "", False)

        html = "<button type='button' class='ui labeled icon fluid ddscb-blue button' id='btnRandomTeams'>"
        html = html + "<i class='random right icon'></i>"
        html = html + "Auto-Fill Bracket"
        html = html + "</button>"
        g_webUI.html("#topbutton3", html & "", False)

        ' Clears the flag for every loaded team. The league must have no more than 363 teams to
        ' fit bTeamUsed.
        For i As Integer = 1 To TeamList.Count()
            bTeamUsed(i) = False
        Next

        ' Empties all 64 seed slots, so a new bracket starts blank whatever was chosen before.
        For i As Integer = 1 To 4
            For j = 1 To 16
                iSeeds(i, j) = 0
                sSeedTeam(i, j) = ""
            Next
        Next

        ' Each item's data-value is the region number the page sends back as "region". Size 64
        ' gives regions 1-4, size 32 gives 1-2, and any other size gives a single N/A item with
        ' value 1.
        If iTeams = 64 Then
            htmlBuild.Append("<div Class='item' data-value='1'>Midwest</div>")
            htmlBuild.Append("<div Class='item' data-value='2'>East</div>")
            htmlBuild.Append("<div Class='item' data-value='3'>South</div>")
            htmlBuild.Append("<div Class='item' data-value='4'>West</div>")
        ElseIf iTeams = 32 Then
            htmlBuild.Append("<div Class='item' data-value='1'>East</div>")
            htmlBuild.Append("<div Class='item' data-value='2'>West</div>")
        Else
            htmlBuild.Append("<div Class='item' data-value='1'>N/A</div>")
        End If

        g_webUI.html("#ddregionselect", htmlBuild.ToString, False)

    End Sub

    ''' <summary>
    ''' Reopens a saved tournament. The dialog runs on the UI thread. The function returns Nothing,
    ''' and its results go out through TMFile, g_miscDB, iTMTeamsUsed and a jump to the tournament
    ''' page.
    ''' </summary>
    Function loadLoadTM(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim Foldopen As OpenFileDialog = New OpenFileDialog()
        Dim response As Integer
        Dim drValues As New List(Of Dictionary(Of String, Object))
        Dim sLeagueFile As String

        webui.runOnUIThread(
            Sub()
                Foldopen.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\tournaments"
                Foldopen.Title = "Available Saved Tournaments"
                Foldopen.Filter = "DDS:CB23 Tournaments|*.trn"

                ' ShowDialog returns a DialogResult, and vbCancel has the same value as
                ' DialogResult.Cancel, so closing the dialog does nothing.
                response = Foldopen.ShowDialog()

                'Check to see if user canceled the dialog
                If response <> vbCancel Then

                    ' SafeFileName holds only the name, so the path is always rebuilt inside the
                    ' tournaments folder.
                    TMFile = Foldopen.SafeFileName
                    sFile = My.Application.Info.DirectoryPath & "\app\disk\tournaments\" & TMFile

                    ' Replaces the shared misc connection with one on the chosen tournament file,
                    ' which the tournament page then reads.
                    g_miscDB = Nothing
                    g_miscDB = New SQLite(sFile, True, False)

                    ' loadMakeTM writes one FileName row. An empty table means the file was copied
                    ' from the template but never saved. Exit Sub leaves only this lambda, before
                    ' any buttons are disabled.
                    drValues = g_miscDB.loadDataListSQL("SELECT * FROM FileName")
                    If drValues.Count = 0 Then
                        webui.executeJavaScript("_e.include.msgboxToast('That tournament file has no saved bracket.')")
                        Exit Sub
                    End If

                    webui.executeJavaScript("vbDisableButtons()")

                    ' The first row gives the league save and team count. The league is reloaded
                    ' from the saves folder so TeamList matches the team indexes stored in Seeds
                    ' and Scores.
                    sLeagueFile = drValues(0)("FileName")
                    iTMTeamsUsed = drValues(0)("NumTeams")

                    Dim strFile As String
                    strFile = My.Application.Info.DirectoryPath & "\app\disk\saves\" & sLeagueFile
                    CleanStructure()
                    LoadGameBinary(strFile)

                    webui.GoToPage("html/tournamentmaker.html", True)

                End If

            End Sub
    )
        Return Nothing
    End Function


    ''' <summary>
    ''' Validates the tournament name (s1) and takes the size (i1). On success it creates the file
    ''' and sets up the screen. It returns {"ok": True/False} to the page.
    ''' </summary>
    Function loadCreateTM(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim jsonReturn As New Dictionary(Of String, Object)
        Dim bValid As Boolean
        Dim objValue As Object
        sSave = HelperLib.getValueFromJSDataObject(jsonObj, "s1")
        iTeams = HelperLib.getValueFromJSDataObject(jsonObj, "i1")

        ' Only an empty name or a single space is rejected here. Any other text, including two
        ' spaces, passes.
        If sSave = "" Or sSave = " " Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You need to enter a file name!')")
            bValid = False
        ElseIf fileExists(My.Application.Info.DirectoryPath & "/app/disk/tournaments/" & sSave & ".trn") Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('You already have a saved tournament with that file name. Choose another filen ame or delete the file with the from your /app/disk/tournaments directory')")
            bValid = False
        Else
            bValid = True
        End If

        If bValid = True Then

            ' The template supplies the FileName, Seeds and Scores tables that loadMakeTM later
            ' inserts into.
            FileCopy(My.Application.Info.DirectoryPath & "\app\data\tournamentmaker.db", My.Application.Info.DirectoryPath & "\app\disk\tournaments\" & sSave & ".trn")

            ' SetupTournament loads the league from strFileName, so loadPickLg must have picked a
            ' save before this point.
            SetupTournament()

            jsonReturn.Add("ok", True)
        Else
            jsonReturn.Add("ok", False)
        End If

        objValue = jsonReturn

        Return objValue
    End Function

    ''' <summary>
    ''' Lets the user pick a league save. Nothing is loaded yet; the full path and bare name are
    ''' only stored for SetupTournament and loadMakeTM.
    ''' </summary>
    Function loadPickLg(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim Foldopen As OpenFileDialog = New OpenFileDialog()
        Dim response As Integer

        webui.runOnUIThread(
            Sub()
                Foldopen.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\saves"
                Foldopen.Title = "Available Saved Games"
                Foldopen.Filter = "DDSCB24 Saves|*.cbb"

                response = Foldopen.ShowDialog()

                'Check to see if user canceled the dialog
                If response <> vbCancel Then

                    strFileName = Foldopen.FileName
                    sLgChosen = Foldopen.SafeFileName

                    webui.html("#lableague", sLgChosen & "", False)

                    ' Tells the page that a league is now chosen.
                    webui.executeJavaScript("vbUpdateButton()")

                End If

            End Sub
    )
        Return Nothing
    End Function

    ''' <summary>
    ''' Redraws the first-round cells for the region number the page sends.
    ''' </summary>
    Function loadShowBracket(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim iRegion As Integer

        iRegion = HelperLib.getValueFromJSDataObject(jsonObj, "region")

        ShowingBracket(iRegion)

        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the dropdown of teams that do not yet hold a seed.
    ''' </summary>
    Function loadAvailableTeams(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        LoadingTeams()
        Return Nothing
    End Function

    ''' <summary>
    ''' Clears all seeds, then fills iTeams slots with distinct random teams in draw order. Draws
    ''' 1-16 fill region 1, seeds 1-16; draws 17-32 fill region 2, and so on. For example, the 20th
    ''' team drawn becomes region 2, seed 4.
    ''' </summary>
    Function loadAutoFill(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim iRegion, i, j, iTeam, iUsed, iLine, iSeed As Integer
        Dim bGoodTeam As Boolean

        iRegion = HelperLib.getValueFromJSDataObject(jsonObj, "region")

        iUsed = 0

        'reset everything
        For i = 1 To 363
            bTeamUsed(i) = False
        Next

        For i = 1 To 4
            For j = 1 To 16
                iSeeds(i, j) = 0
                sSeedTeam(i, j) = ""
            Next
        Next

        For i = 1 To iTeams
            bGoodTeam = False
            ' Redraws until it hits a team not yet used. The loop can only end if iTeams is at
            ' most TeamList.Count.
            Do Until bGoodTeam = True
                iTeam = RandomRange(1, TeamList.Count)
                If bTeamUsed(iTeam) = False Then
                    bGoodTeam = True
                End If
            Loop
            iUsed = iUsed + 1
            bTeamUsed(iTeam) = True
            If iUsed <= 16 Then
                iLine = 1
                iSeed = iUsed
            ElseIf iUsed <= 32 Then
                iLine = 2
                iSeed = iUsed - 16
            ElseIf iUsed <= 48 Then
                iLine = 3
                iSeed = iUsed - 32
            ElseIf iUsed <= 64 Then
                iLine = 4
                iSeed = iUsed - 48
            End If

            iSeeds(iLine, iSeed) = iTeam
            sSeedTeam(iLine, iSeed) = TeamList.Item(iTeam).GetSchoolName()
        Next

        ' Redraws the chosen region and the team list, which no longer contains the teams just
        ' placed.
        ShowingBracket(iRegion)
        LoadingTeams()
        Return Nothing

    End Function

    ''' <summary>
    ''' Puts one team into one region and seed. The slot's old team is released, the new team is
    ''' taken out of any other slot, and then it is placed, so each team holds at most one seed.
    ''' This method does not redraw anything.
    ''' </summary>
    Function loadSetSeed(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        Dim iTeam, iSeed, iRegion, i, j As Integer

        iTeam = HelperLib.getValueFromJSDataObject(jsonObj, "team")
        iSeed = HelperLib.getValueFromJSDataObject(jsonObj, "seed")
        iRegion = HelperLib.getValueFromJSDataObject(jsonObj, "region")

        'take out if the team was already assigned that seed
        If iSeeds(iRegion, iSeed) > 0 Then
            bTeamUsed(iSeeds(iRegion, iSeed)) = False
        End If

        'take out the team ID if already used on another seed
        For i = 1 To 4
            For j = 1 To 16
                If iSeeds(i, j) = iTeam Then
                    iSeeds(i, j) = 0
                    sSeedTeam(i, j) = ""
                End If
            Next
        Next

        bTeamUsed(iTeam) = True
        iSeeds(iRegion, iSeed) = iTeam
        sSeedTeam(iRegion, iSeed) = TeamList.Item(iTeam).GetSchoolName()

        Return Nothing
    End Function

    ''' <summary>
    ''' Clears every seed and team flag, then shows region 1 and the full team list.
    ''' </summary>
    Function loadResetTM(ByVal webui As WebUI, ByVal jsonObj As Object) As Object

        For i = 1 To 363
            bTeamUsed(i) = False
        Next

        For i = 1 To 4
            For j = 1 To 16
                iSeeds(i, j) = 0
                sSeedTeam(i, j) = ""
            Next
        Next

        ShowingBracket(1)

        LoadingTeams()

        Return Nothing

    End Function

    ''' <summary>
    ''' Blanks all 15 bracket cells, then fills the eight first-round cells for one region. Seed s
    ''' is paired with seed 17 - s: 1-16, 8-9, 5-12 and 4-13 go in the West cells, and 2-15, 7-10,
    ''' 6-11 and 3-14 go in the East cells. Later rounds stay blank.
    ''' </summary>
    Private Sub ShowingBracket(ByVal iRegion As Integer)
        Dim bracket As String
        ' Slots 1 to 16 hold the names by seed; slot 0 is unused.
        Dim sTeam(16) As String

        bracket = ""

        bracket = "<li class='team team-top'>&nbsp;<span class='score'>&nbsp;</span></li>"
        bracket = bracket & "<li class='team team-bottom'>&nbsp;<span class='score'>&nbsp;</span></li>"

        g_webUI.html("#EastR1_1", bracket & "", False)
        g_webUI.html("#EastR1_2", bracket & "", False)
        g_webUI.html("#EastR1_3", bracket & "", False)
        g_webUI.html("#EastR1_4", bracket & "", False)
        g_webUI.html("#WestR1_1", bracket & "", False)
        g_webUI.html("#WestR1_2", bracket & "", False)
        g_webUI.html("#WestR1_3", bracket & "", False)
        g_webUI.html("#WestR1_4", bracket & "", False)

        g_webUI.html("#EastR2_1", bracket & "", False)
        g_webUI.html("#EastR2_2", bracket & "", False)
        g_webUI.html("#WestR2_1", bracket & "", False)
        g_webUI.html("#WestR2_2", bracket & "", False)

        g_webUI.html("#EastR3", bracket & "", False)
        g_webUI.html("#WestR3", bracket & "", False)

        g_webUI.html("#Finals", bracket & "", False)

        ' An empty seed slot shows a placeholder instead of a name.
        For y = 1 To 16
            If iSeeds(iRegion, y) > 0 Then
                sTeam(y) = sSeedTeam(iRegion, y)
            Else
                sTeam(y) = "- NONE -"
            End If
        Next

        bracket = ""
        bracket = "<li class='team team-top'><span class='team2'>(" & 1 & ") " & sTeam(1) & "</span><span class='score'></span></li>"
        bracket = bracket & "<li class='team team-bottom'><span class='team2'>(" & 16 & ") " & sTeam(16) & "</span><span class='score'></span></li>"
        g_webUI.html("#WestR1_1", bracket & "", False)

        bracket = ""
        bracket = "<li class='team team-top'><span class='team2'>(" & 8 & ") " & sTeam(8) & "</span><span class='score'></span></li>"
        bracket = bracket & "<li class='team team-bottom'><span class='team2'>(" & 9 & ") " & sTeam(9) & "</span><span class='score'></span></li>"
        g_webUI.html("#WestR1_2", bracket & "", False)

        bracket = ""
        bracket = "<li class='team team-top'><span class='team2'>(" & 5 & ") " & sTeam(5) & "</span><span class='score'></span></li>"
        bracket = bracket & "<li class='team team-bottom'><span class='team2'>(" & 12 & ") " & sTeam(12) & "</span><span class='score'></span></li>"
        g_webUI.html("#WestR1_3", bracket & "", False)

        bracket = ""
        bracket = "<li class='team team-top'><span class='team2'>(" & 4 & ") " & sTeam(4) & "</span><span class='score'></span></li>"
        bracket = bracket & "<li class='team team-bottom'><span class='team2'>(" & 13 & ") " & sTeam(13) & "</span><span class='score'></span></li>"
        g_webUI.html("#WestR1_4", bracket & "", False)

        bracket = ""
        bracket = "<li class='team team-top'><span class='team2'>(" & 2 & ") " & sTeam(2) & "</span><span class='score'></span></li>"
        bracket = bracket & "<li class='team team-bottom'><span class='team2'>(" & 15 & ") " & sTeam(15) & "</span><span class='score'></span></li>"
        g_webUI.html("#EastR1_1", bracket & "", False)

        bracket = ""
        bracket = "<li class='team team-top'><span class='team2'>(" & 7 & ") " & sTeam(7) & "</span><span class='score'></span></li>"
        bracket = bracket & "<li class='team team-bottom'><span class='team2'>(" & 10 & ") " & sTeam(10) & "</span><span class='score'></span></li>"
        g_webUI.html("#EastR1_2", bracket & "", False)

        bracket = ""
        bracket = "<li class='team team-top'><span class='team2'>(" & 6 & ") " & sTeam(6) & "</span><span class='score'></span></li>"
        bracket = bracket & "<li class='team team-bottom'><span class='team2'>(" & 11 & ") " & sTeam(11) & "</span><span class='score'></span></li>"
        g_webUI.html("#EastR1_3", bracket & "", False)

        bracket = ""
        bracket = "<li class='team team-top'><span class='team2'>(" & 3 & ") " & sTeam(3) & "</span><span class='score'></span></li>"
        bracket = bracket & "<li class='team team-bottom'><span class='team2'>(" & 14 & ") " & sTeam(14) & "</span><span class='score'></span></li>"
        g_webUI.html("#EastR1_4", bracket & "", False)

    End Sub

    ''' <summary>
    ''' Lists every team whose flag is clear, labelled as school, mascot and the sum of current and
    ''' historical prestige. For example, prestige 30 and 45 give "(75)". The list is sorted by
    ''' label and written into the team dropdown.
    ''' </summary>
    Private Sub LoadingTeams()
        Dim letter As String
        Dim idTemp As String

        Dim sTempAlpha(363) As String
        Dim sTempID(363) As Integer

        Dim iUsed As Integer
        Dim html As StringBuilder = New StringBuilder()

        iUsed = 0
        Dim dLetter As String
        For i = 1 To TeamList.Count
            If bTeamUsed(i) = False Then
                iUsed = iUsed + 1
                sTempAlpha(iUsed) = TeamList.Item(i).GetSchoolName() & " " & TeamList.Item(i).GetMascotName() & " (" & (TeamList.Item(i).CurrentPrestige + TeamList.Item(i).HistoricalPrestige) & ")"
                sTempID(iUsed) = TeamList.Item(i).TeamID
            End If
        Next

        ' Bubble sort over the labels using VB string comparison. Each swap moves the ID too, so
        ' every label keeps its team ID. iUsed passes are enough to sort the whole list.
        For a = 1 To iUsed
            For b = 1 To iUsed - 1
                If sTempAlpha(b) > sTempAlpha(b + 1) Then
                    letter = sTempAlpha(b)
                    sTempAlpha(b) = sTempAlpha(b + 1)
                    sTempAlpha(b + 1) = letter

                    idTemp = sTempID(b)
                    sTempID(b) = sTempID(b + 1)
                    sTempID(b + 1) = idTemp
                End If
            Next
        Next

        For c = 1 To iUsed
            dLetter = sTempAlpha(c)

            Team_Array.Add(New ValueDescriptionPair(sTempID(c), dLetter))

            ' data-value is the TeamID, which the page returns as "team" to loadSetSeed. There,
            ' and on this line, it is used as a TeamList and bTeamUsed index, so TeamIDs are
            ' expected to match list positions.
            html.Append("<div Class='item' data-value='" & sTempID(c) & "'><image src='disk://graphics/logos/" & TeamList.Item(sTempID(c)).GetLogoPath & "'> " & dLetter & "</div>")

        Next

        g_webUI.html("#ddtnteamsselect", html.ToString, False)

    End Sub

    ''' <summary>
    ''' Checks that every needed seed is filled, then opens the file named by sSave and writes the
    ''' league name, all seeds and the empty game rows. It backs up the file and moves to the
    ''' tournament page.
    ''' </summary>
    Function loadMakeTM(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim regionArgs As List(Of insertParameterSQLite)
        Dim query As String
        Dim i, j, k As Integer
        Dim bContinue As Boolean


        regionArgs = New List(Of insertParameterSQLite)
        bContinue = True

        'check to see if all the seeds are filled first
        For j = 1 To (iTeams / 16)
            For k = 1 To 16
                If iSeeds(j, k) = 0 Then
                    bContinue = False
                End If
            Next
        Next

        If bContinue = False Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('One or more seeds still has not been assigned!')")
        Else

            'file configuration
            TMFile = sSave & ".trn"
            sFile = My.Application.Info.DirectoryPath & "\app\disk\tournaments\" & TMFile

            'enable the database access
            g_miscDB = Nothing
            g_miscDB = New SQLite(sFile, True, False)

            'load in the file table
            regionArgs = New List(Of insertParameterSQLite)
            ' Writes the single row that loadLoadTM reads back to find the league and size.
            regionArgs.Add(New insertParameterSQLite With {.name = "@FileName", .value = sLgChosen})
            regionArgs.Add(New insertParameterSQLite With {.name = "@NumTeams", .value = iTeams})
            query = "INSERT INTO FileName (FileName, NumTeams) VALUES (@FileName, @NumTeams)"
            g_miscDB.preparedInsert(query, regionArgs)

            'load in all the regions
            For i = 1 To 4
                For j = 1 To 16
                    regionArgs = New List(Of insertParameterSQLite)
                    regionArgs.Add(New insertParameterSQLite With {.name = "@Region", .value = i})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@Seed", .value = j})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@TeamID", .value = iSeeds(i, j)})
                    query = "INSERT INTO Seeds (Region, Seed, TeamID) VALUES (@Region, @Seed, @TeamID)"
                    g_miscDB.preparedInsert(query, regionArgs)
                Next
            Next

            'build the round 1 games - To be manually filled
            For j = 1 To 4
                k = 0
                For i = 1 To 8
                    k = k + 1
                    regionArgs = New List(Of insertParameterSQLite)
                    regionArgs.Add(New insertParameterSQLite With {.name = "@Region", .value = j})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@GameNumber", .value = k})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@Home", .value = iSeeds(j, i)})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@Away", .value = iSeeds(j, (17 - i))})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@HomeScore", .value = 0})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@AwayScore", .value = 0})
                    query = "INSERT INTO Scores (Region, GameNumber, Home, Away, HomeScore, AwayScore) VALUES (@Region, @GameNumber, @Home, @Away, @HomeScore, @AwayScore)"
                    g_miscDB.preparedInsert(query, regionArgs)
                Next
            Next

            'build the round 2 games
            For i = 1 To 4
                k = 8
                For j = 1 To 4
                    k = k + 1
                    regionArgs = New List(Of insertParameterSQLite)
                    regionArgs.Add(New insertParameterSQLite With {.name = "@Region", .value = i})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@GameNumber", .value = k})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@Home", .value = 0})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@Away", .value = 0})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@HomeScore", .value = 0})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@AwayScore", .value = 0})
                    query = "INSERT INTO Scores (Region, GameNumber, Home, Away, HomeScore, AwayScore) VALUES (@Region, @GameNumber, @Home, @Away, @HomeScore, @AwayScore)"
                    g_miscDB.preparedInsert(query, regionArgs)
                Next
            Next

            'build round 3 games
            For i = 1 To 4
                k = 12
                For j = 1 To 2
                    k = k + 1
                    regionArgs = New List(Of insertParameterSQLite)
                    regionArgs.Add(New insertParameterSQLite With {.name = "@Region", .value = i})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@GameNumber", .value = k})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@Home", .value = 0})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@Away", .value = 0})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@HomeScore", .value = 0})
                    regionArgs.Add(New insertParameterSQLite With {.name = "@AwayScore", .value = 0})
                    query = "INSERT INTO Scores (Region, GameNumber, Home, Away, HomeScore, AwayScore) VALUES (@Region, @GameNumber, @Home, @Away, @HomeScore, @AwayScore)"
                    g_miscDB.preparedInsert(query, regionArgs)
                Next
            Next

            'build round 4 games
            For i = 1 To 4
                k = 15
                regionArgs = New List(Of insertParameterSQLite)
                regionArgs.Add(New insertParameterSQLite With {.name = "@Region", .value = i})
                regionArgs.Add(New insertParameterSQLite With {.name = "@GameNumber", .value = k})
                regionArgs.Add(New insertParameterSQLite With {.name = "@Home", .value = 0})
                regionArgs.Add(New insertParameterSQLite With {.name = "@Away", .value = 0})
                regionArgs.Add(New insertParameterSQLite With {.name = "@HomeScore", .value = 0})
                regionArgs.Add(New insertParameterSQLite With {.name = "@AwayScore", .value = 0})
                query = "INSERT INTO Scores (Region, GameNumber, Home, Away, HomeScore, AwayScore) VALUES (@Region, @GameNumber, @Home, @Away, @HomeScore, @AwayScore)"
                g_miscDB.preparedInsert(query, regionArgs)
            Next

            ' Region 5 gets games 1-3, the three games needed to reduce four region winners to
            ' one.
            k = 0
            For j = 1 To 3
                k = k + 1
                regionArgs = New List(Of insertParameterSQLite)
                regionArgs.Add(New insertParameterSQLite With {.name = "@Region", .value = 5})
                regionArgs.Add(New insertParameterSQLite With {.name = "@GameNumber", .value = k})
                regionArgs.Add(New insertParameterSQLite With {.name = "@Home", .value = 0})
                regionArgs.Add(New insertParameterSQLite With {.name = "@Away", .value = 0})
                regionArgs.Add(New insertParameterSQLite With {.name = "@HomeScore", .value = 0})
                regionArgs.Add(New insertParameterSQLite With {.name = "@AwayScore", .value = 0})
                query = "INSERT INTO Scores (Region, GameNumber, Home, Away, HomeScore, AwayScore) VALUES (@Region, @GameNumber, @Home, @Away, @HomeScore, @AwayScore)"
                g_miscDB.preparedInsert(query, regionArgs)
            Next

            BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/tournaments/" & TMFile)

            webui.GoToPage("html/tournamentmaker.html", True)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Drops the loaded league, its lists and every database connection, then returns to the main
    ''' menu.
    ''' </summary>
    Function loadKillTM(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Config = Nothing
        PlayerList = Nothing
        CoachList = Nothing
        TeamList = Nothing
        ConferenceList = Nothing
        CurrentStatsList = Nothing
        TourneyStatsList = Nothing
        InjuryList = Nothing

        ' Schedule slots 1 to 142 are cleared one by one, because ScheduleList itself is kept as
        ' an array.
        For i = 1 To 142
            ScheduleList(i) = Nothing
        Next

        League = Nothing
        TeamStatsList = Nothing
        AwardList = Nothing
        RecruitList = Nothing

        TeamGameRecordList = Nothing
        TeamSeasonRecordList = Nothing
        TeamCareerRecordList = Nothing
        ConfGameRecordList = Nothing
        ConfSeasonRecordList = Nothing
        ConfCareerRecordList = Nothing
        LeagueGameRecord = Nothing
        LeagueSeasonRecord = Nothing
        LeagueCareerRecord = Nothing

        PlayList = Nothing

        SuggestionList = Nothing
        RecruitReportList = Nothing
        TransferList = Nothing

        g_gameDB = Nothing
        g_commishDB = Nothing
        g_miscDB = Nothing
        g_ownerDB = Nothing

        webui.GoToPage("html/mainmenu.html", True)

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns to the main menu and keeps the loaded league and connections as they are.
    ''' </summary>
    Function loadCancelTM(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        webui.GoToPage("html/mainmenu.html", True)
        Return Nothing
    End Function

End Class
