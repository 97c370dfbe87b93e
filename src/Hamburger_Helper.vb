' Handles page actions for a loaded league: leaving it, saving it under its current name, and
' switching app sounds. The four IPageIncludeHandler callbacks are empty, so all work happens in
' the public functions, each taking the WebUI and an unused JSON argument. Leaving a league drops
' the shared league objects and database handles before it moves to the main menu. Saving copies
' the files already on disk into a per-save backup folder before StoreBinary overwrites the save.
' The sound functions change g_iSound in memory and the AppSounds setting on disk together.
Imports ElectricUI
Imports System.Collections.Specialized

Public Class hamburger_helper
    Implements ElectricUI.IPageIncludeHandler

    Public Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadStart
    End Sub

    Public Sub OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadEnd
    End Sub

    Public Sub JavaScriptContextCreated(ByVal webui As WebUI) Implements IPageIncludeHandler.JavaScriptContextCreated
    End Sub

    Public Sub CloseDown(ByVal webui As WebUI) Implements IPageIncludeHandler.CloseDown
    End Sub

    ''' <summary>
    ''' Everything cleared here is shared global state, so no league is loaded after this call.
    ''' Sounds are stopped first, and the page change comes last, after all the state is released.
    ''' Returns Nothing.
    ''' </summary>
    Public Function loadExitLeague(webui As WebUI, jsonObj As Object)
        StopAllSounds()
        Config = Nothing
        PlayerList = Nothing
        CoachList = Nothing
        TeamList = Nothing
        ConferenceList = Nothing
        CurrentStatsList = Nothing
        TourneyStatsList = Nothing
        InjuryList = Nothing
        ' Only indices 1 through 142 of ScheduleList are cleared; any other index keeps its value.
        For i As Integer = 1 To 142
            ScheduleList(i) = Nothing
        Next i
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
        ' Besides the league data, this resets UserLoaded to 0 and releases the four database
        ' handles.
        UserLoaded = 0
        g_gameDB = Nothing
        g_commishDB = Nothing
        g_miscDB = Nothing
        g_ownerDB = Nothing

        Dim sURL As String = "html/mainmenu.html"
        webui.GoToPage(sURL, True)
        Return Nothing
    End Function

    ''' <summary>
    ''' Saves under the league's current name. The files already on disk for that name are first
    ''' copied into saves\backups\&lt;name&gt;\, so the backup holds the previous save once
    ''' StoreBinary writes the new one. Returns the full path of the .cbb written. The current .cbb
    ''' and its career.cbb must already exist, because FileCopy fails on a missing source.
    ''' </summary>
    Public Function loadSaveGame(webui As WebUI, jsonObj As Object)
        Dim sPath As String, sFile As String
        sPath = My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & ".cbb"
        ' InProcessSaving stays True from here until StoreBinary has finished.
        InProcessSaving = True

        If Dir$(My.Application.Info.DirectoryPath & "\app\disk\saves\backups", vbDirectory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\backups")
        End If

        If Dir$(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & League.GetSaveName(), vbDirectory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & League.GetSaveName())
        Else
            ' Kill raises an error when no file matches its pattern, so each Kill has a fileExists
            ' check. Clearing the old .coa and .cbb files keeps files from an earlier save out of
            ' the fresh backup.
            If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & League.GetSaveName() & "\*.coa") Then
                Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & League.GetSaveName() & "\*.coa")
            End If
            If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & League.GetSaveName() & "\*.cbb") Then
                Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & League.GetSaveName() & "\*.cbb")
            End If
        End If
        FileCopy(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & ".cbb", My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & League.GetSaveName() & "\" & League.GetSaveName() & ".cbb")
        FileCopy(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\career.cbb", My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & League.GetSaveName() & "\career.cbb")

        Dim pattern As String = "*.coa"
        Dim path As String = My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\"
        ' Dir$ with a pattern starts a listing, and each Dir$() with no arguments returns the next
        ' match until it returns an empty string. For example, with a.coa and b.coa present, the
        ' loop copies a.coa, then b.coa, then stops.
        sFile = Dir$(path & pattern, FileAttribute.Normal)
        While sFile <> ""
            FileCopy(path & sFile, My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & League.GetSaveName() & "\" & sFile)
            sFile = Dir$()
        End While

        ' Runs only after every backup copy has succeeded, so an error while copying stops the
        ' method before the existing save is overwritten. IsSaved is set only after the write.
        StoreBinary(sPath)
        IsSaved = True
        InProcessSaving = False

        Return sPath
    End Function

    ''' <summary>
    ''' Turns sounds on for this session through g_iSound = 1 and for later runs through the
    ''' AppSounds column of gamesettings.db. loadSoundOff mirrors it with 0 and False.
    ''' </summary>
    Public Function loadSoundOn(ByVal webui As WebUI, ByVal jsonObj As Object)
        g_iSound = 1
        Dim SQL As String
        Dim myCN As String
        Dim g_myDB As System.Data.SQLite.SQLiteCommand
        myCN = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"

        g_myDB = New System.Data.SQLite.SQLiteCommand
        g_myDB.Connection = New System.Data.SQLite.SQLiteConnection(myCN)
        g_myDB.Connection.Open()
        ' The UPDATE has no WHERE clause, so it sets AppSounds on every row of Settings.
        SQL = "UPDATE Settings SET AppSounds = True"
        g_myDB.CommandText = SQL
        g_myDB.ExecuteNonQuery()
        g_myDB.Connection.Close()
        ' Closing and disposing here leaves no connection to the settings database open between
        ' calls.
        g_myDB.Dispose()
        Return Nothing
    End Function

    Public Function loadSoundOff(ByVal webui As WebUI, ByVal jsonObj As Object)
        g_iSound = 0
        Dim SQL As String
        Dim myCN As String
        Dim g_myDB As System.Data.SQLite.SQLiteCommand
        myCN = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"

        g_myDB = New System.Data.SQLite.SQLiteCommand
        g_myDB.Connection = New System.Data.SQLite.SQLiteConnection(myCN)
        g_myDB.Connection.Open()
        SQL = "UPDATE Settings SET AppSounds = False"
        g_myDB.CommandText = SQL
        g_myDB.ExecuteNonQuery()
        g_myDB.Connection.Close()
        g_myDB.Dispose()
        Return Nothing
    End Function
End Class
