Partial Module ModGlobals

    ' Folder of the page backgrounds.
    Public Const LibPageURLBase As String = "app://backgrounds/"

    ''' <summary>
    ''' Name of the background file to use for the given one. No background is replaced, so the
    ''' name comes back unchanged.
    ''' </summary>
    Public Function getBackgroundAssetOverride(ByVal name As String) As String
        Return name
    End Function

    ''' <summary>
    ''' Saves the league over its current save, with the backup, as the menu's Save does.
    ''' </summary>
    Public Sub autoSave()
        Dim helper As New hamburger_helper
        helper.loadSaveGame(g_webUI, Nothing)
    End Sub

End Module
