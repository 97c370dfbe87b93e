' Drives a page for editing one player or recruit. OnLoadEnd fills the team and model dropdowns.
' loadEditPlayers stores the chosen team and fills a sorted list of people. loadEditPlayer sends
' the chosen person's biography and two rating sets to the page as a dictionary, and
' loadSavePlayer writes the edited values back. Every call after the first depends on class fields
' set by an earlier one: iTeamSelected picks RecruitList (for -1) or PlayerList (for 0 or a team
' id), and iPID, bBioOnly and sPhotoChosen carry state from load to save, so the page must call
' them in that order.
Option Explicit On
Imports System.Text
Imports ElectricUI

Public Class editplayer
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Id of the person last opened by loadEditPlayer. loadSavePlayer writes to this same index, in
    ''' whichever list iTeamSelected chooses at the moment of the save.
    ''' </summary>
    Dim iPID As Integer
    ''' <summary>
    ''' Holds "notset" after each loadEditPlayer. loadChangePhoto replaces it with a bare file name.
    ''' loadSavePlayer applies the photo only when the value is no longer "notset", so an unchanged
    ''' photo is left alone.
    ''' </summary>
    Dim sPhotoChosen As String
    ''' <summary>
    ''' When True, loadEditPlayer sends zeros for every rating key, and loadSavePlayer leaves
    ''' ratings and Credits untouched. It is reset to False on each page load, and only loadBioOnly
    ''' sets it afterwards.
    ''' </summary>
    Dim bBioOnly As Boolean
    ''' <summary>
    ''' 0 means all players, -1 means all recruits, and any other value is a team id that filters
    ''' players. It is set by loadEditPlayers.
    ''' </summary>
    Dim iTeamSelected As Integer

    Public Overrides Sub OnLoadStart(webui As WebUI, queryStringParams As Collections.Specialized.NameValueCollection)
        ' The previous form name is copied before sActiveForm is overwritten. Swapping these two
        ' lines would store this page's own name as the last form.
        sLastForm = sActiveForm
        sActiveForm = "Edit Player"
    End Sub

    Public Overrides Sub JavaScriptContextCreated(webui As WebUI)
    End Sub


    ''' <summary>
    ''' Fills the header regions and both dropdowns after the page has loaded, and clears the
    ''' bio-only mode left over from any earlier visit.
    ''' </summary>
    Public Overrides Sub OnLoadEnd(webui As WebUI, queryStringParams As System.Collections.Specialized.NameValueCollection)
        Dim sLeagueName, sToday As String
        sLeagueName = League.GetLeagueName
        ' The logo image is added only when the file exists under the logo folder's assn
        ' subfolder. Otherwise the league name is shown alone, with no broken image.
        If fileExists(League.GetLogoPath & "assn/" & League.GetLeagueLogoPath) = True Then
            webui.setCenterWindowRegion("<img style=vertical-align:middle height=27 src=disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "> " & sLeagueName)
        Else
            webui.setCenterWindowRegion(sLeagueName)
        End If
        sToday = GetToday()
        webui.setRightWindowRegion(sToday)
        bBioOnly = False
        ' The dropdown contents are built as HTML strings by getTeams and getModels and then
        ' injected into the page elements.
        webui.html("#ddselecteditteam", getTeams, False)
        webui.html("#ddselectmodel", getModels, False)
        ShowLeagueBanner(0, "Edit Players/Recruits")

    End Sub

    Public Overrides Sub CloseDown(webui As WebUI)
    End Sub

    Public Overrides Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
    End Sub

    Public Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/bg.png"
    End Function
    ''' <summary>
    ''' Returns dropdown HTML: two fixed entries first ("All Players" as 0 and "All Recruits" as
    ''' -1), then every team sorted by school name, with its id as the data value. The arrays span
    ''' indices 0 to 363 and index 0 is never used, so at most 363 teams fit.
    ''' </summary>
    Private Function getTeams()
        Dim aTeams(363), sTeamName, tempteam As String
        Dim aIDs(363), iTeamID, tempiteam As Integer
        Dim i, x As Integer
        Dim sout As New StringBuilder
        For i = 1 To TeamList.Count
            aTeams(i) = TeamList.Item(i).GetSchoolName
            aIDs(i) = TeamList.Item(i).TeamID
        Next
        ' Bubble sort on school names. The outer loop runs once per team, so the list is fully
        ' ordered. Each swap also swaps the matching id, so an id stays with its name; for
        ' example, ("Duke", 5), ("Army", 2) becomes ("Army", 2), ("Duke", 5).
        For i = 1 To TeamList.Count
            For x = 1 To TeamList.Count - 1
                If aTeams(x) > aTeams(x + 1) Then
                    tempteam = aTeams(x)
                    aTeams(x) = aTeams(x + 1)
                    aTeams(x + 1) = tempteam
                    tempiteam = aIDs(x)
                    aIDs(x) = aIDs(x + 1)
                    aIDs(x + 1) = tempiteam
                End If
            Next
        Next
        sout.Append("<div Class='item' data-value='0'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'>All Players</div>")
        sout.Append("<div Class='item' data-value='-1'><image src='disk://graphics/logos/assn/" & League.GetLeagueLogoPath & "'>All Recruits</div>")
        For i = 1 To TeamList.Count
            ' The logo lookup indexes TeamList by team id, not by position. This relies on each
            ' team's id also being its index in TeamList.
            sout.Append("<div Class='item' data-value='" & aIDs(i) & "'><image src='disk://graphics/logos/" & TeamList.Item(aIDs(i)).GetLogoPath & "'>" & aTeams(i) & "</div>")
        Next i
        Return sout.ToString
    End Function

    ''' <summary>
    ''' Handler called from the page with the chosen team value under "iTeam". A value of -1 fills
    ''' the person dropdown with recruits; any other value fills it with players filtered by
    ''' getPlayers.
    ''' </summary>
    Public Function loadEditPlayers(webui As WebUI, jsonObj As Object)
        iTeamSelected = getValueFromJSDataObject(jsonObj, "iTeam", Nothing)
        If iTeamSelected = -1 Then
            webui.html("#ddselectpyr", getRecruits, False)
        Else
            webui.html("#ddselectpyr", getPlayers, False)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects the players matching iTeamSelected into 1-based parallel arrays of labels and ids,
    ''' sorts them by label, and returns dropdown HTML. The arrays are sized to PlayerList.Count,
    ''' which is always enough because at most every player matches.
    ''' </summary>
    Private Function getPlayers()
        Dim i, x, tempid, iplayercount As Integer
        Dim aPlayers(PlayerList.Count), tempTeam, tempplayer As String
        Dim aPlayerID(PlayerList.Count) As Integer
        Dim sout As New StringBuilder
        iplayercount = 0
        For i = 1 To PlayerList.Count
            With PlayerList.Item(i)
                ' A value of 0 lets every player through; otherwise only players whose TeamID
                ' equals the selection are kept. VB's Or evaluates both sides.
                If (iTeamSelected = 0 Or .TeamID = iTeamSelected) Then
                    iplayercount += 1
                    tempTeam = .GetLastName & ", " & .GetFirstName
                    ' Players with a TeamID above zero get a suffix with the team abbreviation and
                    ' converted position, such as "Smith, Al (ABC - G)". Others show only "Last,
                    ' First".
                    If .TeamID > 0 Then
                        tempTeam = tempTeam & " (" & TeamList.Item(.TeamID).GetTeamAbbrev & " - " & ConvertPosition(.Position) & ")"
                    End If
                    aPlayers(iplayercount) = tempTeam
                    aPlayerID(iplayercount) = .PlayerID
                End If
            End With
        Next
        ' The labels begin with the last name, so this bubble sort orders players by last name and
        ' then first name, and each swap keeps the ids aligned with their labels.
        For i = 1 To iplayercount
            For x = 1 To iplayercount - 1
                If aPlayers(x) > aPlayers(x + 1) Then
                    tempplayer = aPlayers(x)
                    aPlayers(x) = aPlayers(x + 1)
                    aPlayers(x + 1) = tempplayer
                    tempid = aPlayerID(x)
                    aPlayerID(x) = aPlayerID(x + 1)
                    aPlayerID(x + 1) = tempid
                End If
            Next
        Next
        For i = 1 To iplayercount
            sout.Append("<div class='item' data-value='" & aPlayerID(i) & "'>" & aPlayers(i) & "</div>")
        Next

        Return sout.ToString
    End Function

    ''' <summary>
    ''' Like getPlayers, but it takes every recruit with no team filter and no team suffix. The
    ''' labels are "Last, First", sorted the same way, with RecruitID as the data value.
    ''' </summary>
    Private Function getRecruits()
        Dim i, x, tempid, iRecruitCount As Integer
        Dim aRecruits(RecruitList.Count), tempRecruitName, tempRecruit As String
        Dim aRecruitID(RecruitList.Count) As Integer
        Dim sout As New StringBuilder

        iRecruitCount = 0

        For i = 1 To RecruitList.Count
            With RecruitList.Item(i)
                iRecruitCount += 1
                tempRecruitName = .GetLastName & ", " & .GetFirstName
                aRecruits(iRecruitCount) = tempRecruitName
                aRecruitID(iRecruitCount) = .RecruitID
            End With
        Next
        For i = 1 To iRecruitCount
            For x = 1 To iRecruitCount - 1
                If aRecruits(x) > aRecruits(x + 1) Then
                    tempRecruit = aRecruits(x)
                    aRecruits(x) = aRecruits(x + 1)
                    aRecruits(x + 1) = tempRecruit
                    tempid = aRecruitID(x)
                    aRecruitID(x) = aRecruitID(x + 1)
                    aRecruitID(x + 1) = tempid
                End If
            Next
        Next
        For i = 1 To iRecruitCount
            sout.Append("<div class='item' data-value='" & aRecruitID(i) & "'>" & aRecruits(i) & "</div>")
        Next
        Return sout.ToString
    End Function
    ''' <summary>
    ''' Returns one dropdown entry per model number, each showing the image named after that number.
    ''' The numbers are 0, then 1 to BlackEnd, then 1000 to 999+WhiteEnd, then 2000 to
    ''' 1999+AsianEnd; for example, WhiteEnd = 3 gives 1000, 1001 and 1002.
    ''' </summary>
    Private Function getModels()
        Dim sout As New StringBuilder
        Dim i As Integer
        sout.Append("<div class='item' data-value='0'><img src='disk://graphics/players/models/0.png'> 0</div>")
        For i = 1 To BlackEnd
            sout.Append("<div class='item' data-value='" & i & "'><img src='disk://graphics/players/models/" & i & ".png'> " & i & "</div>")
        Next
        For i = 1 To WhiteEnd
            sout.Append("<div class='item' data-value='" & i + 999 & "'><img src='disk://graphics/players/models/" & i + 999 & ".png'> " & i + 999 & "</div>")
        Next
        For i = 1 To AsianEnd
            sout.Append("<div class='item' data-value='" & i + 1999 & "'><img src='disk://graphics/players/models/" & i + 1999 & ".png'> " & i + 1999 & "</div>")
        Next
        Return sout.ToString
    End Function
    ''' <summary>
    ''' Opens a file picker on the UI thread. If the user does not cancel, only the file name
    ''' (SafeFileName, without its folder) is kept in sPhotoChosen, and a preview is shown from the
    ''' fac folder. The method itself returns Nothing, and the choice reaches the save only through
    ''' sPhotoChosen.
    ''' </summary>
    Public Function loadChangePhoto(webui As WebUI, jsonObj As Object)
        Dim strAnswer As String = ""
        webui.runOnUIThread(
            Sub()
                Dim openFileDialog1 As New OpenFileDialog()
                ' The picker starts in the application's graphics\players\fac folder, the same
                ' folder the preview path and the stored bare file name point to.
                openFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\graphics\players\fac\"
                openFileDialog1.Title = "Available Photos"
                openFileDialog1.Filter = "DDS:CB 2024 Photo Files|*.png; *.jpg; *.gif"
                If openFileDialog1.ShowDialog() <> DialogResult.Cancel Then
                    strAnswer = openFileDialog1.SafeFileName
                    sPhotoChosen = strAnswer
                    webui.html("#imgeditpic", "<img src='disk://graphics/players/fac/" & strAnswer & "' style='max-width:185px; max-height:135px;'>", False)
                End If
            End Sub)

        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up the person under "i1", from PlayerList when iTeamSelected is above -1 and from
    ''' RecruitList otherwise. It returns a dictionary of form values keyed by the names the page
    ''' reads, and it also pushes the photo and uniform previews.
    ''' </summary>
    Public Function loadEditPlayer(webui As WebUI, jsonObj As Object)
        Dim dict = New Dictionary(Of String, Object)
        Dim sPhoto, sUniform As String
        iPID = getValueFromJSDataObject(jsonObj, "i1", Nothing)

        If iTeamSelected > -1 Then
            With PlayerList.Item(iPID)
                ' Resetting the flag here keeps a photo picked for a previously opened person from
                ' being saved onto this one.
                sPhotoChosen = "notset"
                sPhoto = "disk://graphics/players/" & .GetPhoto
                ' A uniform layer is shown only for face photos (names starting "fac/") or the
                ' default image; any other photo gets an empty uniform source. Substring(0, 4)
                ' needs the photo name to be at least four characters long.
                If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                    If .TeamID > 0 Then
                        ' The jersey image uses the team's logo file name. Players with no team
                        ' (TeamID of 0 or less) get FA.png.
                        sUniform = "disk://graphics/players/jerseys/" & TeamList.Item(.TeamID).GetLogoPath
                    Else
                        sUniform = "disk://graphics/players/jerseys/FA.png"
                    End If
                Else
                    sUniform = ""
                End If
                dict.Add("first", .GetFirstName)
                dict.Add("last", .GetLastName)
                dict.Add("age", .Age)
                dict.Add("pos", .Position)
                dict.Add("jersey", .JerseyNum)
                ' Height is stored in inches and split for the form. For example, 78 gives
                ' Int(78/12) = 6 feet and 78 - 72 = 6 inches.
                dict.Add("feet", Int(.Height / 12))
                dict.Add("inch", .Height - Int(.Height / 12) * 12)
                dict.Add("wt", .Weight)
                dict.Add("hometown", .GetHomeTown)
                dict.Add("highschool", .GetHighSchool)
                dict.Add("country", .Country)
                dict.Add("modelnumber", .ModelNumber)
                ' The form only receives a yes/no injury flag, derived from whether InjuryID is
                ' above zero.
                If .InjuryID > 0 Then
                    dict.Add("injured", True)
                Else
                    dict.Add("injured", False)
                End If
                ' Every rating key is added in both branches, so the page always receives the same
                ' key set. Keys without a "p" suffix hold the getter results for argument 1, and
                ' keys ending in "p" hold those for argument 2. In bio-only mode all of them are
                ' zero.
                If Not bBioOnly Then
                    dict.Add("post", .PrefPost)
                    dict.Add("jumper", .PrefJumper)
                    dict.Add("three", .PrefPerim)
                    dict.Add("dunkrate", .PrefDunk)
                    dict.Add("driverate", .PrefDrive)
                    dict.Add("fgd", .GetFGD(1))
                    dict.Add("fgi", .GetFGI(1))
                    dict.Add("fgj", .GetFGJ(1))
                    dict.Add("fg3", .GetFG3(1))
                    dict.Add("ft", .GetFT(1))
                    dict.Add("scr", .GetScoring(1))
                    dict.Add("pas", .GetPassing(1))
                    dict.Add("hdl", .GetHandling(1))
                    dict.Add("orb", .GetOReb(1))
                    dict.Add("drb", .GetDReb(1))
                    dict.Add("blk", .GetBlock(1))
                    dict.Add("stl", .GetSteal(1))
                    dict.Add("def", .GetDefender(1))
                    dict.Add("drfl", .GetDrawFoul(1))
                    dict.Add("iq", .GetBballIQ(1))
                    dict.Add("ath", .GetAthletic(1))
                    dict.Add("fgdp", .GetFGD(2))
                    dict.Add("fgip", .GetFGI(2))
                    dict.Add("fgjp", .GetFGJ(2))
                    dict.Add("fg3p", .GetFG3(2))
                    dict.Add("ftp", .GetFT(2))
                    dict.Add("scrp", .GetScoring(2))
                    dict.Add("pasp", .GetPassing(2))
                    dict.Add("hdlp", .GetHandling(2))
                    dict.Add("orbp", .GetOReb(2))
                    dict.Add("drbp", .GetDReb(2))
                    dict.Add("blkp", .GetBlock(2))
                    dict.Add("stlp", .GetSteal(2))
                    dict.Add("defp", .GetDefender(2))
                    dict.Add("drflp", .GetDrawFoul(2))
                    dict.Add("iqp", .GetBballIQ(2))
                    dict.Add("athp", .GetAthletic(2))
                Else
                    dict.Add("post", 0.0)
                    dict.Add("jumper", 0)
                    dict.Add("three", 0)
                    dict.Add("dunkrate", 0)
                    dict.Add("driverate", 0)
                    dict.Add("fgd", 0)
                    dict.Add("fgi", 0)
                    dict.Add("fgj", 0)
                    dict.Add("fg3", 0)
                    dict.Add("ft", 0)
                    dict.Add("scr", 0)
                    dict.Add("pas", 0)
                    dict.Add("hdl", 0)
                    dict.Add("orb", 0)
                    dict.Add("drb", 0)
                    dict.Add("blk", 0)
                    dict.Add("stl", 0)
                    dict.Add("def", 0)
                    dict.Add("drfl", 0)
                    dict.Add("iq", 0)
                    dict.Add("ath", 0)
                    dict.Add("fgdp", 0)
                    dict.Add("fgip", 0)
                    dict.Add("fgjp", 0)
                    dict.Add("fg3p", 0)
                    dict.Add("ftp", 0)
                    dict.Add("scrp", 0)
                    dict.Add("pasp", 0)
                    dict.Add("hdlp", 0)
                    dict.Add("orbp", 0)
                    dict.Add("drbp", 0)
                    dict.Add("blkp", 0)
                    dict.Add("stlp", 0)
                    dict.Add("defp", 0)
                    dict.Add("drflp", 0)
                    dict.Add("iqp", 0)
                    dict.Add("athp", 0)
                End If
                ' Both previews are replaced on each load. An empty sUniform yields an img tag
                ' with an empty src.
                webui.html("#imgeditpic", "<img src='" & sPhoto & "' style='max-width:185px; max-height:135px;'>", False)
                webui.html("#imgeditclothes", "<img src='" & sUniform & "' style='max-width:185px; max-height:135px;'>", False)

            End With
        Else
            ' Recruit branch: the jersey is always 0, injured is always False, there is no
            ' modelnumber key, and face photos always use the FA.png uniform.
            With RecruitList.Item(iPID)
                sPhotoChosen = "notset"
                sPhoto = "disk://graphics/players/" & .GetPhoto
                If .GetPhoto.Substring(0, 4) = "fac/" Or .GetPhoto = "default.png" Then
                    sUniform = "disk://graphics/players/jerseys/FA.png"
                Else
                    sUniform = ""
                End If
                dict.Add("first", .GetFirstName)
                dict.Add("last", .GetLastName)
                dict.Add("age", .Age)
                dict.Add("pos", .Position)
                dict.Add("jersey", 0)
                dict.Add("feet", Int(.Height / 12))
                dict.Add("inch", .Height - Int(.Height / 12) * 12)
                dict.Add("wt", .Weight)
                dict.Add("hometown", .GetHomeTown)
                dict.Add("highschool", .GetHighSchool)
                dict.Add("country", .Country)
                dict.Add("injured", False)

                If Not bBioOnly Then
                    dict.Add("post", .PrefPost)
                    dict.Add("jumper", .PrefJumper)
                    dict.Add("three", .PrefPerim)
                    dict.Add("dunkrate", .PrefDunk)
                    dict.Add("driverate", .PrefDrive)
                    dict.Add("fgd", .GetFGD(1))
                    dict.Add("fgi", .GetFGI(1))
                    dict.Add("fgj", .GetFGJ(1))
                    dict.Add("fg3", .GetFG3(1))
                    dict.Add("ft", .GetFT(1))
                    dict.Add("scr", .GetScoring(1))
                    dict.Add("pas", .GetPassing(1))
                    dict.Add("hdl", .GetHandling(1))
                    dict.Add("orb", .GetOReb(1))
                    dict.Add("drb", .GetDReb(1))
                    dict.Add("blk", .GetBlock(1))
                    dict.Add("stl", .GetSteal(1))
                    dict.Add("def", .GetDefender(1))
                    dict.Add("drfl", .GetDrawFoul(1))
                    dict.Add("iq", .GetBballIQ(1))
                    dict.Add("ath", .GetAthletic(1))
                    dict.Add("fgdp", .GetFGD(2))
                    dict.Add("fgip", .GetFGI(2))
                    dict.Add("fgjp", .GetFGJ(2))
                    dict.Add("fg3p", .GetFG3(2))
                    dict.Add("ftp", .GetFT(2))
                    dict.Add("scrp", .GetScoring(2))
                    dict.Add("pasp", .GetPassing(2))
                    dict.Add("hdlp", .GetHandling(2))
                    dict.Add("orbp", .GetOReb(2))
                    dict.Add("drbp", .GetDReb(2))
                    dict.Add("blkp", .GetBlock(2))
                    dict.Add("stlp", .GetSteal(2))
                    dict.Add("defp", .GetDefender(2))
                    dict.Add("drflp", .GetDrawFoul(2))
                    dict.Add("iqp", .GetBballIQ(2))
                    dict.Add("athp", .GetAthletic(2))
                Else
                    dict.Add("post", 0.0)
                    dict.Add("jumper", 0)
                    dict.Add("three", 0)
                    dict.Add("dunkrate", 0)
                    dict.Add("driverate", 0)
                    dict.Add("fgd", 0)
                    dict.Add("fgi", 0)
                    dict.Add("fgj", 0)
                    dict.Add("fg3", 0)
                    dict.Add("ft", 0)
                    dict.Add("scr", 0)
                    dict.Add("pas", 0)
                    dict.Add("hdl", 0)
                    dict.Add("orb", 0)
                    dict.Add("drb", 0)
                    dict.Add("blk", 0)
                    dict.Add("stl", 0)
                    dict.Add("def", 0)
                    dict.Add("drfl", 0)
                    dict.Add("iq", 0)
                    dict.Add("ath", 0)
                    dict.Add("fgdp", 0)
                    dict.Add("fgip", 0)
                    dict.Add("fgjp", 0)
                    dict.Add("fg3p", 0)
                    dict.Add("ftp", 0)
                    dict.Add("scrp", 0)
                    dict.Add("pasp", 0)
                    dict.Add("hdlp", 0)
                    dict.Add("orbp", 0)
                    dict.Add("drbp", 0)
                    dict.Add("blkp", 0)
                    dict.Add("stlp", 0)
                    dict.Add("defp", 0)
                    dict.Add("drflp", 0)
                    dict.Add("iqp", 0)
                    dict.Add("athp", 0)
                End If
                webui.html("#imgeditpic", "<img src='" & sPhoto & "' style='max-width:185px; max-height:135px;'>", False)
                webui.html("#imgeditclothes", "<img src='" & sUniform & "' style='max-width:185px; max-height:135px;'>", False)


            End With
        End If
        Return dict
    End Function
    ''' <summary>
    ''' Sets bBioOnly from "b1". It must run before loadEditPlayer and loadSavePlayer for the mode
    ''' to affect what they send and write.
    ''' </summary>
    Public Function loadBioOnly(webui As WebUI, jsonObj As Object)
        bBioOnly = getValueFromJSDataObject(jsonObj, "b1", Nothing)
        Return Nothing

    End Function
    ''' <summary>
    ''' Reads the form values by their short keys and writes them into the person at iPID in the
    ''' list chosen by iTeamSelected. It then returns that id under "pid".
    ''' </summary>
    Public Function loadSavePlayer(webui As WebUI, jsonObj As Object)
        Dim dict = New Dictionary(Of String, Object)
        Dim sFirstname, sLastname, sAge, sHometown, sHighSchool As String
        Dim iCountry, iJersey, iPos, iModel As Integer
        Dim iFeet, iInches, iWeight As Integer
        Dim aAtts(37) As Integer
        Dim i As Integer
        Dim bInjured As Boolean

        iCountry = getValueFromJSDataObject(jsonObj, "i1", Nothing)

        ' The model number is read only for players. For recruits iModel stays 0, and the recruit
        ' branch never writes it.
        If iTeamSelected > -1 Then

            iModel = getValueFromJSDataObject(jsonObj, "m1", Nothing)
        Else
            iModel = 0
        End If
        sFirstname = getValueFromJSDataObject(jsonObj, "s1", Nothing)
        sLastname = getValueFromJSDataObject(jsonObj, "s2", Nothing)
        sAge = getValueFromJSDataObject(jsonObj, "i2", Nothing)
        iJersey = getValueFromJSDataObject(jsonObj, "i3", Nothing)
        iPos = getValueFromJSDataObject(jsonObj, "i4", Nothing)
        sHometown = getValueFromJSDataObject(jsonObj, "s3", Nothing)
        sHighSchool = getValueFromJSDataObject(jsonObj, "s4", Nothing)
        iFeet = getValueFromJSDataObject(jsonObj, "i5", Nothing)
        iInches = getValueFromJSDataObject(jsonObj, "i6", Nothing)
        iWeight = getValueFromJSDataObject(jsonObj, "i7", Nothing)
        ' Ratings arrive under keys i8 to i44. Because & binds looser than +, "i" & i + 7 gives
        ' "i8" for i = 1 and "i44" for i = 37. aAtts(0) is never used.
        For i = 1 To 37
            aAtts(i) = getValueFromJSDataObject(jsonObj, "i" & i + 7, Nothing)
        Next
        bInjured = getValueFromJSDataObject(jsonObj, "bInjured", Nothing)
            ' The player branch writes jersey, model, Credits and injury fields, and the recruit
            ' branch below does not.
            If iTeamSelected > -1 Then
                With PlayerList.Item(iPID)
                    .SetFirstName(sFirstname)
                    .SetLastName(sLastname)
                    .Country = iCountry
                    .Age = sAge
                    .JerseyNum = iJersey
                    .Position = iPos
                    .SetHomeTown(sHometown)
                    .SetHighSchool(sHighSchool)
                    ' The form's feet and inches are recombined. For example, 6 and 7 give Height
                    ' 79 and display height "6-7".
                    .Height = iFeet * 12 + iInches
                    .SetDisplayHeight(iFeet & "-" & iInches)
                    .Weight = iWeight
                    .ModelNumber = iModel
                    ' aAtts 1 to 5 are the five preferences, 6 to 21 go to the setters with
                    ' argument 1, and 22 to 37 go to those with argument 2. This is the same order
                    ' in which loadEditPlayer adds the dictionary keys.
                    If Not bBioOnly Then
                        .PrefPost = aAtts(1)
                        .PrefJumper = aAtts(2)
                        .PrefPerim = aAtts(3)
                        .PrefDunk = aAtts(4)
                        .PrefDrive = aAtts(5)
                        .SetFGD(aAtts(6), 1)
                        .SetFGI(aAtts(7), 1)
                        .SetFGJ(aAtts(8), 1)
                        .SetFG3(aAtts(9), 1)
                        .SetFT(aAtts(10), 1)
                        .SetScoring(aAtts(11), 1)
                        .SetPassing(aAtts(12), 1)
                        .SetHandling(aAtts(13), 1)
                        .SetOReb(aAtts(14), 1)
                        .SetDReb(aAtts(15), 1)
                        .SetBlock(aAtts(16), 1)
                        .SetSteal(aAtts(17), 1)
                        .SetDefender(aAtts(18), 1)
                        .SetDrawFoul(aAtts(19), 1)
                        .SetBballIQ(aAtts(20), 1)
                        .SetAthletic(aAtts(21), 1)
                        .SetFGD(aAtts(22), 2)
                        .SetFGI(aAtts(23), 2)
                        .SetFGJ(aAtts(24), 2)
                        .SetFG3(aAtts(25), 2)
                        .SetFT(aAtts(26), 2)
                        .SetScoring(aAtts(27), 2)
                        .SetPassing(aAtts(28), 2)
                        .SetHandling(aAtts(29), 2)
                        .SetOReb(aAtts(30), 2)
                        .SetDReb(aAtts(31), 2)
                        .SetBlock(aAtts(32), 2)
                        .SetSteal(aAtts(33), 2)
                        .SetDefender(aAtts(34), 2)
                        .SetDrawFoul(aAtts(35), 2)
                        .SetBballIQ(aAtts(36), 2)
                        .SetAthletic(aAtts(37), 2)

                        ' Credits are derived from six argument-1 ratings read back after the
                        ' setters above, so the new values are used. Each rating adds nothing
                        ' below 10, and 0.053 per point from 10 to 29 (for example, 29 gives
                        ' 1.007). At 30 and above, each uses its own slope plus a base that makes
                        ' 30 worth exactly 1.0.
                        Dim RateCalc As Double = 0
                        If .GetScoring(1) >= 30 Then
                            ' For example, Scoring 40 adds (40 - 29) * 0.4143 + 0.5857 = 5.143,
                            ' and Scoring 30 adds 0.4143 + 0.5857 = 1.0.
                            RateCalc += ((.GetScoring(1) - 29) * 0.4143 + 0.5857)
                        ElseIf .GetScoring(1) >= 10 Then
                            RateCalc += ((.GetScoring(1) - 10) * 0.053)
                        End If
                        If .GetPassing(1) >= 30 Then
                            RateCalc += ((.GetPassing(1) - 29) * 0.1429 + 0.8571)
                        ElseIf .GetPassing(1) >= 10 Then
                            RateCalc += ((.GetPassing(1) - 10) * 0.053)
                        End If
                        If .GetOReb(1) >= 30 Then
                            RateCalc += ((.GetOReb(1) - 29) * 0.05 + 0.95)
                        ElseIf .GetOReb(1) >= 10 Then
                            RateCalc += ((.GetOReb(1) - 10) * 0.053)
                        End If
                        If .GetDReb(1) >= 30 Then
                            RateCalc += ((.GetDReb(1) - 29) * 0.1429 + 0.8571)
                        ElseIf .GetDReb(1) >= 10 Then
                            RateCalc += ((.GetDReb(1) - 10) * 0.053)
                        End If
                        If .GetBlock(1) >= 30 Then
                            RateCalc += ((.GetBlock(1) - 29) * 0.0357 + 0.9643)
                        ElseIf .GetBlock(1) >= 10 Then
                            RateCalc += ((.GetBlock(1) - 10) * 0.053)
                        End If
                        If .GetSteal(1) >= 30 Then
                            RateCalc += ((.GetSteal(1) - 29) * 0.0214 + 0.9786)
                        ElseIf .GetSteal(1) >= 10 Then
                            RateCalc += ((.GetSteal(1) - 10) * 0.053)
                        End If
                        ' The summed value is scaled by 82. A Defender rating of 85 or more then
                        ' adds a flat 200, and CInt rounds the result to the nearest integer, with
                        ' halves going to the even neighbour. For example, all six ratings at 30
                        ' with Defender 50 gives 6 * 82 = 492.
                        RateCalc = RateCalc * 82
                        If .GetDefender(1) >= 85 Then RateCalc += 200
                        .Credits = CInt(RateCalc)
                    End If
                    ' The photo changes only if loadChangePhoto picked a file since the last
                    ' loadEditPlayer.
                    If sPhotoChosen <> "notset" Then
                        .SetPhoto(sPhotoChosen)
                    End If
                    ' Clearing the injured box zeroes all four injury fields. Checking it leaves
                    ' the existing injury data as it is and does not create an injury.
                    If bInjured = False Then
                        .InjuryID = 0
                        .TimeInjured = 0
                        .InjuryLength = 0
                        .DayInjured = 0
                    End If
                End With
            Else
                ' Recruit branch: it writes the same biography and ratings but no jersey, model,
                ' Credits or injury fields.
                With RecruitList.Item(iPID)

                    .SetFirstName(sFirstname)
                    .SetLastName(sLastname)
                    .Country = iCountry
                    .Age = sAge
                    .Position = iPos
                    .SetHomeTown(sHometown)
                    .SetHighSchool(sHighSchool)
                    .Height = iFeet * 12 + iInches
                    .SetDisplayHeight(iFeet & "-" & iInches)
                    .Weight = iWeight
                    If Not bBioOnly Then
                        .PrefPost = aAtts(1)
                        .PrefJumper = aAtts(2)
                        .PrefPerim = aAtts(3)
                        .PrefDunk = aAtts(4)
                        .PrefDrive = aAtts(5)
                        .SetFGD(aAtts(6), 1)
                        .SetFGI(aAtts(7), 1)
                        .SetFGJ(aAtts(8), 1)
                        .SetFG3(aAtts(9), 1)
                        .SetFT(aAtts(10), 1)
                        .SetScoring(aAtts(11), 1)
                        .SetPassing(aAtts(12), 1)
                        .SetHandling(aAtts(13), 1)
                        .SetOReb(aAtts(14), 1)
                        .SetDReb(aAtts(15), 1)
                        .SetBlock(aAtts(16), 1)
                        .SetSteal(aAtts(17), 1)
                        .SetDefender(aAtts(18), 1)
                        .SetDrawFoul(aAtts(19), 1)
                        .SetBballIQ(aAtts(20), 1)
                        .SetAthletic(aAtts(21), 1)
                        .SetFGD(aAtts(22), 2)
                        .SetFGI(aAtts(23), 2)
                        .SetFGJ(aAtts(24), 2)
                        .SetFG3(aAtts(25), 2)
                        .SetFT(aAtts(26), 2)
                        .SetScoring(aAtts(27), 2)
                        .SetPassing(aAtts(28), 2)
                        .SetHandling(aAtts(29), 2)
                        .SetOReb(aAtts(30), 2)
                        .SetDReb(aAtts(31), 2)
                        .SetBlock(aAtts(32), 2)
                        .SetSteal(aAtts(33), 2)
                        .SetDefender(aAtts(34), 2)
                        .SetDrawFoul(aAtts(35), 2)
                        .SetBballIQ(aAtts(36), 2)
                        .SetAthletic(aAtts(37), 2)
                    End If
                    If sPhotoChosen <> "notset" Then
                        .SetPhoto(sPhotoChosen)
                    End If
                End With

            End If
        ' The id under "pid" is the same iPID that was used for the write, in either branch.
        dict.Add("pid", iPID)
        Return dict
    End Function

End Class
