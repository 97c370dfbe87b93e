' Saves the current league under a name the user types. validate checks the name and, when a save
' of that name exists, asks in a modal message box whether to overwrite it. doSave then copies the
' current save's .coa and career files into a folder for the new name and rebuilds a backup for
' that name. It writes the save with StoreBinary and records the path as LastSave in
' gamesettings.db. Both functions use IsPlainFileName to keep the name a single file name.
Imports System.IO

Public Class inc_saveas
    Implements ElectricUI.IPageIncludeHandler

    Public Sub OnLoadStart(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadStart
    End Sub

    Public Sub JavaScriptContextCreated(ByVal webui As ElectricUI.WebUI) Implements ElectricUI.IPageIncludeHandler.JavaScriptContextCreated
    End Sub

    ''' <summary>
    ''' Result of validate: ok and retry default to False, and msg defaults to an empty string.
    ''' </summary>
    Private Class ValidationResponse
        Public ok As Boolean = False
        Public retry As Boolean = False
        Public msg As String = ""
    End Class

    ''' <summary>
    ''' An empty name fails with ok False before any check touches the disk. When the name is taken
    ''' and the user answers No, ok is still True, but retry is True and a prompt is set. Callers
    ''' must therefore read retry as well as ok.
    ''' </summary>
    Public Function validate(ByVal fileName As String)
        Dim obj As New ValidationResponse

        If fileName.Length = 0 Then
            obj.ok = False
            obj.msg = "Please enter a file name."
        ElseIf Not IsPlainFileName(fileName) Then
            obj.ok = False
            obj.msg = "Please enter a valid file name."
        Else

            ' Only the .cbb file decides whether a name is taken; a folder of that name on its own
            ' does not.
            If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & fileName & ".cbb") Then
                ' Blocks on a Yes/No message box until the user answers.
                If MsgBox("You already have a file with this name. Are you sure you want to overwrite?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "College Basketball 2024") = MsgBoxResult.Yes Then
                    obj.ok = True
                Else
                    obj.ok = True
                    obj.retry = True
                    obj.msg = "Please try another name."
                End If
            Else
                obj.ok = True
            End If
        End If

        Return obj
    End Function

    ''' <summary>
    ''' Rejects null or empty names, "." and "..", and any character from
    ''' Path.GetInvalidFileNameChars, which on Windows includes \ / : * ? and |. For example,
    ''' "Season 2" passes, while "a\b" and "x*" fail. A name that passes therefore has no path
    ''' separator and no wildcard for the Kill patterns built from it.
    ''' </summary>
    Private Shared Function IsPlainFileName(ByVal name As String) As Boolean
        If String.IsNullOrEmpty(name) Then Return False
        If name = "." OrElse name = ".." Then Return False
        Return name.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) < 0
    End Function

    ''' <summary>
    ''' Repeats the name check, so a call that skips validate still cannot save under a bad name;
    ''' such a call returns at once without writing anything. The files copied belong to the save
    ''' that League.GetSaveName names before the call, and its .cbb and career.cbb must exist.
    ''' </summary>
    Public Function doSave(ByVal sFile As String)

        If Not IsPlainFileName(sFile) Then
            Return Nothing
        End If

        Dim sPath As String = My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile & ".cbb"

        InProcessSaving = True

        If Dir$(My.Application.Info.DirectoryPath & "\app\disk\saves\backups", vbDirectory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\backups")
        End If

        ' ___ Create Folder For New Save File ___
        If Dir$(My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile, vbDirectory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile)
        End If
        ' Unless saving under the current name, the folder is filled with the current save's .coa
        ' files and career.cbb. An existing folder that is being overwritten loses its old .coa files.
        If Not String.Equals(sFile, League.GetSaveName(), StringComparison.OrdinalIgnoreCase) Then
            If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile & "\*.coa") Then
                Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile & "\*.coa")
            End If

            ' ___ copy the recruit files ____
            Dim pattern As String = "*.coa"
            Dim path As String = My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\"
            Dim file As String = Dir$(path & pattern, FileAttribute.Normal)
            While file <> ""
                FileCopy(path & file, My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile & "\" & file)
                file = Dir$()
            End While

            FileCopy(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\career.cbb", My.Application.Info.DirectoryPath & "\app\disk\saves\" & sFile & "\career.cbb")
        End If

        ' ___ Create Backup For New Save File ___
        If Dir$(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & sFile, vbDirectory) = "" Then
            MkDir(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & sFile)
        Else
            If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & sFile & "\*.coa") Then
                Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & sFile & "\*.coa")
            End If
            If fileExists(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & sFile & "\*.cbb") Then
                Kill(My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & sFile & "\*.cbb")
            End If
        End If
        FileCopy(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & ".cbb", My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & sFile & "\" & sFile & ".cbb")
        FileCopy(My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\career.cbb", My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & sFile & "\career.cbb")

        Dim pattern2 As String = "*.coa"
        Dim path2 As String = My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName() & "\"
        Dim file2 As String = Dir$(path2 & pattern2, FileAttribute.Normal)
        While file2 <> ""
            FileCopy(path2 & file2, My.Application.Info.DirectoryPath & "\app\disk\saves\backups\" & sFile & "\" & file2)
            file2 = Dir$()
        End While

        ' ____ now save the file ____
        League.SetSaveName(sFile)
        StoreBinary(sPath)
        IsSaved = True
        InProcessSaving = False

        Dim SQL As String
        Dim myCN As String
        Dim g_myDB As System.Data.SQLite.SQLiteCommand
        myCN = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"

        g_myDB = New System.Data.SQLite.SQLiteCommand
        g_myDB.Connection = New System.Data.SQLite.SQLiteConnection(myCN)
        g_myDB.Connection.Open()

        ' With no WHERE clause, every row of Settings gets the new LastSave. The parameter passes
        ' the path as a value, so quotes in it need no escaping.
        SQL = "UPDATE Settings SET LastSave = @LastSave"
        g_myDB.CommandText = SQL
        g_myDB.Parameters.AddWithValue("@LastSave", My.Application.Info.DirectoryPath & "\app\disk\saves\" & League.GetSaveName & ".cbb")
        g_myDB.ExecuteNonQuery()

        g_myDB.Connection.Close()
        g_myDB.Dispose()

        Return Nothing
    End Function

    ''' <summary>
    ''' Private implementations of the remaining two interface callbacks; both do nothing.
    ''' </summary>
    Private Sub ElectricUI_IPageIncludeHandler_CloseDown(ByVal webui As ElectricUI.WebUI) Implements ElectricUI.IPageIncludeHandler.CloseDown
    End Sub

    Private Sub ElectricUI_IPageIncludeHandler_OnLoadEnd(ByVal webui As ElectricUI.WebUI, ByVal queryStringParams As System.Collections.Specialized.NameValueCollection) Implements ElectricUI.IPageIncludeHandler.OnLoadEnd
    End Sub
End Class
