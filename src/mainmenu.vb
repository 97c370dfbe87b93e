' Runs the main menu page of a desktop game hosted in a WebUI page. OnLoadEnd reopens the shared
' SQLite databases, reads the Settings table of gamesettings.db to show the last save's file name,
' and then takes one of two paths: a Steamworks subscription check, or license validation that can
' lead to an update prompt. Each public load* function takes the WebUI and a JSON object, performs
' one menu action and returns Nothing. Most save actions show an OpenFileDialog through
' runOnUIThread, call CleanStructure (or its 23 variant) before the matching LoadGameBinary, and
' then navigate to another page. The Settings LastSave column links the handlers: OnLoadEnd and
' loadContinueGame read it, and loadLoadGame and loadUpdateMP write it.
Imports System.Data.SQLite
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Steamworks
Imports System.Media
Imports System.Math
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports ElectricUI
Imports ElectricUI.Au.DataAccess
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO
Imports QlmLicenseLib

''' <summary>
''' Page handler for the main menu. It holds its own license validator and last-save path, and it
''' reads and writes the game's global league state through CleanStructure, LoadGameBinary and the
''' global lists it sets to Nothing.
''' </summary>
Public Class mainmenu
    Inherits BasePageHandler
    Implements ICustomPageBackground

#Region " LICENSING "
    ''' <summary>
    ''' Built in the constructor and shared by LicenseCheck, CheckForUpdates and DisplayLicenseForm,
    ''' so it must exist before any of them runs.
    ''' </summary>
    Protected lv As QLM.LicenseValidator
    ''' <summary>
    ''' Full path of the license settings XML beside the executing assembly. It is given to the
    ''' validator and passed again to the license wizard and ValidateSettingsFile.
    ''' </summary>
    Dim settingsFile As String
    ''' <summary>
    ''' Sent to the license wizard as /appVersion, and compared as text with the latest eligible
    ''' version in CheckForUpdates.
    ''' </summary>
    Private Const CURRENT_VERSION As String = "12.3"
#End Region

    ''' <summary>
    ''' Path of the last save, taken from column 1 of the Settings table. OnLoadEnd and
    ''' loadContinueGame overwrite it on each row they read.
    ''' </summary>
    Private strLastSave As String

    ''' <summary>
    ''' ANSI shell32 entry point, used only to open the update download with the system's default
    ''' handler. An nShowCmd of 1 is the standard normal-window show command.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    ''' <summary>
    ''' Resolves the settings file from the assembly's folder rather than the working directory, so
    ''' the path holds however the program is started. It then tags the validator with three fixed
    ''' custom data strings.
    ''' </summary>
    Public Sub New()
        Dim strAppPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        settingsFile = System.IO.Path.Combine(strAppPath, "SelbeLix_ College Basketball 2024 12.0.lw.xml")
        lv = New QLM.LicenseValidator(settingsFile)
        lv.CustomData1 = "VB.NET"
        lv.CustomData2 = "Desktop"
        lv.CustomData3 = "EVVITO"
    End Sub

    Public Overrides Sub OnLoadStart(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)

    End Sub

    Public Overrides Sub JavaScriptContextCreated(ByVal webui As WebUI)
    End Sub

    Public Overrides Sub OnLoadEnd(ByVal webui As WebUI, ByVal queryStringParams As NameValueCollection)
        ' Each arrival at the main menu clears any looping sounds left playing by other pages and
        ' resets the import flag that loadImport sets for loadleague.html.
        StopAllLoopSounds()

        JustImported = False

        ' The default and player-creation databases are reopened every time the menu finishes
        ' loading, which replaces any objects the globals held before.
        g_defaultDB = New SQLite(My.Application.Info.DirectoryPath & "/app/data/default.db", True, False)
        g_playercreationDB = New SQLite(My.Application.Info.DirectoryPath & "/app/data/playercreation.db", True, False)

        GetUSDatabaseInfo()

        Dim s_strConnection As String
        ' Settings are read through a plain SQLiteCommand on a fresh connection. The reader,
        ' connection and command are closed and disposed in that order once the loop ends.
        s_strConnection = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
        Dim s_SQLiteComm As New SQLiteCommand
        'set the active SQL command
        s_SQLiteComm.CommandText = "Select * From Settings"
        s_SQLiteComm.Connection = New SQLiteConnection(s_strConnection)
        s_SQLiteComm.Connection.Open()
        ' Creating DataReader object
        Dim s_dr As SQLiteDataReader = s_SQLiteComm.ExecuteReader()
        ' Every row is visited and later rows overwrite earlier ones, so if the table holds more
        ' than one row, the last row decides both the last save and the sound flag.
        If s_dr.HasRows Then
            Do While s_dr.Read()
                strLastSave = s_dr(1)
                ' Column 7 is treated as a boolean sound switch and mapped to the global g_iSound
                ' as 1 for on and 0 for off.
                If s_dr(7) = True Then g_iSound = 1 Else g_iSound = 0
                If fileExists(strLastSave) = True Then
                    ' Shows only the file name, taken after the last backslash, in upper case. For
                    ' example, C:\g\saves\myleague.cbb becomes [MYLEAGUE.CBB]. A path with no
                    ' backslash gives LastIndexOf -1, so +1 starts at 0 and the whole string is
                    ' shown.
                    webui.html("#lastsave", "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;[" & UCase(strLastSave.Substring(strLastSave.LastIndexOf("\") + 1)) & "]", False)
                Else
                    ' A last-save path that no longer points to a file shows a gray placeholder
                    ' instead of a name.
                    webui.html("#lastsave", "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;<font color='gray' face='Sessions' style='letter-spacing:1px'>[NO SAVE GAME TO LOAD]</font>", False)
                End If
            Loop
        End If
        ' Close out 
        s_dr.Close()
        s_SQLiteComm.Connection.Close()
        s_SQLiteComm.Dispose()

        webui.setCenterWindowRegion(" ")

        ' The presence of this .vdf file in the application folder selects the Steam path. In that
        ' case no license button is offered and LicenseCheck is never called. Otherwise the
        ' license button is added and the license is validated.
        If fileExists(My.Application.Info.DirectoryPath & "/2810880_install.vdf") = True Then
            ' SteamUnload starts as True and is cleared only after both the Steam API
            ' initialisation and the subscription check succeed.
            SteamUnload = True
            ' If the Steam API says the game must be relaunched through the Steam client, this
            ' instance asks the application to exit.
            If SteamAPI.RestartAppIfNecessary(New AppId_t(2810880)) Then
                Application.Exit()
            End If
            If SteamAPI.Init() Then
                ' Only an account subscribed to the same app id keeps the game open. A failed Init
                ' or a missing subscription both lead to Application.Exit.
                If SteamApps.BIsSubscribedApp(New AppId_t(2810880)) = True Then
                    SteamUnload = False
                Else
                    ''exit game because in steam's version and didn't buy credits
                    Application.Exit()
                End If
            Else
                Application.Exit()
            End If
            Dim strContent2 As String
            ' On the Steam path the exit button takes the top slot at 892px because there is no
            ' license button.
            strContent2 = "<div class='item btn-exit btn effect01' style='position: absolute; left: 972px; top: 892px'><i class='times tiny icon' style='margin-top:-5px'></i>&nbsp;EXIT GAME</div>"
            webui.html("#licensediv", strContent2, False)

        Else
            Dim strContent2 As String
            strContent2 = "<div class='item btn-license btn effect01' style='position:absolute; left:972px; top:892px'><i class='key tiny icon' style='margin-top:-5px'></i>&nbsp;LICENSE KEY MANAGEMENT</div>"
            ' On the license path the exit button is placed 50px lower, at 942px, below the
            ' license key button.
            strContent2 = strContent2 & "<div class='item btn-exit btn effect01' style='position: absolute; left: 972px; top: 942px'><i class='times tiny icon' style='margin-top:-5px'></i>&nbsp;EXIT GAME</div>"
            webui.html("#licensediv", strContent2, False)

            ' Runs after the buttons are written, so the menu markup is already in place if the
            ' license wizard or an exit follows.
            LicenseCheck()
        End If
    End Sub

    ''' <summary>
    ''' Validates the license at startup. If the first check fails or sets bValidate, the license
    ''' wizard runs and validation is repeated once. A second failure, or a settings file that does
    ''' not validate, ends the process with exit code 0.
    ''' </summary>
    Private Sub LicenseCheck()
        Dim bValidate As Boolean = False

        Dim errorMessage As String = String.Empty
        Dim binding As ELicenseBinding
        ' bValidate and errorMessage are filled in through their ByRef parameters. The code treats
        ' bValidate = True the same as a failed result.
        Dim result As Boolean = lv.ValidateLicenseAtStartup(binding, bValidate, errorMessage)

        If bValidate = True Or result = False Then
            ' DisplayLicenseForm returns Retry only when the settings file fails its own
            ' validation, and in that case the program ends here instead of retrying.
            If Me.DisplayLicenseForm() = DialogResult.Retry Then System.Environment.Exit(0)
            result = lv.ValidateLicenseAtStartup(binding, bValidate, errorMessage)
            If result = False Then
                System.Environment.Exit(0)
            ElseIf lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1) Then
                g_IsDemo = True
            End If
        ElseIf result = True Then
            ' On a license that validates straight away, only non-demo sessions check for updates.
            If lv.QlmLicenseObject.IsFeatureEnabledEx(0, 1) Then
                g_IsDemo = True
            Else
                CheckForUpdates()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks the license server for the latest version this activation and computer key may use. It
    ''' then parses the XML results, and if parsing succeeds and the version differs from
    ''' CURRENT_VERSION, it calls vbShowUpdate in the page.
    ''' </summary>
    Private Sub CheckForUpdates()
        Dim xmlResults As String = String.Empty
        Dim strType As String = String.Empty
        Dim strVersion As String = String.Empty
        Dim latestVersion As String =
            lv.QlmLicenseObject.GetLatestEligibleVersion("https://qlm1.net/cynono/qlmlicenseserver/qlmservice.asmx",
                                                         lv.ActivationKey,
                                                         lv.ComputerKey,
                                                         lv.QlmLicenseObject.ProductID,
                                                         lv.QlmLicenseObject.MajorVersion,
                                                         lv.QlmLicenseObject.MinorVersion,
                                                         strVersion,
                                                         strType,
                                                         xmlResults)

        Dim licenseInfo As ILicenseInfo = New LicenseInfo
        Dim displayWarnings As String = String.Empty
        ' The update prompt depends on ParseResults succeeding. If the XML results cannot be
        ' parsed, nothing is shown.
        Dim bParseResults As Boolean = lv.QlmLicenseObject.ParseResults(xmlResults, licenseInfo, displayWarnings)
        If bParseResults Then
            ' Constructing a Version raises an exception if latestVersion is not a dotted numeric
            ' string, so such a value never reaches the comparison.
            Dim test As New Version(latestVersion)
            ' This is a plain text inequality. A returned 12.4 differs from 12.3 and shows the
            ' prompt, while a returned 12.3 does not.
            If $"{latestVersion}" <> CURRENT_VERSION Then
                ' Goes through the global g_webUI because this method receives no WebUI parameter.
                g_webUI.executeJavaScript("vbShowUpdate()")
            End If
        End If
    End Sub

    Public Function loadDownloadUpdate(ByVal webui As WebUI, ByVal jsonObj As Object)
        ' Opens the download address in a normal window through the shell, leaving the download
        ' and run steps to the default handler.
        ShellExecute(0, Nothing, "https://www.selbelix.com/downloads/DDSCB24/DDSCB24update.exe", Nothing, Nothing, 1)
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Retry only when the settings file fails ValidateSettingsFile. After showing the
    ''' error, it does not launch the wizard. Otherwise it starts QlmLicenseWizard.exe from the
    ''' application folder with the settings path (quoted, so spaces are allowed) and
    ''' CURRENT_VERSION, and returns the default 0.
    ''' </summary>
    Private Function DisplayLicenseForm() As Integer
        Dim fr As Integer
        Dim strError As String = String.Empty
        If lv.QlmLicenseObject.ValidateSettingsFile(settingsFile, strError) = False Then
            MessageBox.Show(Me, strError, "QLM", MessageBoxButtons.OK, MessageBoxIcon.Error)
            fr = DialogResult.Retry
        Else
            Dim strParams As String = String.Format("/settings ""{0}"" /appVersion {1}",
                                                    settingsFile, CURRENT_VERSION)
            ' The two True flags are passed to the library's LaunchProcess. LicenseCheck
            ' revalidates straight after this returns.
            lv.QlmLicenseObject.LaunchProcess(String.Concat(My.Application.Info.DirectoryPath, "\QlmLicenseWizard.exe"), strParams, True, True)
        End If
        Return fr
    End Function

    Public Overrides Sub CloseDown(ByVal webui As WebUI)

    End Sub

    Public Overrides Sub QueryUnload(ByVal webui As WebUI, ByRef cancel As Boolean)

    End Sub

    Public Overrides Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
        Return "app://html/images/mainmenu/mainmenu.png"
    End Function

    ''''''''FUNCTIONS
    Public Function loadCreateNew(ByVal webui As WebUI, ByVal jsonObj As Object)
        ' Creating a new league needs no file work here; it only navigates to the create page.
        webui.GoToPage("html/create.html", True)
        Return Nothing
    End Function

    ''' <summary>
    ''' Lets the user pick a save, records it as LastSave so the continue action can find it later,
    ''' then loads it and moves to loadleague.html. Cancelling the dialog leaves the settings and
    ''' the loaded league unchanged.
    ''' </summary>
    Public Function loadLoadGame(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim strName As String
        Dim OpenDialog As New OpenFileDialog()
        Dim dr As Integer

        ' The dialog and all the work that depends on its result run inside the delegate handed to
        ' runOnUIThread.
        webui.runOnUIThread(Sub()
                                ''set game file type
                                OpenDialog.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\saves"
                                OpenDialog.Title = "Available Saved Games"
                                OpenDialog.Filter = "DDSCB24 Saves|*.cbb"
                                dr = OpenDialog.ShowDialog()

                                If dr <> DialogResult.Cancel Then
                                    strName = OpenDialog.FileName
                                    '' set last save game if using Continue button
                                    Dim strCon As String
                                    strCon = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
                                    Dim loadComm As New SQLiteCommand
                                    loadComm.Connection = New SQLiteConnection(strCon)
                                    loadComm.Connection.Open()
                                    ' The UPDATE has no WHERE clause, so every Settings row gets
                                    ' the new path. This keeps it consistent with OnLoadEnd, which
                                    ' uses the last row it reads.
                                    loadComm.CommandText = "UPDATE Settings SET LastSave = @LastSave"
                                    loadComm.Parameters.AddWithValue("@LastSave", strName)
                                    loadComm.ExecuteNonQuery()
                                    loadComm.Connection.Close()
                                    loadComm.Dispose()
                                    '' clean structure and load it
                                    CleanStructure()
                                    LoadGameBinary(strName)
                                    'load long JSON of league 
                                    webui.GoToPage("html/loadleague.html", True)
                                End If
                            End Sub)

        Return Nothing
    End Function

    ''' <summary>
    ''' Resumes the save named in Settings. If the file is gone or the table is empty, it reloads
    ''' mainmenu.html instead, so the menu rereads the settings.
    ''' </summary>
    Public Function loadContinueGame(ByVal webui As WebUI, ByVal jsonObj As Object)
        'get last save - if none then go back to main menu
        Dim blnQueryData As Boolean = False

        Dim s_strConnection As String
        s_strConnection = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
        Dim s_SQLiteComm As New SQLiteCommand
        'set the active SQL command
        s_SQLiteComm.CommandText = "Select * From Settings"
        s_SQLiteComm.Connection = New SQLiteConnection(s_strConnection)
        s_SQLiteComm.Connection.Open()
        ' Creating DataReader object
        Dim s_dr As SQLiteDataReader = s_SQLiteComm.ExecuteReader()
        If s_dr.HasRows Then
            ' As in OnLoadEnd, the last row read decides both strLastSave and whether a load
            ' happens.
            Do While s_dr.Read()
                strLastSave = s_dr(1)
                If fileExists(strLastSave) = True Then
                    blnQueryData = True
                Else
                    blnQueryData = False
                End If
            Loop
        Else
            blnQueryData = False
        End If
        ' Close out 
        s_dr.Close()
        s_SQLiteComm.Connection.Close()
        s_SQLiteComm.Dispose()

        If blnQueryData = True Then
            ' always clean working.cbb
            If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb") = True Then
                ' working.cbb is deleted before any save is loaded, so a leftover working file
                ' never carries over into the resumed league.
                Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb")
            End If
            '' clean structure and load it
            CleanStructure()
            LoadGameBinary(strLastSave)
            'load long JSON of league 
            webui.GoToPage("html/loadleague.html", True)
        Else
            webui.GoToPage("html/mainmenu.html", True)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Imports a league from the previous edition. It copies the chosen .cbb into this game's saves
    ''' folder, creates the league folder with a fresh career.db copied in as career.cbb, copies the
    ''' league's .coa files, moves the old career tables into the new career file, and loads the old
    ''' save through the 23 loaders.
    ''' </summary>
    Public Function loadImport(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim strName As String
        Dim OpenDialog As New OpenFileDialog()
        Dim dr As Integer
        Dim _db As Object = Nothing

        webui.runOnUIThread(Sub()
                                ''set game file type
                                Dim strPath As String = My.Application.Info.DirectoryPath
                                ' Every occurrence of 2024 in the install path is replaced, so a
                                ' folder such as C:\Games\CB 2024 is searched as C:\Games\CB 2023
                                ' for the older saves.
                                strPath = strPath.Replace("2024", "2023") ' replace folder name
                                OpenDialog.InitialDirectory = strPath & "\app\disk\saves"
                                OpenDialog.Title = "Available Saved Games"
                                OpenDialog.Filter = "DDSCB23 Saves|*.cbb"
                                dr = OpenDialog.ShowDialog()

                                If dr <> DialogResult.Cancel Then
                                    ' The base name of the chosen file names both the copied .cbb
                                    ' and the league folder. For example, myleague.cbb gives
                                    ' saves/myleague.cbb and saves/myleague/.
                                    strName = System.IO.Path.GetFileNameWithoutExtension(OpenDialog.SafeFileName)
                                    ' FileCopy replaces any existing save with the same name in
                                    ' this game's saves folder.
                                    FileCopy(OpenDialog.FileName, My.Application.Info.DirectoryPath & "/app/disk/saves/" & strName & ".cbb")

                                    ' create league directory folder if not there
                                    If Dir(My.Application.Info.DirectoryPath & "/app/disk/saves/" & strName, vbDirectory) = "" Then
                                        MkDir(My.Application.Info.DirectoryPath & "/app/disk/saves/" & strName)
                                    End If
                                    ' The new career file always starts as a copy of the template
                                    ' career.db. The old data is then added into its tables by the
                                    ' INSERT statements below.
                                    FileCopy(My.Application.Info.DirectoryPath & "/app/data/career.db", My.Application.Info.DirectoryPath & "/app/disk/saves/" & strName & "/career.cbb")

                                    'copy coaches folder for js versions
                                    Dim dirtext As String = "*.coa"
                                    Dim str As String = System.IO.Path.GetDirectoryName(OpenDialog.FileName) & "\" & strName & "\"
                                    Dim entry As String
                                    ' Dir with a pattern returns the first match, and each call to
                                    ' Dir() with no arguments returns the next one, until an empty
                                    ' result ends the loop.
                                    entry = Dir(str & dirtext, FileAttribute.Normal)
                                    While entry <> ""
                                        FileCopy(str & entry, My.Application.Info.DirectoryPath & "/app/disk/saves/" & strName & "\" & entry)
                                        entry = Dir()
                                    End While

                                    'copy over required items in career.cbb to new career schema in career.db
                                    Dim strC12Name As String = OpenDialog.FileName
                                    Dim str23Context As String = System.IO.Path.GetDirectoryName(OpenDialog.FileName) & "\" & strName & "\career.cbb"
                                    Dim str24Context As String = My.Application.Info.DirectoryPath & "/app/disk/saves/" & strName & "/career.cbb"
                                    _db = New SQLite(str23Context, True, False)
                                    ' The old career database is opened and the new one is
                                    ' attached as "other". Single quotes in the path are doubled
                                    ' so the SQL string literal stays intact.
                                    _db.loadDataListSQL("ATTACH DATABASE '" & str24Context.Replace("'", "''") & "' AS other")
                                    ' Each of the 21 statements copies a whole table with SELECT
                                    ' *, which relies on the old and new tables having the same
                                    ' number of columns in the same order.
                                    _db.loadDataListSQL("INSERT INTO other.Awards SELECT * FROM Awards")
                                    _db.loadDataListSQL("INSERT INTO other.Bribes SELECT * FROM Bribes")
                                    _db.loadDataListSQL("INSERT INTO other.CoachHistory SELECT * FROM CoachHistory")
                                    _db.loadDataListSQL("INSERT INTO other.Champions SELECT * FROM Champions")
                                    _db.loadDataListSQL("INSERT INTO other.Ratings SELECT * FROM Ratings")
                                    _db.loadDataListSQL("INSERT INTO other.RatingsCoach SELECT * FROM RatingsCoach")
                                    _db.loadDataListSQL("INSERT INTO other.MediaNews SELECT * FROM MediaNews")
                                    _db.loadDataListSQL("INSERT INTO other.PastStandings SELECT * FROM PastStandings")
                                    _db.loadDataListSQL("INSERT INTO other.RetiredCoaches SELECT * FROM RetiredCoaches")
                                    _db.loadDataListSQL("INSERT INTO other.SeasonStats SELECT * FROM SeasonStats")
                                    _db.loadDataListSQL("INSERT INTO other.LastSeason SELECT * FROM LastSeason")
                                    _db.loadDataListSQL("INSERT INTO other.Signings SELECT * FROM Signings")
                                    _db.loadDataListSQL("INSERT INTO other.TeamsLast SELECT * FROM TeamsLast")
                                    _db.loadDataListSQL("INSERT INTO other.TeamPrestige SELECT * FROM TeamPrestige")
                                    _db.loadDataListSQL("INSERT INTO other.TourneyHistory SELECT * FROM TourneyHistory")
                                    _db.loadDataListSQL("INSERT INTO other.TourneyStats SELECT * FROM TourneyStats")
                                    _db.loadDataListSQL("INSERT INTO other.Transactions SELECT * FROM Transactions")
                                    _db.loadDataListSQL("INSERT INTO other.SeasonPrev SELECT * FROM SeasonPrev")
                                    _db.loadDataListSQL("INSERT INTO other.RecClass SELECT * FROM RecClass")
                                    _db.loadDataListSQL("INSERT INTO other.TransferPrev SELECT * FROM TransferPrev")
                                    _db.loadDataListSQL("INSERT INTO other.CampPrev SELECT * FROM CampPrev")
                                    ' The attached file is detached before the connection object
                                    ' is disposed. TryCast is used because _db is declared as
                                    ' Object.
                                    _db.loadDataListSQL("DETACH other")
                                    Dim dbDisposable As IDisposable = TryCast(_db, IDisposable)
                                    If dbDisposable IsNot Nothing Then dbDisposable.Dispose()
                                    _db = Nothing

                                    ' clean structure and load it
                                    CleanStructure23()
                                    LoadGameBinary23(strC12Name)

                                    'set for loadleague.html to read
                                    JustImported = True

                                    'load long JSON of league 
                                    webui.GoToPage("loadleague.html", True)

                                End If
                            End Sub)

        Return Nothing
    End Function
    ''' <summary>
    ''' Loads a chosen save only for an exhibition game. Unlike loadLoadGame, it does not record the
    ''' file as LastSave.
    ''' </summary>
    Public Function loadExhibition(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim strName As String
        Dim OpenDialog As New OpenFileDialog()
        Dim dr As Integer

        webui.runOnUIThread(Sub()
                                ''set game file type
                                OpenDialog.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\saves"
                                OpenDialog.Title = "Available Saved Games"
                                OpenDialog.Filter = "DDSCB24 Saves|*.cbb"
                                dr = OpenDialog.ShowDialog()

                                If dr <> DialogResult.Cancel Then
                                    strName = OpenDialog.FileName

                                    '' clean structure and load it
                                    CleanStructure()
                                    LoadGameBinary(strName)
                                    'load long JSON of league 
                                    webui.GoToPage("html/exhibition.html", True)
                                End If
                            End Sub)

        Return Nothing
    End Function
    Public Function loadTM(ByVal webui As WebUI, ByVal jsonObj As Object)
        'load the tournament maker page
        webui.GoToPage("html/tournamentmakersetup.html", True)
        Return Nothing
    End Function

    ''' <summary>
    ''' Refreshes a multiplayer league. It loads the chosen save, checks League.IsMPLeague,
    ''' downloads the game files, clears all league globals and working files, records the save as
    ''' LastSave, and loads it again before going to loadleague.html. A league that is not
    ''' multiplayer is unloaded with a toast instead.
    ''' </summary>
    Public Function loadUpdateMP(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim strName As String
        Dim OpenDialog As New OpenFileDialog()
        Dim dr As Integer
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb") = True Then
            ' working.cbb is removed before the dialog opens, so it is gone whether or not the
            ' user cancels.
            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb")
        End If
        webui.runOnUIThread(Sub()
                                ''set game file type
                                OpenDialog.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\saves"
                                OpenDialog.Title = "Available Saved Games"
                                OpenDialog.Filter = "DDSCB24 Saves|*.cbb"
                                dr = OpenDialog.ShowDialog()

                                If dr <> DialogResult.Cancel Then
                                    strName = OpenDialog.FileName
                                    '' clean structure and load it
                                    CleanStructure()
                                    LoadGameBinary(strName)

                                    'check that it's an MP league
                                    If League.IsMPLeague = True Then
                                        g_webUI.executeJavaScript("_e.include.msgbox4Toast('Your files are downloading and you will be taken to login when complete!')")
                                        ' download current config, teams and stats files
                                        DownloadGameFiles(1)
                                        DownloadGameFiles(2)
                                        DownloadGameFiles(3)
                                        'Deloc of the variables
                                        Config = Nothing
                                        PlayerList = Nothing
                                        CoachList = Nothing
                                        TeamList = Nothing
                                        ConferenceList = Nothing
                                        CurrentStatsList = Nothing
                                        TourneyStatsList = Nothing
                                        InjuryList = Nothing
                                        ' Schedule slots 1 to 142 are cleared one at a time, while
                                        ' the array itself stays in place.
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
                                        UserLoaded = 0
                                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb") = True Then
                                            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb")
                                        End If

                                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/*.coa") = True Then
                                            ' Kill accepts the wildcard pattern and deletes each
                                            ' matching .coa file directly in the saves folder,
                                            ' without touching the league subfolders.
                                            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/*.coa")
                                        End If

                                        'reset the lastsave file path to this league
                                        Dim strCon As String
                                        strCon = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
                                        Dim loadComm As New SQLiteCommand
                                        loadComm.Connection = New SQLiteConnection(strCon)
                                        loadComm.Connection.Open()
                                        loadComm.CommandText = "UPDATE Settings SET LastSave = @LastSave"
                                        loadComm.Parameters.AddWithValue("@LastSave", strName)
                                        loadComm.ExecuteNonQuery()
                                        loadComm.Connection.Close()
                                        loadComm.Dispose()
                                        '' clean structure and load it
                                        CleanStructure()
                                        LoadGameBinary(strName)
                                        webui.GoToPage("html/loadleague.html", True)
                                    Else
                                        ' A league that is not multiplayer is still unloaded in
                                        ' full, leaving no league in memory and no working files.
                                        g_webUI.executeJavaScript("_e.include.msgboxToast('This is not a multiplayer league')")
                                        'deload everything
                                        Config = Nothing
                                        PlayerList = Nothing
                                        CoachList = Nothing
                                        TeamList = Nothing
                                        ConferenceList = Nothing
                                        CurrentStatsList = Nothing
                                        TourneyStatsList = Nothing
                                        InjuryList = Nothing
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
                                        UserLoaded = 0
                                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb") = True Then
                                            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb")
                                        End If

                                        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/*.coa") = True Then
                                            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/*.coa")
                                        End If
                                    End If

                                End If
                            End Sub)


        Return Nothing
    End Function

    ''' <summary>
    ''' Restores a league from the backups folder. It copies the league .cbb, its career.cbb and its
    ''' .coa files back into the saves folder. It only copies files and loads nothing.
    ''' </summary>
    Public Function loadRestore(ByVal webui As WebUI, ByVal jsonObj As Object)

        Dim strName As String
        Dim strPath1 As String
        Dim dirtext As String
        Dim entry As String
        Dim OpenDialog As New OpenFileDialog()

        Dim dr As Integer
        If fileExists(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb") = True Then
            ' As in loadUpdateMP, working.cbb is deleted before the dialog, even if the restore is
            ' cancelled.
            Kill(My.Application.Info.DirectoryPath & "/app/disk/saves/working.cbb")
        End If

        webui.runOnUIThread(Sub()

                                ''set game file type
                                OpenDialog.InitialDirectory = My.Application.Info.DirectoryPath & "\app\disk\saves\backups"
                                OpenDialog.Title = "Available Backups"
                                OpenDialog.Filter = "DDSCB24 Backups|*.cbb"
                                dr = OpenDialog.ShowDialog()

                                If dr <> DialogResult.Cancel Then
                                    ' A backup is chosen by its league .cbb. Choosing the
                                    ' career.cbb inside a league folder is refused with a toast,
                                    ' because that name cannot be used to find the league files.
                                    If OpenDialog.SafeFileName = "career.cbb" Then
                                        g_webUI.executeJavaScript("_e.include.msgboxToast('Do not select the career.cbb file - please choose the .cbb file of the league name')")
                                    Else
                                        strName = System.IO.Path.GetFileNameWithoutExtension(OpenDialog.SafeFileName)

                                        'copy the cbb file back from the backups folder
                                        FileCopy(OpenDialog.FileName, My.Application.Info.DirectoryPath & "/app/disk/saves/" & strName & ".cbb")
                                        'copy the career.cbb back to the league folder
                                        FileCopy(My.Application.Info.DirectoryPath & "/app/disk/saves/backups/" & strName & "/career.cbb", My.Application.Info.DirectoryPath & "/app/disk/saves/" & strName & "/career.cbb")

                                        'copy back all the coach files
                                        dirtext = "*.coa"
                                        strPath1 = My.Application.Info.DirectoryPath & "/app/disk/saves/backups/" & strName & "/"

                                        ' Copies every .coa file in the backup's league folder
                                        ' back over the league folder in saves.
                                        entry = Dir(strPath1 & dirtext, FileAttribute.Normal)
                                        While entry <> ""
                                            FileCopy(strPath1 & entry, My.Application.Info.DirectoryPath & "/app/disk/saves/" & strName & "/" & entry)
                                            entry = Dir()
                                        End While

                                        g_webUI.executeJavaScript("_e.include.msgbox2Toast('Backup Restored')")
                                    End If

                                End If
                            End Sub)

        Return Nothing
    End Function

    Public Function loadLicense(ByVal webui As WebUI, ByVal jsonObj As Object)
        ' The license wizard is offered only on the non-Steam path, matching the button that
        ' OnLoadEnd adds only on that path.
        If fileExists(My.Application.Info.DirectoryPath & "/2810880_install.vdf") = False Then
            DisplayLicenseForm()
        End If
        Return Nothing
    End Function

    Public Function loadEditDB(ByVal webui As WebUI, ByVal jsonObj As Object)
        'load the edit database page
        webui.GoToPage("editdatabase.html", True)
        Return Nothing
    End Function

    Public Function loadExit(ByVal webui As WebUI, ByVal jsonObj As Object)
        ' The flag is set, then the program's exit routine closes the window.
        ExitSkip = True
        ExitApp()
        Return Nothing

    End Function

End Class
