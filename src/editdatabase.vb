' Lets the user pick one team or conference from the default SQLite database, edit its names,
' images and colors, and write the changes back. loadSetupPage fills both dropdowns through
' getConfs and getTeams, which also open the connection held in editDB that every later handler
' reuses. loadEditTeam and loadEditConf read the chosen row, render its inputs and previews, and
' cache its image file names and colors in the class fields. The file and color picker handlers
' replace those cached values and refresh the previews. The save handlers combine the text sent
' from the page with the cached fields in a parameterized UPDATE and then rebuild the matching
' dropdown, so a record must be loaded before it is saved.
Imports System.Text
Imports ElectricUI.Au.DataAccess
Imports ElectricUI.HelperLib
Imports System.Windows.Forms


Public Class editdatabase
    Inherits ElectricUI.BasePageHandler
    Implements ElectricUI.ICustomPageBackground

    ''' <summary>
    ''' Shared connection that getConfs and getTeams replace with a new instance each time they run;
    ''' the edit and save handlers use whichever instance was created last, and loadCancel disposes
    ''' it.
    ''' </summary>
    Dim editDB As SQLite = Nothing

    ''' <summary>
    ''' Image file names and colors of the team last loaded by loadEditTeam; the picker handlers
    ''' overwrite them and loadSaveTeamEdit writes them back. They hold values from whichever team
    ''' was loaded last, so a save writes these values under the team ID sent with the save.
    ''' </summary>
    Dim sLogo As String
    Dim sCourt As String
    Dim sHJersey As String
    Dim sAJersey As String
    Dim sAltJersey As String
    ''' <summary>
    ''' Color fields keep OLE color numbers as text, and ColorTranslator.FromOle receives them
    ''' through Visual Basic's implicit string-to-integer conversion.
    ''' </summary>
    Dim sHJerseyColor As String
    Dim sAJerseyColor As String
    Dim sAltJerseyColor As String
    Dim sPrimeColor As String
    Dim sSecondColor As String
    ''' <summary>
    ''' Logo file name of the conference last loaded by loadEditConf or picked in
    ''' loadChangeConfLogo; loadSaveConfEdit stores it.
    ''' </summary>
    Dim sConfLogo As String

    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    Public Overrides Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
    End Sub


    Public Overrides Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI)
    End Sub


    Public Overrides Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection)
        webui.setCenterWindowRegion(" ")
    End Sub


    Public Overrides Sub CloseDown(ByVal webui As ElectricUI.WebUI)

    End Sub


    Public Overrides Sub QueryUnload(ByVal webui As ElectricUI.WebUI, ByRef cancel As Boolean)

    End Sub

    ''' <summary>
    ''' The app:// URL of the image used as a background for this page.
    ''' </summary>
    Public Overrides Function GetBackgroundURL() As String Implements ElectricUI.ICustomPageBackground.GetBackgroundURL
        Return "app://backgrounds/createbg.png"
    End Function


    ''' <summary>
    ''' Builds both dropdowns when the page is set up. Because getConfs and getTeams each create
    ''' editDB, this handler must run before any edit or save handler, which would otherwise reach a
    ''' field that is still Nothing.
    ''' </summary>
    Public Function loadSetupPage(webui As ElectricUI.WebUI, jsonObj As Object)
        ' The conference list is built first and the team list second, so editDB ends up as the
        ' instance opened by getTeams.
        webui.html("#ddconfselect", getConfs(), False)
        webui.html("#ddteamselect", getTeams(), False)
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns dropdown markup for every conference with a positive ConfID, sorted by name, with
    ''' each item's data-value set to the ID. Names and IDs are kept in parallel arrays using slots
    ''' 1 to 33, so the table may hold at most 33 such rows.
    ''' </summary>
    Private Function getConfs()
        Dim t As New StringBuilder
        Dim i, j As Integer
        Dim aarry(33) As String
        Dim aarry2(33) As Integer
        'create arrarys and store conf names and other info from database
        Dim sName As String
        Dim iInfo As Integer
        Dim count As Integer
        Dim sOut As String
        Dim con As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))

        ' Reopens the default database under the application folder and stores the instance in the
        ' shared field for later handlers.
        editDB = New SQLite(My.Application.Info.DirectoryPath & "\app\data\default.db")

        ' *** Get Current Conferences
        Dim sSQL As String = "SELECT * FROM Conferences ORDER BY ConfID"
        count = 0
        con = editDB.loadDataListSQL(sSQL)
        For Each konf In con
            ' Rows with ConfID 0 or below are left out; count is raised before storing, so slot 0
            ' stays empty and the loops below run from 1.
            If konf("ConfID") > 0 Then
                count = count + 1
                aarry(count) = konf("ConfName")
                aarry2(count) = konf("ConfID")
            End If
        Next

        ' Bubble sort on the names, run count times over neighboring pairs; each ID is swapped in
        ' the same step as its name so the pairs stay together. Example: names Pac, Big, Ace with
        ' IDs 3, 1, 2 become Big, Ace, Pac with 1, 2, 3 after the first pass and Ace, Big, Pac
        ' with 2, 1, 3 after the second.
        For i = 1 To count
            For j = 1 To count - 1
                ' Uses Visual Basic string comparison, so the order follows the project's Option
                ' Compare setting rather than the ConfID order of the query.
                If aarry(j) > aarry(j + 1) Then
                    sName = aarry(j)
                    aarry(j) = aarry(j + 1)
                    aarry(j + 1) = sName
                    iInfo = aarry2(j)
                    aarry2(j) = aarry2(j + 1)
                    aarry2(j + 1) = iInfo
                End If
            Next
        Next

        ' Each item shows the name followed by a space and carries its numeric ID in data-value,
        ' the value the conference handlers take as iConf.
        For i = 1 To count
            sOut = "" & aarry(i) & " "
            t.Append("<div Class='item' data-value='" & aarry2(i) & "'>" & sOut & "</div>")
        Next


        Return t.ToString
    End Function

    ''' <summary>
    ''' Same procedure as getConfs for the Teams table, with slots 1 to 363, so at most 363 teams
    ''' with a positive TeamID fit.
    ''' </summary>
    Private Function getTeams()
        Dim t As New StringBuilder
        Dim i, j As Integer
        Dim aarry(363) As String
        Dim aarry2(363) As Integer
        'create arrarys and store team names and other info from database
        Dim sName As String
        Dim iInfo As Integer
        Dim count As Integer
        Dim sOut As String
        Dim teams As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))

        ' Replaces editDB again, so after loadSetupPage or a team save the connection in use is
        ' the one opened here.
        editDB = New SQLite(My.Application.Info.DirectoryPath & "\app\data\default.db")

        ' *** Get Current Teams
        Dim sSQL As String = "SELECT * FROM Teams ORDER BY TeamID"
        count = 0
        teams = editDB.loadDataListSQL(sSQL)
        For Each team In teams
            If team("TeamID") > 0 Then
                count = count + 1
                ' The label joins school and mascot with a space, so the sort orders teams by
                ' school name first and by mascot only when school names tie.
                aarry(count) = team("SchoolName") & " " & team("MascotName")
                aarry2(count) = team("TeamID")
            End If
        Next

        For i = 1 To count
            For j = 1 To count - 1
                If aarry(j) > aarry(j + 1) Then
                    sName = aarry(j)
                    aarry(j) = aarry(j + 1)
                    aarry(j + 1) = sName
                    iInfo = aarry2(j)
                    aarry2(j) = aarry2(j + 1)
                    aarry2(j + 1) = iInfo
                End If
            Next
        Next

        For i = 1 To count
            sOut = "" & aarry(i) & " "
            t.Append("<div Class='item' data-value='" & aarry2(i) & "'>" & sOut & "</div>")
        Next


        Return t.ToString
    End Function

    ''' <summary>
    ''' Loads one team for editing. It renders the three text inputs, shows logo, court, jersey and
    ''' color previews, and copies every stored image name and color into the class fields that
    ''' loadSaveTeamEdit later writes.
    ''' </summary>
    Public Function loadEditTeam(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim iTeam As Integer

        Dim teams As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))

        ' If this call yields Nothing, assigning it to an Integer gives 0, and no listed team has
        ' ID 0.
        iTeam = getValueFromJSDataObject(jsonObj, "iTeam", Nothing)

        ' Expects exactly one matching row; every read below uses teams(0), which throws when the
        ' query returns nothing.
        teams = editDB.loadDataListSQL("SELECT * FROM Teams WHERE TeamID = " & iTeam)

        Dim sPath, sColor As String

        Dim s As String = ""
        s = "<div class='ui three column grid'>"

        s = s & "<div class='ui column'>"
        ' HtmlEncode turns quotes, including the apostrophe, into entities, so a stored name
        ' cannot close the single-quoted value attribute early.
        s = s & "<div class='ui left labeled input'><label for='city' class='ui inverted label'><i class='fas fa-city' style='color:#1B1C1D'></i></label><div class='ui basic label' style='background-color:#1B1C1D; color:#F3F4F4'>School Name</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(teams(0)("SchoolName")) & "' id='txtcity' style='background-color:#444444; color:white'></div>"

        s = s & "</div>"
        s = s & "<div class='ui column'>"
        s = s & "<div class='ui left labeled input'><label for='team' class='ui inverted label'><i class='fas fa-basketball-hoop' style='color:#1B1C1D'></i></label><div class='ui basic label' style='background-color:#1B1C1D; color:#F3F4F4'>Mascot Name</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(teams(0)("MascotName")) & "' id='txtteam' style='background-color:#444444; color:white'></div>"

        s = s & "</div>"
        s = s & "<div class='ui column'>"
        s = s & "<div class='ui left labeled input'><label for='abrv' class='ui inverted label'><i class='fad fa-code' style='color:#1B1C1D'></i></label><div class='ui basic label' style='background-color:#1B1C1D; color:#F3F4F4'>Abbreviation</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(teams(0)("Abbrev")) & "' id='txtabrv' style='background-color:#444444; color:white'></div>"

        s = s & "</div>"
        s = s & "</div>"

        ' Replaces the whole content of #teaminfo, so inputs left from a previously loaded team
        ' are discarded.
        webui.html("#teaminfo", s & "", False)

        ' The logo is shown without the existence check used for the court and jerseys.
        sLogo = teams(0)("LogoPath")


        sPath = "disk://graphics/logos/" & teams(0)("LogoPath")
        webui.html("#imgteamlogo", "<img src=" & sPath & " style='width:100px; height:100px'>", False)


        sCourt = teams(0)("CourtPath")
        ' Checks the same folder under the application directory that loadChangeCourt opens its
        ' dialog in, so the preview only points at a court file that is present.
        If fileExists(My.Application.Info.DirectoryPath & "/app/" & "disk/graphics/courts/" & teams(0)("CourtPath")) Then
            sPath = "disk://graphics/courts/" & teams(0)("CourtPath")
        Else
            ' The default court is only displayed; sCourt keeps the stored name.
            sPath = "disk://graphics/courts/court-default2.jpg"
        End If

        webui.html("#imgteamcourt", "<img src=" & sPath & " style='width:160px; height:100px'>", False)

        ' The stored jersey name is cached even when its file is missing, so saving without
        ' picking a new jersey writes the original name back.
        sHJersey = teams(0)("HomeJersey")
        If fileExists(My.Application.Info.DirectoryPath & "/app/" & "disk/graphics/jerseys/" & teams(0)("HomeJersey")) Then
            sPath = "disk://graphics/jerseys/" & teams(0)("HomeJersey")
            webui.html("#imghomej", "<img src=" & sPath & " style='width:50px; height:50px'>", False)
        Else
            ' A missing jersey file leaves an empty image in place of the preview rather than a
            ' fallback picture.
            webui.html("#imghomej", "<img src=''>", False)
        End If

        ' Stored colors are OLE numbers in 0x00BBGGRR order; FromOle then ToHtml turns them into
        ' CSS hex, for example 255 becomes #FF0000 and 16711680 becomes #0000FF.
        sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(teams(0)("NumColorHome")))
        ' The raw OLE number, not the HTML string, is cached so the save writes the same format
        ' the table holds.
        sHJerseyColor = teams(0)("NumColorHome")
        webui.html("#homenumber", "<div class='ui massive circular label' style='background-color:" & sColor & "'></div>", False)

        sAJersey = teams(0)("AwayJersey")
        If fileExists(My.Application.Info.DirectoryPath & "/app/" & "disk/graphics/jerseys/" & teams(0)("AwayJersey")) Then
            sPath = "disk://graphics/jerseys/" & teams(0)("AwayJersey")
            webui.html("#imgawayj", "<img src=" & sPath & " style='width:50px; height:50px'>", False)
        Else
            webui.html("#imgawayj", "<img src=''>", False)
        End If

        sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(teams(0)("NumColorAway")))
        sAJerseyColor = teams(0)("NumColorAway")
        webui.html("#awaynumber", "<div class='ui massive circular label' style='background-color:" & sColor & "'></div>", False)

        sAltJersey = teams(0)("AltJersey")
        If fileExists(My.Application.Info.DirectoryPath & "/app/" & "disk/graphics/jerseys/" & teams(0)("AltJersey")) Then
            sPath = "disk://graphics/jerseys/" & teams(0)("AltJersey")
            webui.html("#imgaltj", "<img src=" & sPath & " style='width:50px; height:50px'>", False)
        Else
            webui.html("#imgaltj", "<img src=''>", False)
        End If

        sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(teams(0)("NumColorAlt")))
        sAltJerseyColor = teams(0)("NumColorAlt")
        webui.html("#altnumber", "<div class='ui massive circular label' style='background-color:" & sColor & "'></div>", False)

        ' Primary and secondary team colors follow the same OLE-to-HTML conversion and caching as
        ' the jersey number colors.
        sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(teams(0)("PrimeColor")))
        sPrimeColor = teams(0)("PrimeColor")
        webui.html("#primecolor", "<div class='ui massive circular label' style='background-color:" & sColor & "'></div>", False)

        sColor = System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(teams(0)("SecondColor")))
        sSecondColor = teams(0)("SecondColor")
        webui.html("#secondcolor", "<div class='ui massive circular label' style='background-color:" & sColor & "'></div>", False)



        Return Nothing
    End Function


    ''' <summary>
    ''' Loads one conference for editing: renders the name and abbreviation inputs, leaves the third
    ''' grid column empty and shows the logo from the assn logo folder. It also expects exactly one
    ''' matching row, since conf(0) is read directly.
    ''' </summary>
    Public Function loadEditConf(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim iConf As Integer

        Dim conf As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))

        iConf = getValueFromJSDataObject(jsonObj, "iConf", Nothing)

        conf = editDB.loadDataListSQL("SELECT * FROM Conferences WHERE ConfID = " & iConf)

        Dim sPath As String

        Dim s As String = ""
        s = "<div class='ui three column grid'>"

        s = s & "<div class='ui column'>"
        ' Encoded for the same reason as the team inputs: the value sits inside a single-quoted
        ' attribute.
        s = s & "<div class='ui left labeled input'><label for='city' class='ui inverted label'><i class='fas fa-city' style='color:#1B1C1D'></i></label><div class='ui basic label' style='background-color:#1B1C1D; color:#F3F4F4'>Conference Name</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(conf(0)("ConfName")) & "' id='txtconfname' style='background-color:#444444; color:white'></div>"

        s = s & "</div>"
        s = s & "<div class='ui column'>"
        s = s & "<div class='ui left labeled input'><label for='abrv' class='ui inverted label'><i class='fad fa-code' style='color:#1B1C1D'></i></label><div class='ui basic label' style='background-color:#1B1C1D; color:#F3F4F4'>Abbreviation</div><input type='text' value='" & System.Net.WebUtility.HtmlEncode(conf(0)("ConfAbbrev")) & "' id='txtconfabbrev' style='background-color:#444444; color:white'></div>"

        s = s & "</div>"
        s = s & "<div class='ui column'>"

        s = s & "</div>"
        s = s & "</div>"

        webui.html("#confinfo", s & "", False)

        ' Cached so that loadSaveConfEdit writes the stored logo back unless loadChangeConfLogo
        ' picks another.
        sConfLogo = conf(0)("LogoPath")


        ' Unlike the court and jerseys, the conference logo is shown without first checking that
        ' the file exists.
        sPath = "disk://graphics/logos/assn/" & conf(0)("LogoPath")
        webui.html("#imgconflogo", "<img src=" & sPath & " style='width:100px; height:100px'>", False)

        Return Nothing
    End Function
    ''' <summary>
    ''' Saves the team whose ID comes from the page. School, mascot and abbreviation come from
    ''' jsonObj; every image and color comes from the cached fields, so loadEditTeam must have run
    ''' for this team first or another team's images and colors are written.
    ''' </summary>
    Public Function loadSaveTeamEdit(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim iTeam As Integer
        Dim sCity, sTeam, sAbrv As String
        Dim cmdParams As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)

        iTeam = getValueFromJSDataObject(jsonObj, "iTeam", Nothing)
        sCity = getValueFromJSDataObject(jsonObj, "sCity", Nothing)
        sTeam = getValueFromJSDataObject(jsonObj, "sTeam", Nothing)
        sAbrv = getValueFromJSDataObject(jsonObj, "sAbbrev", Nothing)


        ' Each parameter name matches one placeholder in the UPDATE below; the text values travel
        ' as parameters, while the ID is joined into the WHERE clause as an Integer.
        cmdParams = New List(Of insertParameterSQLite)
        cmdParams.Add(New insertParameterSQLite With {.name = "@SchoolName", .value = sCity})
        cmdParams.Add(New insertParameterSQLite With {.name = "@MascotName", .value = sTeam})
        cmdParams.Add(New insertParameterSQLite With {.name = "@Abbrev", .value = sAbrv})
        cmdParams.Add(New insertParameterSQLite With {.name = "@LogoPath", .value = sLogo})
        cmdParams.Add(New insertParameterSQLite With {.name = "@CourtPath", .value = sCourt})
        cmdParams.Add(New insertParameterSQLite With {.name = "@HomeJersey", .value = sHJersey})
        cmdParams.Add(New insertParameterSQLite With {.name = "@AwayJersey", .value = sAJersey})
        cmdParams.Add(New insertParameterSQLite With {.name = "@AltJersey", .value = sAltJersey})
        cmdParams.Add(New insertParameterSQLite With {.name = "@NumColorHome", .value = sHJerseyColor})
        cmdParams.Add(New insertParameterSQLite With {.name = "@NumColorAway", .value = sAJerseyColor})
        cmdParams.Add(New insertParameterSQLite With {.name = "@NumColorAlt", .value = sAltJerseyColor})
        cmdParams.Add(New insertParameterSQLite With {.name = "@PrimeColor", .value = sPrimeColor})
        cmdParams.Add(New insertParameterSQLite With {.name = "@SecondColor", .value = sSecondColor})

        Dim sql As String = "UPDATE Teams " &
                   "SET SchoolName = @SchoolName, " &
                        "MascotName = @MascotName, " &
                        "Abbrev = @Abbrev, " &
                        "LogoPath = @LogoPath, " &
                        "CourtPath = @CourtPath, " &
                        "HomeJersey = @HomeJersey, " &
                        "AwayJersey = @AwayJersey, " &
                        "AltJersey = @AltJersey, " &
                        "NumColorHome = @NumColorHome, " &
                        "NumColorAway = @NumColorAway, " &
                        "NumColorAlt = @NumColorAlt, " &
                        "PrimeColor = @PrimeColor, " &
                        "SecondColor = @SecondColor " &
                   "WHERE TeamID = " & iTeam
        ' The UPDATE is run through preparedInsert with the parameter list; nothing here checks
        ' how many rows changed.
        editDB.preparedInsert(sql, cmdParams, Nothing)

        ' Rebuilds the team dropdown so a renamed team shows its new label in its new sorted
        ' position; this also replaces editDB with a fresh instance.
        webui.html("#ddteamselect", getTeams(), False)

        Return Nothing
    End Function

    ''' <summary>
    ''' Saves a conference: name and abbreviation come from jsonObj, while the logo comes from
    ''' sConfLogo, which loadEditConf or loadChangeConfLogo must have set.
    ''' </summary>
    Public Function loadSaveConfEdit(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim iConf As Integer
        Dim sConf, sAbrev As String
        Dim cmdParams As List(Of insertParameterSQLite) = New List(Of insertParameterSQLite)
        Dim sql As String

        iConf = getValueFromJSDataObject(jsonObj, "iConf", Nothing)
        sConf = getValueFromJSDataObject(jsonObj, "sConf", Nothing)
        sAbrev = getValueFromJSDataObject(jsonObj, "sConfAbbrev", Nothing)

        cmdParams = New List(Of insertParameterSQLite)
        cmdParams.Add(New insertParameterSQLite With {.name = "@ConfName", .value = sConf})
        cmdParams.Add(New insertParameterSQLite With {.name = "@ConfAbbrev", .value = sAbrev})
        cmdParams.Add(New insertParameterSQLite With {.name = "@LogoPath", .value = sConfLogo})


        sql = "UPDATE Conferences " &
                   "SET ConfName = @ConfName, " &
                        "ConfAbbrev = @ConfAbbrev, " &
                        "LogoPath = @LogoPath " &
                   "WHERE ConfID = " & iConf

        ' Runs the UPDATE the same way as the team save, through preparedInsert with the parameter
        ' list.
        editDB.preparedInsert(sql, cmdParams, Nothing)

        ' Refreshes the conference dropdown so the edited name appears in sorted order, replacing
        ' editDB as a side effect.
        webui.html("#ddconfselect", getConfs(), False)
        Return Nothing
    End Function

    ''' <summary>
    ''' Lets the user choose a new conference logo through a Windows Forms file dialog, which is
    ''' opened through runOnUIThread so it is created on the UI thread.
    ''' </summary>
    Public Function loadChangeConfLogo(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim sPath As String
        webui.runOnUIThread(Sub()
                                Dim dlg As New OpenFileDialog

                                dlg.InitialDirectory = My.Application.Info.DirectoryPath & "\app\" & "disk\graphics\logos\assn"
                                dlg.Title = "Available Files"

                                dlg.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"
                                ' Cancelling returns before sConfLogo is touched, so the
                                ' previously loaded logo stays in place for the save.
                                If dlg.ShowDialog() = DialogResult.Cancel Then
                                    Return
                                End If

                                ' SafeFileName holds only the file name without its folder, so a
                                ' file picked from elsewhere is stored by name and then looked up
                                ' in the assn logo folder.
                                sConfLogo = dlg.SafeFileName
                                sPath = "disk://graphics/logos/assn/" & sConfLogo
                                webui.html("#imgconflogo", "<img src=" & sPath & " style='width:100px; height:100px'>", False)

                            End Sub)
        Return Nothing
    End Function
    ''' <summary>
    ''' Same flow as loadChangeConfLogo for the team logo in the main logos folder, updating sLogo
    ''' and the #imgteamlogo preview.
    ''' </summary>
    Public Function loadChangeLogo(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim sPath As String
        webui.runOnUIThread(Sub()
                                Dim dlg As New OpenFileDialog

                                dlg.InitialDirectory = My.Application.Info.DirectoryPath & "\app\" & "disk\graphics\logos\"

                                dlg.Title = "Available Files"


                                dlg.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"
                                If dlg.ShowDialog() = DialogResult.Cancel Then
                                    Return
                                End If

                                ' Only the bare file name is kept, and both the preview and the
                                ' saved LogoPath assume the file is in the logos folder.
                                sLogo = dlg.SafeFileName
                                sPath = "disk://graphics/logos/" & sLogo
                                webui.html("#imgteamlogo", "<img src=" & sPath & " style='width:100px; height:100px'>", False)

                            End Sub)
        Return Nothing
    End Function

    ''' <summary>
    ''' Picks a new court image from the courts folder; cancelling keeps the current sCourt, and a
    ''' pick replaces it and the preview.
    ''' </summary>
    Public Function loadChangeCourt(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim sPath As String
        webui.runOnUIThread(Sub()
                                Dim dlg As New OpenFileDialog

                                dlg.InitialDirectory = My.Application.Info.DirectoryPath & "\app\" & "disk\graphics\courts\"

                                dlg.Title = "Available Files"
                                dlg.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"
                                If dlg.ShowDialog() = DialogResult.Cancel Then
                                    Return
                                End If

                                sCourt = dlg.SafeFileName
                                sPath = "disk://graphics/courts/" & sCourt
                                webui.html("#imgteamcourt", "<img src=" & sPath & " style='width:160px; height:100px'>", False)

                            End Sub)
        Return Nothing
    End Function
    ''' <summary>
    ''' Picks a new home jersey image from the jerseys folder; the chosen name goes to sHJersey and
    ''' the #imghomej preview.
    ''' </summary>
    Public Function loadChangeHomeJ(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim sPath As String
        webui.runOnUIThread(Sub()
                                Dim dlg As New OpenFileDialog

                                dlg.InitialDirectory = My.Application.Info.DirectoryPath & "\app\" & "disk\graphics\jerseys\"

                                dlg.Title = "Available Files"
                                dlg.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"
                                If dlg.ShowDialog() = DialogResult.Cancel Then
                                    Return
                                End If

                                sHJersey = dlg.SafeFileName
                                sPath = "disk://graphics/jerseys/" & sHJersey
                                webui.html("#imghomej", "<img src= disk://graphics/jerseys/" & sHJersey & " style='width:50px; height:50px'>", False)

                            End Sub)
        Return Nothing
    End Function
    ''' <summary>
    ''' Away jersey picker; same steps as loadChangeHomeJ but updating sAJersey and #imgawayj.
    ''' </summary>
    Public Function loadChangeAwayJ(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim sPath As String
        webui.runOnUIThread(Sub()
                                Dim dlg As New OpenFileDialog

                                dlg.InitialDirectory = My.Application.Info.DirectoryPath & "\app\" & "disk\graphics\jerseys\"

                                dlg.Title = "Available Files"
                                dlg.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"
                                If dlg.ShowDialog() = DialogResult.Cancel Then
                                    Return
                                End If

                                sAJersey = dlg.SafeFileName
                                sPath = "disk://graphics/jerseys/" & sAJersey
                                webui.html("#imgawayj", "<img src= disk://graphics/jerseys/" & sAJersey & " style='width:50px; height:50px'>", False)

                            End Sub)
        Return Nothing
    End Function

    ''' <summary>
    ''' Alternate jersey picker; same steps as loadChangeHomeJ but updating sAltJersey and #imgaltj.
    ''' </summary>
    Public Function loadChangeAltJ(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim sPath As String
        webui.runOnUIThread(Sub()
                                Dim dlg As New OpenFileDialog

                                dlg.InitialDirectory = My.Application.Info.DirectoryPath & "\app\" & "disk\graphics\jerseys\"

                                dlg.Title = "Available Files"
                                dlg.Filter = "DDS:CB 2024 Files|*.png; *.jpg; *.gif"

                                If dlg.ShowDialog() = DialogResult.Cancel Then
                                    Return
                                End If

                                sAltJersey = dlg.SafeFileName
                                sPath = "disk://graphics/jerseys/" & sAltJersey
                                webui.html("#imgaltj", "<img src= disk://graphics/jerseys/" & sAltJersey & " style='width:50px; height:50px'>", False)

                            End Sub)
        Return Nothing
    End Function


    ''' <summary>
    ''' Lets the user change the home number color in a Windows Forms color dialog, opened on the UI
    ''' thread and disposed by the Using block when it closes.
    ''' </summary>
    Public Function loadEditHomeNumber(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim ncolor As String
        webui.runOnUIThread(Sub()
                                Using dlg As New ColorDialog()

                                    ' Opens the dialog on the color currently cached, so it starts
                                    ' from the stored or last picked value.
                                    dlg.Color = System.Drawing.ColorTranslator.FromOle(sHJerseyColor)
                                    ' Only OK changes anything; closing the dialog any other way
                                    ' leaves both the field and the preview as they were.
                                    If dlg.ShowDialog() = DialogResult.OK Then
                                        ' ToOle yields the 0x00BBGGRR number, stored as text to
                                        ' match the format read from the table, then converted
                                        ' back to HTML for the preview.
                                        sHJerseyColor = System.Drawing.ColorTranslator.ToOle(dlg.Color)
                                        ncolor = System.Drawing.ColorTranslator.ToHtml _
                    (System.Drawing.ColorTranslator.FromOle(sHJerseyColor))
                                        webui.html("#homenumber", "<div class='ui massive circular label' style='background-color:" & ncolor & "'></div>", False)
                                    End If
                                End Using

                            End Sub)
        Return Nothing
    End Function


    ''' <summary>
    ''' Away number color picker; same steps as loadEditHomeNumber but reading and updating
    ''' sAJerseyColor and #awaynumber.
    ''' </summary>
    Public Function loadEditAwayNumber(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim ncolor As String
        webui.runOnUIThread(Sub()
                                Using dlg As New ColorDialog()

                                    dlg.Color = System.Drawing.ColorTranslator.FromOle(sAJerseyColor)
                                    If dlg.ShowDialog() = DialogResult.OK Then
                                        sAJerseyColor = System.Drawing.ColorTranslator.ToOle(dlg.Color)
                                        ncolor = System.Drawing.ColorTranslator.ToHtml _
                    (System.Drawing.ColorTranslator.FromOle(sAJerseyColor))
                                        webui.html("#awaynumber", "<div class='ui massive circular label' style='background-color:" & ncolor & "'></div>", False)
                                    End If
                                End Using

                            End Sub)
        Return Nothing
    End Function

    ''' <summary>
    ''' Alternate number color picker; same steps as loadEditHomeNumber but reading and updating
    ''' sAltJerseyColor and #altnumber.
    ''' </summary>
    Public Function loadEditAltNumber(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim ncolor As String
        webui.runOnUIThread(Sub()
                                Using dlg As New ColorDialog()

                                    dlg.Color = System.Drawing.ColorTranslator.FromOle(sAltJerseyColor)
                                    If dlg.ShowDialog() = DialogResult.OK Then
                                        sAltJerseyColor = System.Drawing.ColorTranslator.ToOle(dlg.Color)
                                        ncolor = System.Drawing.ColorTranslator.ToHtml _
                    (System.Drawing.ColorTranslator.FromOle(sAltJerseyColor))
                                        webui.html("#altnumber", "<div class='ui massive circular label' style='background-color:" & ncolor & "'></div>", False)
                                    End If
                                End Using

                            End Sub)
        Return Nothing
    End Function

    ''' <summary>
    ''' Primary color picker; same steps as loadEditHomeNumber but reading and updating sPrimeColor
    ''' and #primecolor.
    ''' </summary>
    Public Function loadEditPrimeColor(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim ncolor As String
        webui.runOnUIThread(Sub()
                                Using dlg As New ColorDialog()

                                    dlg.Color = System.Drawing.ColorTranslator.FromOle(sPrimeColor)
                                    If dlg.ShowDialog() = DialogResult.OK Then
                                        sPrimeColor = System.Drawing.ColorTranslator.ToOle(dlg.Color)
                                        ncolor = System.Drawing.ColorTranslator.ToHtml _
                    (System.Drawing.ColorTranslator.FromOle(sPrimeColor))
                                        webui.html("#primecolor", "<div class='ui massive circular label' style='background-color:" & ncolor & "'></div>", False)
                                    End If
                                End Using

                            End Sub)
        Return Nothing
    End Function

    ''' <summary>
    ''' Secondary color picker; same steps as loadEditHomeNumber but reading and updating
    ''' sSecondColor and #secondcolor.
    ''' </summary>
    Public Function loadEditSecondColor(webui As ElectricUI.WebUI, jsonObj As Object)
        Dim ncolor As String
        webui.runOnUIThread(Sub()
                                Using dlg As New ColorDialog()

                                    dlg.Color = System.Drawing.ColorTranslator.FromOle(sSecondColor)
                                    If dlg.ShowDialog() = DialogResult.OK Then
                                        sSecondColor = System.Drawing.ColorTranslator.ToOle(dlg.Color)
                                        ncolor = System.Drawing.ColorTranslator.ToHtml _
                    (System.Drawing.ColorTranslator.FromOle(sSecondColor))
                                        webui.html("#secondcolor", "<div class='ui massive circular label' style='background-color:" & ncolor & "'></div>", False)
                                    End If
                                End Using

                            End Sub)
        Return Nothing
    End Function

    ''' <summary>
    ''' Leaves the page without saving; picked images and colors held only in the fields are
    ''' dropped.
    ''' </summary>
    Public Function loadCancel(webui As ElectricUI.WebUI, jsonObj As Object)
        ' The check covers a page left before getConfs or getTeams ever created the connection.
        If Not editDB Is Nothing Then
            editDB.Dispose()
        End If

        ' Navigates to the main menu once the connection has been disposed.
        webui.GoToPage("mainmenu.html", True)
        Return Nothing
    End Function


End Class
